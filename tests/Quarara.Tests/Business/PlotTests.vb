Imports Quarara.Business.Valsavik.Inventory

<TestFixture>
Public Class PlotTests
    Inherits BusinessFixture

    <Test>
    Public Sub NewPlotIsSavedWithItsMeasurementsOfEachPeriod()
        ' The sample project already holds three plots, so the new plot becomes the fourth, which
        ' the project plot count checks further down.
        Dim plot = Facade.NewPlot(SampleDatabase.SampleProjectID)
        plot.PlotNumber = 4
        ' The third entry of the plot type list is expected to carry PlotTypeID 3; the saved plot
        ' is checked against that number, not against the list position.
        plot.PlotTypeID = Facade.GetPlotTypes()(2).PlotTypeID
        plot.Elevation = 1320
        ' Measurements are addressed by period year and element name and always pass as text; the
        ' date goes in as a short date string and is read back through CDate, so both sides use
        ' the same culture.
        plot.ChangeMeasurement(Year2, "PlotStatus", "2")
        plot.ChangeMeasurement(Year2, "MeasurementDate", New Date(2014, 8, 1).ToShortDateString())
        plot.ChangeMeasurement(Year2, "CanopyClosure", "35")
        plot.Save()

        Assert.That(Facade.PlotExists(plot.PlotID), [Is].True)
        Dim saved = Facade.GetPlot(plot.PlotID)
        ' PlotKey comes from PlotNumber padded to six digits after a "P" (4 gives "P000004"); each
        ' period's measurement key adds a dash and the two-digit period number, so Year2 gives
        ' "P000004-02" and Year1 gives "P000004-01".
        Assert.That(saved.PlotKey, [Is].EqualTo("P000004"))
        Assert.That(saved.PlotTypeID, [Is].EqualTo(3S))
        Assert.That(saved.Elevation, [Is].EqualTo(1320S))
        Assert.That(saved.GetMeasurementForPeriod(Year2, "PlotMeasKey"), [Is].EqualTo("P000004-02"))
        Assert.That(saved.GetMeasurementForPeriod(Year2, "PlotStatus"), [Is].EqualTo("2"))
        Assert.That(CDate(saved.GetMeasurementForPeriod(Year2, "MeasurementDate")), [Is].EqualTo(New Date(2014, 8, 1)))
        Assert.That(saved.GetMeasurementForPeriod(Year2, "CanopyClosure"), [Is].EqualTo("35"))
        Assert.That(saved.GetMeasurementForPeriod(Year1, "PlotMeasKey"), [Is].EqualTo("P000004-01"))
        ' Saving creates a measurement row for Year1 too, even though it was never touched; "-1"
        ' is what an element without a value reads as.
        Assert.That(saved.GetMeasurementForPeriod(Year1, "PlotStatus"), [Is].EqualTo("-1"))
        Assert.That(Facade.GetProjectPlots(SampleDatabase.SampleProjectID).Count, [Is].EqualTo(4))
        ' A recorder upload saves the same new plot again for each further measurement line.
        plot.ChangeMeasurement(Year1, "PlotStatus", "1")
        ' The second Save of the same object has to update the rows it just inserted; the Year1
        ' status read back from a fresh load shows that it did.
        plot.Save()
        Assert.That(Facade.GetPlot(plot.PlotID).GetMeasurementForPeriod(Year1, "PlotStatus"), [Is].EqualTo("1"))
    End Sub

    <Test>
    Public Sub ChangedMeasurementOfAStoredPlotIsSaved()
        ' Only the Year1 StandAge changes here. The Year2 value must keep its stored 55, and the
        ' plot's two trees must survive a plot save.
        Dim plot = Facade.GetPlot(PlotID(2))
        plot.ChangeMeasurement(Year1, "StandAge", "47")
        plot.Save()

        Dim saved = Facade.GetPlot(PlotID(2))
        Assert.That(saved.GetMeasurementForPeriod(Year1, "StandAge"), [Is].EqualTo("47"))
        Assert.That(saved.GetMeasurementForPeriod(Year2, "StandAge"), [Is].EqualTo("55"))
        Assert.That(saved.PlotTrees.Count, [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub PlotThatBreaksARuleReportsItsBrokenCheck()
        ' Plot 3 is stored with PlotStatus 9, so the range check is already broken as soon as the
        ' plot loads.
        Dim plot = Facade.GetPlot(PlotID(3))
        Assert.That(plot.BrokenErrorChecks.Count, [Is].EqualTo(1))
        Dim check = plot.BrokenErrorChecks.GetFirstBrokenCheck("PlotStatus")
        Assert.That(check.Description, Does.StartWith("2014 <P01>PlotStatus value 9 outside range 1 to 4."))

        ' The checks run again on every ChangeMeasurement. "4.4" lies inside 1 to 4 but still
        ' leaves one broken check; the whole number 4 clears it.
        plot.ChangeMeasurement(Year2, "PlotStatus", "4.4")
        Assert.That(plot.BrokenErrorChecks.Count, [Is].EqualTo(1))
        plot.ChangeMeasurement(Year2, "PlotStatus", "4")
        Assert.That(plot.BrokenErrorChecks.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub ARuleThatIsSwitchedOffIsNotChecked()
        Dim plot = Facade.GetPlot(PlotID(1))
        ' Aspect 400 is out of any compass range, yet no check breaks, because the rule that would
        ' test it is switched off in the sample data.
        plot.Aspect = 400
        Assert.That(plot.BrokenErrorChecks.Count, [Is].EqualTo(0))
    End Sub

End Class
