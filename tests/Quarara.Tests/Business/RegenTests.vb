Imports Quarara.Business.Valsavik.Inventory

<TestFixture>
Public Class RegenTests
    Inherits BusinessFixture

    <Test>
    Public Sub NewRegenIsSavedInTheCurrentPeriod()
        ' A new item is put in the current period; the saved PeriodYear is expected to be Year2.
        Dim regen = Facade.NewRegen(PlotID(3))
        ' A fresh item already breaks the StemCount check. "0.6" still breaks it, so a fractional
        ' count is not accepted.
        Assert.That(regen.BrokenErrorChecks.GetFirstBrokenCheck("StemCount"), [Is].Not.Null)
        regen.ChangeElement("StemCount", "0.6")
        Assert.That(regen.BrokenErrorChecks.GetFirstBrokenCheck("StemCount"), [Is].Not.Null)
        regen.ChangeElement("MinorPlot", "2")
        regen.ChangeElement("SpeciesCode", "351")
        regen.ChangeElement("IDBH", "7")
        regen.ChangeElement("StemCount", "3")
        regen.ChangeElement("CropCount", "1")
        ' All broken checks have to be cleared before saving; StemCount 3 is the value that fixes
        ' the last one.
        Assert.That(regen.BrokenErrorChecks.Count, [Is].EqualTo(0))
        regen.Save()

        Assert.That(Facade.RegenExists(regen.RegenKey), [Is].True)
        Dim saved = Facade.GetRegen(regen.RegenKey)
        Assert.That(saved.PeriodYear, [Is].EqualTo(Year2))
        Assert.That(saved.SpeciesName, [Is].EqualTo("Red alder"))
        ' Minor plot 2, species 351 and IDBH 7 in period two of plot 3 give "P000003-02-2-351-7".
        Assert.That(saved.LogElements("RegenMeasKey"), [Is].EqualTo("P000003-02-2-351-7"))
        Assert.That(saved.LogElements("StemCount"), [Is].EqualTo("3"))
        Assert.That(saved.LogElements("CropCount"), [Is].EqualTo("1"))
        ' Plot 3 had no regeneration before, so the list now holds exactly the new item.
        Assert.That(Facade.GetPlotRegenList(PlotID(3)).Count, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub StoredRegenSavesChangedElementsAndCalculations()
        Dim plotRegen = Facade.GetPlotRegenList(PlotID(1))
        Assert.That(plotRegen.Count, [Is].EqualTo(3))
        Dim regenKey As Guid = Nothing
        For Each item As IPlotRegenListItem In plotRegen
            ' Among plot 1's three items, the one with IDBH 5 is picked; its CalcDBH of "0.5" is
            ' IDBH divided by 10.
            If item.IDBH = 5 Then regenKey = item.RegenKey
        Next
        Dim regen = Facade.GetRegen(regenKey)
        Assert.That(regen.CalcElements("CalcDBH"), [Is].EqualTo("0.5"))
        regen.ChangeElement("StemCount", "14")
        ' Calculated elements are written through their own method. The save must store the new
        ' one and keep the existing CalcDBH.
        regen.ChangeCalcElement("CalcRegenSDI", "2.5")
        regen.Save()

        Dim saved = Facade.GetRegen(regenKey)
        Assert.That(saved.LogElements("StemCount"), [Is].EqualTo("14"))
        Assert.That(saved.CalcElements("CalcRegenSDI"), [Is].EqualTo("2.5"))
        Assert.That(saved.CalcElements("CalcDBH"), [Is].EqualTo("0.5"))
    End Sub

    <Test>
    Public Sub SpeciesCodeThatIsNoNumberIsRefused()
        Dim regen = Facade.NewRegen(PlotID(1))
        ' A species code that is not a number throws inside ChangeElement, and the value is not
        ' applied, so the species name stays "N/A".
        Assert.Throws(Of Exception)(Sub() regen.ChangeElement("SpeciesCode", "DF"))
        Assert.That(regen.SpeciesName, [Is].EqualTo("N/A"))
    End Sub

End Class
