''' <summary>
''' Calculates the heights of one tree, one period at a time from the latest period back. Initialize
''' starts a tree. A measured height is kept; any other period gets the regression estimate
''' shifted by the measured-minus-estimated difference of the nearest later period that has one,
''' and a height standing more than 2 above the height of the period after it is lowered to that
''' height.
''' </summary>
Public Class QuararaTreeHeightCalculator

    Private LaterHeightDifference As Single = 0
    Private LaterHeight As Single = 0
    Private CalculatorCalculatedHeight As Single = 0

#Region "Properties"

    Public Property MeasuredHeightField As String = String.Empty
    Public Property MeasuredTopDOBField As String = String.Empty
    Public Property CalculatedTopDOBField As String = String.Empty

    ''' <summary>
    ''' One of HGT_LNDBH, HGT_FPS, NWRO, WYKOFF, HGT_MESC92 or SPOKANE, in any case. Any other
    ''' name estimates 0.
    ''' </summary>
    Public Property HeightEquationName As String = String.Empty
    Public Property MinimumDBH As Single = 0
    Public Property CalculatedDBH As Single = 0

    ''' <summary>
    ''' 0 when not measured; 999 marks a height that was not taken.
    ''' </summary>
    Public Property MeasuredHeight As Single = 0

    ''' <summary>
    ''' The regression whose strata fit the period. One without an Id (none fitted) gives its
    ''' default value as the estimate.
    ''' </summary>
    Public Property RegressionCoefficients As ISpeciesRegression = Nothing

    ''' <summary>
    ''' Rounded to whole feet, midpoint to even.
    ''' </summary>
    Public ReadOnly Property CalculatedHeight As Single
        Get
            Return CalculatorCalculatedHeight
        End Get
    End Property

#End Region

#Region "Methods"

    Public Sub Initialize()
        LaterHeightDifference = 0
        LaterHeight = 0
        CalculatorCalculatedHeight = 0
        HeightEquationName = String.Empty
        MinimumDBH = 0
        CalculatedDBH = 0
        MeasuredHeight = 0
        RegressionCoefficients = Nothing
    End Sub

    Public Sub Calculate()
        Dim measured As Single = 0
        Dim estimated As Single = 0
        Dim difference As Single = 0
        Dim height As Single = 0

        ' Trees below the minimum DBH get no estimate, and their measured height does not count.
        If CalculatedDBH >= MinimumDBH Then
            If MeasuredHeight > 0 AndAlso MeasuredHeight <> 999 Then measured = MeasuredHeight
            If CalculatedDBH > 0 Then estimated = EstimateHeight()
        End If

        ' A period without a DBH takes no difference and passes none on.
        If CalculatedDBH > 0 Then
            If measured > 0 AndAlso estimated > 0 Then difference = measured - estimated
            If difference <> 0 Then
                LaterHeightDifference = difference
            Else
                difference = LaterHeightDifference
            End If
        End If

        If measured > 0 Then
            height = measured
        Else
            height = estimated + difference
        End If

        If LaterHeight > 0 AndAlso height > 0 AndAlso LaterHeight < height - 2 Then
            height = LaterHeight
        End If
        LaterHeight = height

        CalculatorCalculatedHeight = CSng(Math.Round(height, 0))
    End Sub

    ''' <summary>
    ''' Heights in feet from DBH in inches; 4.5 is breast height. HGT_LNDBH, NWRO, WYKOFF and
    ''' HGT_MESC92 drop the fraction.
    ''' </summary>
    Private Function EstimateHeight() As Single
        If RegressionCoefficients Is Nothing Then Return 0
        If RegressionCoefficients.Id.Equals(Guid.Empty) Then Return RegressionCoefficients.DefaultValue

        Dim a As Double = RegressionCoefficients.CoefficientA
        Dim b As Double = RegressionCoefficients.CoefficientB
        Dim c As Double = RegressionCoefficients.CoefficientC
        Dim dbh As Double = CalculatedDBH

        Select Case UCase(HeightEquationName)
            Case "HGT_LNDBH"
                Return CSng(Int(a + b * Math.Log(dbh)))
            Case "HGT_FPS"
                Return CSng(4.5 + a * Math.Exp(b * (dbh ^ c)))
            Case "NWRO"
                Return CSng(Int(4.5 + a * Math.Exp(b * (dbh ^ c))))
            Case "WYKOFF"
                Return CSng(Int(4.5 + Math.Exp(a + b / (dbh + 1))))
            Case "HGT_MESC92"
                Return CSng(Int(a + (b * dbh) + (c * dbh ^ 2)))
            Case "SPOKANE"
                Return CSng(Math.Exp(a - b / (dbh + 1)) + 4.5)
            Case Else
                Return 0
        End Select
    End Function

#End Region

End Class
