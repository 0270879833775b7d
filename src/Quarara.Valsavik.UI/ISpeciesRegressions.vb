' Declares lookup of form-class and total-height regressions by equation name, with settable
' period year, plot and tree context on the collection.
Imports Quarara.Business.Valsavik.Inventory

Public Interface ISpeciesRegressions
    Function GetFormClassRegressionForEquation(ByVal equationName As String) As ISpeciesRegression
    Function GetTotalHeightRegressionForEquation(ByVal equationName As String) As ISpeciesRegression

    Property MeasuredPeriodYear() As Integer
    Property MeasuredPlot() As IPlot
    Property MeasuredTree() As ITree
End Interface
