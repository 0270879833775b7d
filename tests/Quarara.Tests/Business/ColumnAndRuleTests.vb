Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Valsavik.ProjectManagement

<TestFixture>
Public Class ColumnAndRuleTests
    Inherits BusinessFixture

    Private Shared Function Column(columns As IAppColumns, tableName As String, columnName As String) As IAppColumn
        For Each col As IAppColumn In columns
            If col.TableName = tableName AndAlso col.ColumnName = columnName Then Return col
        Next
        ' Nothing when no column matches both the table and the column name.
        Return Nothing
    End Function

    <Test>
    Public Sub AppColumnsCarryTheirCodesAndSaveTheirActiveState()
        ' Each call reads the columns anew, which is how the saved Active states are checked
        ' below.
        Dim columns = Facade.NewAppColumns()
        Dim history = Column(columns, "TreeMeasurements", "TreeHistory")
        Assert.That(history.TableID, [Is].EqualTo(10))
        ' CodeList maps a code to its display text.
        Assert.That(history.CodeList("4"), [Is].EqualTo("Thinned"))
        Assert.That(Column(columns, "TreeMeasurements", "DMUML").Active, [Is].False)
        history.Active = False
        Column(columns, "TreeMeasurements", "DMUML").Active = True
        ' VB ignores case, so this calls Save.
        columns.save()

        Dim saved = Facade.NewAppColumns()
        Assert.That(Column(saved, "TreeMeasurements", "TreeHistory").Active, [Is].False)
        Assert.That(Column(saved, "TreeMeasurements", "DMUML").Active, [Is].True)
        ' Saving changes Active flags only, and the number of columns stays the same.
        Assert.That(saved.Count, [Is].EqualTo(columns.Count))
    End Sub

    <Test>
    Public Sub ValidationListAddsChangesAndRemovesRules()
        Dim rules = Facade.ValidationList
        ' The sample database holds five rules.
        Assert.That(rules.Count, [Is].EqualTo(5))
        Dim stems As ICFIValidation = Nothing
        Dim history As ICFIValidation = Nothing
        Dim aspect As ICFIValidation = Nothing
        For Each rule As ICFIValidation In rules
            If rule.ValidationNumber = "R01" Then stems = rule
            If rule.ValidationNumber = "T01" Then history = rule
            If rule.ValidationNumber = "P02" Then aspect = rule
        Next
        Assert.That(history.ColumnName, [Is].EqualTo("TreeHistory"))
        Assert.That(history.TableID, [Is].EqualTo(10))
        Assert.That(history.ConditionCollection.Count, [Is].EqualTo(1))

        Dim added = rules.Add(SampleDatabase.SampleProjectID, Guid.Empty)
        added.TypeID = ValidationType.IntegerMaximum
        ' Only the column's ID is set; the CrownRatio name checked below is derived from it.
        added.ColumnID = Column(Facade.NewAppColumns(), "TreeMeasurements", "CrownRatio").AppColumnID
        added.CheckValue = "99"
        added.ValidationNumber = "T02"
        added.ValidationDescription = "Crown ratio is a percent"
        stems.CheckValue = "2"
        ' Removed by its ID, so P02 is missing from the saved list.
        rules.Remove(aspect.ValidationID)
        rules.Save()

        Dim saved = Facade.ValidationList
        Dim numbers As New List(Of String)
        For Each rule As ICFIValidation In saved
            numbers.Add(rule.ValidationNumber & " " & rule.CheckValue & " " & rule.ColumnName)
        Next
        ' Each entry is "number check column". T01 has an empty check value, hence the double
        ' space. R01 now checks 2, P02 is gone and T02 is new, so five rules remain.
        Assert.That(numbers, [Is].EquivalentTo({"P01 1,4 PlotStatus", "R01 2 StemCount", "T01  TreeHistory", "T01a 0 IDBH", "T02 99 CrownRatio"}))
    End Sub

End Class
