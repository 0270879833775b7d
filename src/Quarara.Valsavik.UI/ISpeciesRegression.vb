' Declares one regression: four Double coefficients, a Single default, a RegressionType, and
' settable plot, tree and period-year context. MeetsSelectionStrata takes no arguments, so
' anything it checks must come from the object itself.
Imports Quarara.Business.Valsavik.Inventory

Public Interface ISpeciesRegression
    ReadOnly Property Id() As Guid
    ReadOnly Property EquationName() As String
    ReadOnly Property CoefficientA() As Double
    ReadOnly Property CoefficientB() As Double
    ReadOnly Property CoefficientC() As Double
    ReadOnly Property CoefficientD() As Double
    ReadOnly Property DefaultValue() As Single

    ReadOnly Property CoefficientType() As RegressionType

    Property MeasuredPlot() As IPlot
    Property MeasuredTree() As ITree
    Property MeasuredPeriodYear() As Integer

    Function MeetsSelectionStrata() As Boolean

End Interface
