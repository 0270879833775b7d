Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Analysis

<TestFixture>
Public Class AnalysisTests
    Inherits BusinessFixture

    <Test>
    Public Sub AnalysisProjectIsMadeSavedAndDeletedWithItsGenerators()
        ' For the sample project the facade returns the already stored project, so IsNew is False
        ' and its stored file names come with it.
        Dim stored = Facade.NewAnalysisProject(SampleDatabase.SampleProjectID)
        Assert.That(stored.IsNew, [Is].False)
        Assert.That(stored.TUNFileName, [Is].EqualTo("0PCR_CFI.NTU"))
        Assert.That(stored.Generators.ContainsFileName("CFIReports.exe"), [Is].True)

        ' A new GUID names a project not yet stored, so this one is created by Save.
        Dim projectID = Guid.NewGuid()
        Dim project = Facade.NewAnalysisProject(projectID)
        project.TUNFileName = "NEW.TUN"
        project.ProjectPath = "NewAnalysis"
        ' The generator is added under the new project's ID and is saved with the project.
        project.Generators.AddAnalysisGenerator(projectID, "FVSRUN.EXE")
        project.Save()
        Assert.That(Facade.AnalysisProjectExists(projectID), [Is].True)
        Dim saved = Facade.GetAnalysisProject(projectID)
        Assert.That(saved.TUNFileName, [Is].EqualTo("NEW.TUN"))
        Assert.That(saved.Generators.ContainsFileName("FVSRUN.EXE"), [Is].True)

        ' Deleting takes Remove and then Save, and existence is checked only after both.
        saved.Remove()
        saved.Save()
        Assert.That(Facade.AnalysisProjectExists(projectID), [Is].False)
    End Sub

    <Test>
    Public Sub AnalysisRunIsSavedWithItsSpecificationsAndDeleted()
        Dim runs = Facade.GetAnalysisRunsForProject(SampleDatabase.SampleProjectID)
        Assert.That(runs.Count, [Is].EqualTo(1))
        Dim sample = Facade.GetAnalysisRun(CType(runs(0), IAnalysisRunListItem).RunID)
        Assert.That(sample.Title, [Is].EqualTo("Forested plots 2014"))
        Dim sampleSpec = CType(sample.AnalysisRunSpecificationsList(0), IAnalysisRunSpecification)
        Assert.That(sampleSpec.FieldName, [Is].EqualTo("PlotStatus"))
        ' The sample specification belongs to the 2014 measurement (Year2).
        Assert.That(sampleSpec.MeasurementYear, [Is].EqualTo(Year2))

        Dim run = Facade.NewAnalysisRun(Facade.CFIProject)
        run.Title = "Douglas-fir plots"
        run.PlotSelectionBasis = PlotBasisType.Inclusive
        run.PlotList = "1,2"
        Dim spec = run.AnalysisRunSpecificationsList.Add(run.RunID)
        spec.FieldNameID = sampleSpec.FieldNameID
        ' The last measurement period is 2004, so MeasurementYear reads back as Year1 below.
        spec.ProjectPeriodID = Facade.LastMeasurementPeriod.PeriodID
        spec.ComparisonTypeID = ComparatorType.InList
        spec.ValueSet = "1,2"
        run.Save()

        Dim saved = Facade.GetAnalysisRun(run.RunID)
        Assert.That(saved.PlotList, [Is].EqualTo("1,2"))
        Dim savedSpec = CType(saved.AnalysisRunSpecificationsList(0), IAnalysisRunSpecification)
        Assert.That(savedSpec.ComparisonTypeID, [Is].EqualTo(ComparatorType.InList))
        Assert.That(savedSpec.MeasurementYear, [Is].EqualTo(Year1))
        ' Two runs now: the sample run and this one.
        Assert.That(Facade.GetAnalysisRunsForProject(SampleDatabase.SampleProjectID).Count, [Is].EqualTo(2))

        saved.Remove()
        saved.Save()
        Assert.That(Facade.GetAnalysisRunsForProject(SampleDatabase.SampleProjectID).Count, [Is].EqualTo(1))
        ' After the delete, fetching by the old ID still gives a run object, but with no
        ' specifications.
        Assert.That(Facade.GetAnalysisRun(run.RunID).AnalysisRunSpecificationsList.Count, [Is].EqualTo(0))
    End Sub

End Class
