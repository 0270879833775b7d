Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Valsavik.UI

''' <summary>
''' The height, form class and harvest diameter calculators of the processing steps, each result
''' worked out by hand from the equation's formula.
''' </summary>
<TestFixture>
Public Class CalculatorTests

    ''' <summary>
    ''' A fitted regression as the species regressions hand it to the calculators.
    ''' </summary>
    Private Class Regression
        Implements ISpeciesRegression
        ''' <summary>
        ''' The equations read A, B and C; the tests set only these, DefaultValue and Fitted.
        ''' </summary>
        Public Property A As Double Implements ISpeciesRegression.CoefficientA
        Public Property B As Double Implements ISpeciesRegression.CoefficientB
        Public Property C As Double Implements ISpeciesRegression.CoefficientC
        ''' <summary>
        ''' Fitted feeds nothing but Id; clearing it is how the no-regression test makes the
        ''' calculator fall back to DefaultValue.
        ''' </summary>
        Public Property Fitted As Boolean = True
        Public Property DefaultValue As Single Implements ISpeciesRegression.DefaultValue
        Public ReadOnly Property Id As Guid Implements ISpeciesRegression.Id
            Get
                Return If(Fitted, New Guid("463D1CC0-212D-5533-A6D1-90AA4DAD0990"), Guid.Empty)
            End Get
        End Property
        ''' <summary>
        ''' EquationName, CoefficientD and CoefficientType have no setter, so they stay at Nothing,
        ''' 0 and the enum's default.
        ''' </summary>
        Public ReadOnly Property EquationName As String Implements ISpeciesRegression.EquationName
        Public ReadOnly Property CoefficientD As Double Implements ISpeciesRegression.CoefficientD
        Public ReadOnly Property CoefficientType As RegressionType Implements ISpeciesRegression.CoefficientType
        ''' <summary>
        ''' The measured plot, tree and year are left unset by every test here.
        ''' </summary>
        Public Property MeasuredPlot As IPlot Implements ISpeciesRegression.MeasuredPlot
        Public Property MeasuredTree As ITree Implements ISpeciesRegression.MeasuredTree
        Public Property MeasuredPeriodYear As Integer Implements ISpeciesRegression.MeasuredPeriodYear
        Public Function MeetsSelectionStrata() As Boolean Implements ISpeciesRegression.MeetsSelectionStrata
            Return True
        End Function
    End Class

    ''' <summary>
    ''' A new calculator per call, so nothing carried over from an earlier period affects the
    ''' result; the tests that walk periods reuse one calculator instead. MinimumDBH is fixed at 5
    ''' inches, and measured defaults to 0, meaning no measured height.
    ''' </summary>
    Private Shared Function Height(equation As String, regression As ISpeciesRegression, dbh As Single, Optional measured As Single = 0) As Single
        Dim calculator As New QuararaTreeHeightCalculator
        calculator.Initialize()
        calculator.HeightEquationName = equation
        calculator.MinimumDBH = 5
        calculator.CalculatedDBH = dbh
        calculator.MeasuredHeight = measured
        calculator.RegressionCoefficients = regression
        calculator.Calculate()
        Return calculator.CalculatedHeight
    End Function

    <Test>
    Public Sub EachHeightEquationEstimatesFromTheDiameter()
        ' Int(10 + 20 ln 12) = Int(59.70)
        Assert.That(Height("HGT_LNDBH", New Regression With {.A = 10, .B = 20}, 12), [Is].EqualTo(59))
        ' 4.5 + 100 exp(-3 / 10) = 78.58, rounded
        Assert.That(Height("hgt_fps", New Regression With {.A = 100, .B = -3, .C = -1}, 10), [Is].EqualTo(79))
        ' Int(4.5 + 130 exp(-6 / 9.6)) = Int(74.08)
        Assert.That(Height("NWRO", New Regression With {.A = 130, .B = -6, .C = -1}, 9.6), [Is].EqualTo(74))
        ' Int(4.5 + exp(4.5 - 6 / 10)) = Int(53.90)
        Assert.That(Height("WYKOFF", New Regression With {.A = 4.5, .B = -6}, 9), [Is].EqualTo(53))
        ' Int(10 + 7 * 5.2 - 0.05 * 5.2^2) = Int(45.05)
        Assert.That(Height("HGT_MESC92", New Regression With {.A = 10, .B = 7, .C = -0.05}, 5.2), [Is].EqualTo(45))
        ' exp(4.6 - 5.5 / 9.8) + 4.5 = 61.25, rounded
        Assert.That(Height("SPOKANE", New Regression With {.A = 4.6, .B = 5.5}, 8.8), [Is].EqualTo(61))
        ' An equation name the calculator does not recognise gives 0, even with the coefficients
        ' that give 61 under SPOKANE.
        Assert.That(Height("FLEW", New Regression With {.A = 4.6, .B = 5.5}, 8.8), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub MeasuredHeightsStandAndTheirDifferenceShiftsEarlierEstimates()
        ' Periods are given latest first, as the height steps walk them. Estimates Int(10 + 20 ln DBH):
        ' DBH 12 gives 59 (measured 65, difference +6), DBH 10 gives 56 (+6 = 62), DBH 8 gives 51
        ' (+6 = 57).
        Dim regression As New Regression With {.A = 10, .B = 20}
        ' One calculator serves all three periods, since the difference found at a measured height
        ' is carried into the later Calculate calls.
        Dim calculator As New QuararaTreeHeightCalculator
        calculator.Initialize()
        calculator.HeightEquationName = "HGT_LNDBH"
        calculator.MinimumDBH = 5
        Dim heights As New List(Of Single)
        ' Each pair is DBH, then measured height; 0 means nothing was measured, and the 999 of the
        ' last period does not stand: the result is the estimate 51 plus the carried +6.
        For Each period In {New Single() {12, 65}, New Single() {10, 0}, New Single() {8, 999}}
            calculator.CalculatedDBH = period(0)
            calculator.MeasuredHeight = period(1)
            calculator.RegressionCoefficients = regression
            calculator.Calculate()
            heights.Add(calculator.CalculatedHeight)
        Next
        Assert.That(heights, [Is].EqualTo({65, 62, 57}))
    End Sub

    <Test>
    Public Sub AnEarlierHeightMoreThanTwoAboveTheLaterOneIsLowered()
        ' Latest first: measured 60; the 62 before it stays (not more than 2 above); the 70 before
        ' that is lowered to 62.
        Dim calculator As New QuararaTreeHeightCalculator
        calculator.Initialize()
        calculator.HeightEquationName = "HGT_LNDBH"
        calculator.MinimumDBH = 5
        Dim heights As New List(Of Single)
        ' In 60 then 62, the second height is exactly 2 above the later one and stays, so only a
        ' gap of more than 2 lowers it; 70 is 8 above 62.
        For Each measured In {60, 62, 70}
            calculator.CalculatedDBH = 12
            calculator.MeasuredHeight = measured
            ' A fresh regression on each pass with the same coefficients, whose estimate at DBH 12
            ' is 59; every period here has a measured height.
            calculator.RegressionCoefficients = New Regression With {.A = 10, .B = 20}
            calculator.Calculate()
            heights.Add(calculator.CalculatedHeight)
        Next
        Assert.That(heights, [Is].EqualTo({60, 62, 62}))
    End Sub

    <Test>
    Public Sub BelowTheMinimumDiameterOrWithoutARegressionThereIsNoEstimate()
        ' Under the 5-inch minimum the measured 30 does not count and nothing is estimated.
        Assert.That(Height("HGT_LNDBH", New Regression With {.A = 10, .B = 20}, 4.9, 30), [Is].EqualTo(0))
        ' No regression fits: the (empty) regression's default value.
        Assert.That(Height("HGT_LNDBH", New Regression With {.Fitted = False, .DefaultValue = 40}, 12), [Is].EqualTo(40))
    End Sub

    ''' <summary>
    ''' Built like Height, but no minimum diameter is set; the result is a percentage, so the 0.910
    ''' of the first case below comes back as 91.
    ''' </summary>
    Private Shared Function FormClass(equation As String, regression As ISpeciesRegression, dbh As Single, height As Single) As Single
        Dim calculator As New QuararaFormClassCalculator
        calculator.Initialize()
        calculator.FormClassEquationName = equation
        calculator.CalculatedDBH = dbh
        calculator.CalculatedHeight = height
        calculator.RegressionCoefficients = regression
        calculator.Calculate()
        Return calculator.CalculatedFormClass
    End Function

    ''' <summary>
    ''' Height 60 is passed to all four, though only BOFRPWEST and FLATHEAD2 use a height in the
    ''' worked formulas above each case.
    ''' </summary>
    <Test>
    Public Sub EachFormClassEquationGivesTheTopDiameterAsAPercentOfDbh()
        ' (2 + 0.7 * 10 + 0.001 * 100) / 10 = 0.910
        Assert.That(FormClass("NWRO_EQUATION", New Regression With {.A = 2, .B = 0.7, .C = 0.001}, 10, 60), [Is].EqualTo(91).Within(0.001))
        ' (1 + 0.5 * 12 + 0.05 * 60) / 12 = 0.833
        Assert.That(FormClass("BOFRPWEST", New Regression With {.A = 1, .B = 0.5, .C = 0.05}, 12, 60), [Is].EqualTo(83).Within(0.001))
        ' CInt(1.2 + 0.8 * 10) = 9, 9 / 10 = 0.90
        Assert.That(FormClass("FLATHEAD1", New Regression With {.A = 1.2, .B = 0.8}, 10, 60), [Is].EqualTo(90).Within(0.001))
        ' CInt(0.2 + 0.7 * 5.2 + 0.01 * 45) = CInt(4.29) = 4, 4 / 5.2 = 0.77
        Assert.That(FormClass("FLATHEAD2", New Regression With {.A = 0.2, .B = 0.7, .C = 0.01}, 5.2, 45), [Is].EqualTo(77).Within(0.001))
    End Sub

    <Test>
    Public Sub FormClassIsZeroBelowTheMinimumAndTheDefaultForAnUnsetCoefficient()
        Dim calculator As New QuararaFormClassCalculator
        calculator.Initialize()
        calculator.FormClassEquationName = "NWRO_EQUATION"
        ' The flag is set directly rather than derived from a minimum, no height is set, and the
        ' coefficients that give 91 in the test above now give 0.
        calculator.IsLessThanMinimumDBH = True
        calculator.CalculatedDBH = 10
        calculator.RegressionCoefficients = New Regression With {.A = 2, .B = 0.7, .C = 0.001}
        calculator.Calculate()
        Assert.That(calculator.CalculatedFormClass, [Is].EqualTo(0))
        ' A = -999: the default form class, and for FLATHEAD1 the default top diameter 8 / 10.
        Assert.That(FormClass("NWRO_EQUATION", New Regression With {.A = -999, .DefaultValue = 78}, 10, 60), [Is].EqualTo(78).Within(0.001))
        ' NWRO_EQUATION returns its default of 78 unchanged, while FLATHEAD1 divides its default
        ' by DBH.
        Assert.That(FormClass("FLATHEAD1", New Regression With {.A = -999, .DefaultValue = 8}, 10, 60), [Is].EqualTo(80).Within(0.001))
    End Sub

    ''' <summary>
    ''' Half of a 10-year period, 5 years of growth, is added to the later diameter in both cases.
    ''' </summary>
    <Test>
    Public Sub HarvestDiameterAddsHalfAPeriodOfGrowth()
        ' Earlier 8.0 and later 10.0 over 10 years: 10 + 0.2 * 5 = 11.0.
        Dim measured As New HarvestDBHCalculator With {.EarlierPeriodDBH = 8, .LaterPeriodDBH = 10, .GrowthMeasurementPeriod = 10}
        measured.Calculate()
        Assert.That(measured.CalculatedDBH, [Is].EqualTo(11.0F).Within(0.0001))
        ' No earlier diameter: the species' annual growth, 10 + 0.15 * 5 = 10.75.
        Dim byDefault As New HarvestDBHCalculator With {.LaterPeriodDBH = 10, .GrowthMeasurementPeriod = 10, .DefaultAverageAnnualGrowth = 0.15}
        byDefault.Calculate()
        Assert.That(byDefault.CalculatedDBH, [Is].EqualTo(10.75F).Within(0.0001))
    End Sub

End Class
