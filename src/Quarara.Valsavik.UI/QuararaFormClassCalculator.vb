''' <summary>
''' Calculates a tree's form class for one period from the species' form class regression:
''' the diameter inside bark at the top of the first log as a percentage of DBH. Trees below the
''' minimum DBH, and trees with no fitting regression, get 0. A coefficient A of -999 stands for
''' the regression's default value (the form class, or for FLATHEAD1/2 the top diameter).
''' </summary>
Public Class QuararaFormClassCalculator

    Private CalculatorFormClass As Single = 0
    Private CalculatorEquation As String = String.Empty
    Private CalculatorEquationWithValues As String = String.Empty

#Region "Properties"

    ''' <summary>
    ''' One of NWRO_EQUATION, BOFRPWEST, FLATHEAD1 or FLATHEAD2, in any case. Any other name gives
    ''' 0.
    ''' </summary>
    Public Property FormClassEquationName As String = String.Empty
    Public Property IsLessThanMinimumDBH As Boolean = False
    Public Property CalculatedDBH As Single = 0
    Public Property CalculatedHeight As Single = 0
    Public Property RegressionCoefficients As ISpeciesRegression = Nothing

    Public ReadOnly Property CalculatedFormClass As Single
        Get
            Return CalculatorFormClass
        End Get
    End Property

    ''' <summary>
    ''' The equation of the last Calculate, in terms of A, B, C, DBH and HT.
    ''' </summary>
    Public ReadOnly Property FormClassEquation As String
        Get
            Return CalculatorEquation
        End Get
    End Property

    ''' <summary>
    ''' The same equation with the coefficients and the tree's values put in.
    ''' </summary>
    Public ReadOnly Property FormClassEquationWithValues As String
        Get
            Return CalculatorEquationWithValues
        End Get
    End Property

#End Region

#Region "Methods"

    Public Sub Initialize()
        CalculatorFormClass = 0
        CalculatorEquation = String.Empty
        CalculatorEquationWithValues = String.Empty
        FormClassEquationName = String.Empty
        IsLessThanMinimumDBH = False
        CalculatedDBH = 0
        CalculatedHeight = 0
        RegressionCoefficients = Nothing
    End Sub

    ''' <summary>
    ''' Example (NWRO_EQUATION): A = 2, B = 0.7, C = 0.001, DBH 10 give (2 + 7 + 0.1) / 10 = 0.91,
    ''' form class 91.
    ''' </summary>
    Public Sub Calculate()
        CalculatorFormClass = 0
        CalculatorEquation = String.Empty
        CalculatorEquationWithValues = String.Empty

        If IsLessThanMinimumDBH OrElse RegressionCoefficients Is Nothing OrElse RegressionCoefficients.Id.Equals(Guid.Empty) Then Exit Sub

        Dim a As Double = RegressionCoefficients.CoefficientA
        Dim b As Double = RegressionCoefficients.CoefficientB
        Dim c As Double = RegressionCoefficients.CoefficientC
        Dim dbh As Double = CalculatedDBH
        Dim ht As Double = CalculatedHeight

        Select Case UCase(FormClassEquationName)
            Case "NWRO_EQUATION"
                CalculatorEquation = "Round((A + B * DBH + C * DBH^2) / DBH, 3) * 100"
                CalculatorEquationWithValues = String.Format("Round(({0} + {1} * {3} + {2} * {3}^2) / {3}, 3) * 100", a, b, c, dbh)
                If a <> -999 Then
                    CalculatorFormClass = CInt(CSng(Math.Round((a + (b * dbh) + (c * dbh ^ 2)) / dbh, 3)) * 100)
                Else
                    CalculatorFormClass = RegressionCoefficients.DefaultValue
                End If
            Case "BOFRPWEST"
                CalculatorEquation = "Round((A + B * DBH + C * HT) / DBH, 3) * 100"
                CalculatorEquationWithValues = String.Format("Round(({0} + {1} * {3} + {2} * {4}) / {3}, 3) * 100", a, b, c, dbh, ht)
                CalculatorFormClass = CInt(CSng(Math.Round((a + (b * dbh) + (c * ht)) / dbh, 3)) * 100)
            Case "FLATHEAD1"
                ' The top diameter is taken to whole inches before dividing.
                CalculatorEquation = "Round(CInt(A + B * DBH) / DBH, 2) * 100"
                CalculatorEquationWithValues = String.Format("Round(CInt({0} + {1} * {2}) / {2}, 2) * 100", a, b, dbh)
                Dim topDiameter As Single = If(a <> -999, CSng(CInt(CSng(Math.Round(a + (b * dbh), 3)))), RegressionCoefficients.DefaultValue)
                CalculatorFormClass = CSng(Math.Round(topDiameter / dbh, 2)) * 100
            Case "FLATHEAD2"
                CalculatorEquation = "Round(CInt(A + B * DBH + C * HT) / DBH, 2) * 100"
                CalculatorEquationWithValues = String.Format("Round(CInt({0} + {1} * {3} + {2} * {4}) / {3}, 2) * 100", a, b, c, dbh, ht)
                Dim topDiameter As Single = If(a <> -999, CSng(CInt(CSng(Math.Round(a + (b * dbh) + (c * ht), 3)))), RegressionCoefficients.DefaultValue)
                CalculatorFormClass = CSng(Math.Round(topDiameter / dbh, 2)) * 100
        End Select
    End Sub

#End Region

End Class
