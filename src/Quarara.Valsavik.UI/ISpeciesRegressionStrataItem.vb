' Declares one selection condition: table, field, comparator and value list as strings and a Short
' period number. It also carries settable plot, tree and year context, and IsMet takes no
' arguments.
Imports Quarara.Business.Valsavik.Inventory

Public Interface ISpeciesRegressionStrataItem

    ReadOnly Property Id() As Guid
    ReadOnly Property TableName() As String
    ReadOnly Property FieldName() As String
    ReadOnly Property PeriodNumber() As Short
    ReadOnly Property Comparator() As String
    ReadOnly Property ValueList() As String

    Property MeasuredPlot() As IPlot
    Property MeasuredTree() As ITree
    Property MeasuredPeriodYear() As Integer

    Function IsMet() As Boolean

End Interface
