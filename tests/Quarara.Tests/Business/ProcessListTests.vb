Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik.Inventory

<TestFixture>
Public Class ProcessListTests
    Inherits BusinessFixture

    <Test>
    Public Sub PlotProcessListGivesEachPlotAndSavesItsSiteIndex()
        Dim numbers As New List(Of Integer)
        ' NextItem gives one item per call and Nothing once the list is used up; Using disposes
        ' the list after the loop, even when an assertion throws.
        Using plots As IProcessList = Facade.GetPlotProcessList()
            Dim plot = CType(plots.NextItem(), IPlot)
            Do Until plot Is Nothing
                numbers.Add(plot.PlotNumber)
                ' Each plot gets 100 plus its number, so plot 3 gets "103" for Year2, while its
                ' Year1 value must stay at the stored "96".
                plot.ChangeMeasurement(Year2, "CalcSiteIndex", CStr(100 + plot.PlotNumber))
                ' Items are saved while the list is still open, so the list has to go on giving
                ' items after one of them has been written back.
                plot.Save()
                plot = CType(plots.NextItem(), IPlot)
            Loop
        End Using
        ' Plots come in plot-number order.
        Assert.That(numbers, [Is].EqualTo({1, 2, 3}))
        Assert.That(Facade.GetPlot(PlotID(3)).GetMeasurementForPeriod(Year2, "CalcSiteIndex"), [Is].EqualTo("103"))
        Assert.That(Facade.GetPlot(PlotID(3)).GetMeasurementForPeriod(Year1, "CalcSiteIndex"), [Is].EqualTo("96"))
    End Sub

    <Test>
    Public Sub PlotProcessListTakesOnlyTheAcceptedPlots()
        Using plots As IProcessList = Facade.GetPlotProcessList()
            ' The accept list is set before the first NextItem; only plot 2 is in it, so the list
            ' gives that one plot and then Nothing.
            plots.IDAcceptList = New List(Of Guid) From {PlotID(2)}
            Dim plot = CType(plots.NextItem(), IPlot)
            Assert.That(plot.PlotNumber, [Is].EqualTo(2))
            ' Items come from the list with their period measurements already loaded.
            Assert.That(plot.GetMeasurementForPeriod(Year1, "PlotMeasKey"), [Is].EqualTo("P000002-01"))
            Assert.That(plots.NextItem(), [Is].Null)
        End Using
    End Sub

    <Test>
    Public Sub TreeCalculationListSavesCalculatedValuesOfEachPeriod()
        Dim trees As New List(Of Short)
        ' Tree and regeneration lists are chosen by the plot's key string rather than by its ID.
        Using list As IProcessList = Facade.GetTreeCalculationList("P000001")
            Dim tree = CType(list.NextItem(), ITree)
            Do Until tree Is Nothing
                trees.Add(tree.TreeNumber)
                ' CalcDBH is IDBH divided by 10. Tree 3 has a Year2 IDBH of 52, which gives "5.2".
                ' The "/" operator returns a Double, so the decimal is kept.
                tree.ChangeCalculatedField(Year2, "CalcDBH", (CInt(tree.GetMeasurementForPeriod(Year2, "IDBH")) / 10).ToString())
                tree.Save()
                tree = CType(list.NextItem(), ITree)
            Loop
        End Using
        Assert.That(trees, [Is].EqualTo({1S, 2S, 3S}))
        Dim saved = Facade.GetTree("P000001-0003")
        Assert.That(saved.CalculatedPeriods(Year2)("CalcDBH"), [Is].EqualTo("5.2"))
        ' Writing Year2 calculations must leave the stored Year1 value of tree 1 ("14.2")
        ' unchanged.
        Assert.That(Facade.GetTree("P000001-0001").CalculatedPeriods(Year1)("CalcDBH"), [Is].EqualTo("14.2"))
    End Sub

    <Test>
    Public Sub TreeProcessListGivesTheTreesOfAPlotWithTheirMeasurements()
        Dim heights As New List(Of String)
        Using list As IProcessList = Facade.GetTreeProcessList("P000001")
            Dim tree = CType(list.NextItem(), ITree)
            Do Until tree Is Nothing
                ' Tree 3 has no Year1 height, so its first entry reads "-1".
                heights.Add(tree.GetMeasurementForPeriod(Year1, "TotalHeight") & "/" & tree.GetMeasurementForPeriod(Year2, "TotalHeight"))
                tree = CType(list.NextItem(), ITree)
            Loop
        End Using
        Assert.That(heights, [Is].EqualTo({"98/112", "71/71", "-1/38"}))
    End Sub

    <Test>
    Public Sub RegenProcessListGivesTheRegenerationOfAPlot()
        Dim keys As New List(Of String)
        Using list As IProcessList = Facade.GetRegenProcessList("P000001")
            Dim regen = CType(list.NextItem(), IRegen)
            Do Until regen Is Nothing
                ' RegenMeasKey is built from the plot key, the two-digit period, the minor plot,
                ' the species code and IDBH. The third item belongs to period two and has no
                ' CalcDBH yet, so it reads "-1".
                keys.Add(regen.LogElements("RegenMeasKey") & " " & regen.CalcElements("CalcDBH"))
                regen = CType(list.NextItem(), IRegen)
            Loop
        End Using
        Assert.That(keys, [Is].EqualTo({"P000001-01-1-263-5 0.5", "P000001-01-2-242-3 0.3", "P000001-02-1-263-15 -1"}))
    End Sub

End Class
