Imports Quarara.Business.Valsavik.Inventory

<TestFixture>
Public Class TreeTests
    Inherits BusinessFixture

    Private Function TreeOnPlot(plotNumber As Integer, treeNumber As Short) As ITree
        ' The tree key is the plot part, six digits after "P", then a dash and the tree number in
        ' four digits: plot 2, tree 9 gives "P000002-0009".
        Return Facade.GetTree(String.Format("P{0:000000}-{1:0000}", plotNumber, treeNumber))
    End Function

    <Test>
    Public Sub NewTreeIsSavedWithItsMeasurements()
        ' Plot 2 holds two stored trees, so tree number 3 is free and the plot's tree count
        ' becomes 3.
        Dim tree = Facade.NewTree(PlotID(2))
        tree.TreeNumber = 3
        tree.SpeciesCode = 263
        tree.ChangeMeasurement(Year2, "TreeHistory", "2")
        tree.ChangeMeasurement(Year2, "IDBH", "51")
        ' IsSavable turns true once the number is unique on the plot and no check is broken.
        Assert.That(tree.IsSavable, [Is].True)
        tree.Save()

        Dim saved = Facade.GetTree(tree.TreeID)
        Assert.That(saved.TreeKey, [Is].EqualTo("P000002-0003"))
        Assert.That(saved.SpeciesName, [Is].EqualTo("Western hemlock"))
        ' The tree measurement key adds the two-digit period number to the tree key.
        Assert.That(saved.GetMeasurementForPeriod(Year2, "TreeMeasKey"), [Is].EqualTo("P000002-0003-02"))
        Assert.That(saved.GetMeasurementForPeriod(Year2, "IDBH"), [Is].EqualTo("51"))
        Assert.That(saved.GetMeasurementForPeriod(Year1, "IDBH"), [Is].EqualTo("-1"))
        Assert.That(Facade.GetPlotTrees(PlotID(2)).Count, [Is].EqualTo(3))
        ' A recorder upload saves the same new tree again for each further measurement line.
        tree.ChangeMeasurement(Year1, "IDBH", "47")
        ' As with plots, the second save updates the rows of the tree that was just inserted.
        tree.Save()
        Assert.That(Facade.GetTree(tree.TreeID).GetMeasurementForPeriod(Year1, "IDBH"), [Is].EqualTo("47"))
    End Sub

    <Test>
    Public Sub StoredTreeHasItsCalculationsAndSavesAChangedMeasurement()
        Dim tree = TreeOnPlot(1, 1)
        Assert.That(tree.CalculatedPeriods(Year1)("CalcDBH"), [Is].EqualTo("14.2"))
        ' Calculations are kept per period; "-1" marks that tree 1 has no Year2 calculation.
        Assert.That(tree.CalculatedPeriods(Year2)("CalcDBH"), [Is].EqualTo("-1"))
        tree.ChangeMeasurement(Year2, "TotalHeight", "114")
        tree.Save()

        Assert.That(TreeOnPlot(1, 1).GetMeasurementForPeriod(Year2, "TotalHeight"), [Is].EqualTo("114"))
    End Sub

    <Test>
    Public Sub RenumberedTreeKeepsItsMeasurementsAndCalculations()
        Dim tree = TreeOnPlot(2, 2)
        ' Renumbering changes the key (tree 2 becomes "P000002-0009"), but TreeID stays the same,
        ' so the measurements and calculations stay attached to it.
        tree.TreeNumber = 9
        tree.Save()

        Dim saved = TreeOnPlot(2, 9)
        Assert.That(saved.TreeID, [Is].EqualTo(tree.TreeID))
        Assert.That(saved.GetMeasurementForPeriod(Year2, "TreeHistory"), [Is].EqualTo("3"))
        Assert.That(saved.CalculatedPeriods(Year1)("CalcDBH"), [Is].EqualTo("12.1"))
    End Sub

    <Test>
    Public Sub TreeNumberTakenOnThePlotBreaksTheUniqueNumberCheck()
        Dim tree = Facade.NewTree(PlotID(1))
        ' Number 2 is already used on plot 1; the check breaks as soon as the property is set, and
        ' its text names the plot key.
        tree.TreeNumber = 2
        Dim check = tree.BrokenErrorChecks.GetFirstBrokenCheck("TreeNumber")
        Assert.That(check.Description, [Is].EqualTo("TreeNumber 2 already exists in plot P000001"))
        Assert.That(tree.IsSavable, [Is].False)
        ' A save while the tree is not savable stores nothing and does not throw.
        tree.Save()
        Assert.That(Facade.TreeExists(tree.TreeID), [Is].False)

        ' The checks run again when the number changes, so the free number 4 clears the broken
        ' check.
        tree.TreeNumber = 4
        Assert.That(tree.BrokenErrorChecks.GetFirstBrokenCheck("TreeNumber"), [Is].Null)
    End Sub

    <Test>
    Public Sub TreeHistoryRuleAppliesToItsPeriodOnly()
        Dim tree = TreeOnPlot(2, 1)
        Assert.That(tree.BrokenErrorChecks.Count, [Is].EqualTo(0))
        ' The history code rule checks only Year2, so 9 in Year1 breaks nothing.
        tree.ChangeMeasurement(Year1, "TreeHistory", "9")
        Assert.That(tree.BrokenErrorChecks.Count, [Is].EqualTo(0))
        tree.ChangeMeasurement(Year2, "TreeHistory", "9")
        Assert.That(tree.BrokenErrorChecks.GetFirstBrokenCheck("TreeHistory").Description,
                    Does.StartWith("2014 <T01>TreeHistory code 9 not in code list."))
    End Sub

End Class
