Imports Mono.Data.Sqlite
Imports Quarara.BradeLio
Imports Quarara.Core.UI
Imports Quarara.Valsavik.UI

''' <summary>
''' The Processing tab of the CFI module as the program opens it over a copy of the sample project
''' (in a folder of its own, where the exports go), and the processing steps run by the module's
''' processor over the sample's plots. Expected values are worked out by hand from the formulas.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ProcessingTests

    Private Context As QuararaApplicationContext
    Private Folder As String
    Private DatabaseFile As String

    <SetUp>
    Public Sub OpenTheSampleProject()
        Folder = Path.Combine(Path.GetTempPath(), "Processing-" & Guid.NewGuid().ToString())
        Directory.CreateDirectory(Folder)
        DatabaseFile = Path.Combine(Folder, "sample.mdb")
        File.Move(SampleDatabase.Create(), DatabaseFile)
        NewCatalogue({SampleProjectID.ToString.ToUpper, JetConnectionString(DatabaseFile)})
        Context = StartProgram(0)
        OpenProject(Context.MainForm, SampleProjectID)
    End Sub

    <TearDown>
    Public Sub CloseTheProgram()
        CloseProgram(Context)
        SqliteConnection.ClearAllPools()
        Directory.Delete(Folder, True)
    End Sub

#Region "Helpers"

    ''' <summary>
    ''' The Processing tab, shown.
    ''' </summary>
    Private Function ProcessingView() As CFIProcessingView
        Dim main = Context.MainForm
        DirectCast(main, Form).Show()
        Dim tabs = DirectCast(main.MainAppWorkspace.CurrentView, CFIMainView).CFIProjectTabSpace
        tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).Single(Function(p) TypeOf p.Tag Is CFIProcessingView)
        Application.DoEvents()
        Return DirectCast(tabs.SelectedTab.Tag, CFIProcessingView)
    End Function

    ''' <summary>
    ''' Moves all plots to the selected list (unless none) and checks the named steps (all when none
    ''' is named), then clicks Process; returns the log.
    ''' </summary>
    Private Function Process(view As CFIProcessingView, allPlots As Boolean, ParamArray steps As String()) As String
        If allPlots Then FindControl(Of Button)(view, "MoveAllRightButton").PerformClick()
        For Each node As TreeNode In FindControl(Of TreeView)(view, "ProcessStepTreeView").Nodes(0).Nodes
            node.Checked = steps.Length = 0 OrElse steps.Contains(node.Text)
        Next
        FindControl(Of Button)(view, "ProcessButton").PerformClick()
        Return FindControl(Of TextBox)(view, "LogInfoTextBox").Text
    End Function

    ''' <summary>
    ''' Runs the named steps over every plot of the current period with the module's processor, as the
    ''' Process button does.
    ''' </summary>
    Private Sub RunSteps(ParamArray steps As String())
        Dim controller = DirectCast(Context.ApplicationController.GetAppModuleByName(SampleProjectID.ToString.ToUpper), IVALSAVIKController)
        Dim processor As New CFIProcessor(controller)
        processor.SetCalculationType(CalculationMethodType.Calculation)
        processor.SetTreeTrackingType(controller.ProjectTreeTracking)
        Dim plots = controller.BusinessFacade.GetPlotNumberListForPeriod(controller.BusinessFacade.CurrentMeasurementPeriod.PeriodID)
        processor.Process(plots, processor.GetProcessingStepList.Where(Function(s) steps.Contains(s.Name)).ToList)
    End Sub

    Private Function Value(sql As String) As Object
        Return SampleDatabase.Scalar(DatabaseFile, sql)
    End Function

    Private Function Calculation(treeMeasKey As String, column As String) As Double
        Return CDbl(Value($"SELECT {column} FROM TreeCalculations WHERE TreeMeasKey = '{treeMeasKey}'"))
    End Function

#End Region

#Region "Jobs"

    <Test>
    Public Sub ProcessingAllPlotsAndStepsFillsTheTreeCalculationsAndPlotSummaries()
        Dim log = Process(ProcessingView(), True)

        Assert.That(log, Does.Contain("Loading Plots").And.Contain("Saving plot(s)").And.EndsWith("FINISHED PLOT PROCESSING"))
        Assert.That(log, Does.Not.Contain("error"))
        ' Douglas-fir, plot 1, 2014: measured height 112; form class (0.6 + 0.76 * 17.1 + 0.002 *
        ' 17.1^2) / 17.1 = 0.829; SDI (17.1 / 10)^1.605 = 2.37.
        Dim fir = "P000001-0001-02"
        Assert.That(Calculation(fir, "CalcTotalHeight"), [Is].EqualTo(112))
        Assert.That(Calculation(fir, "CalcFormClass"), [Is].EqualTo(83))
        Assert.That(Calculation(fir, "CalcTreeSDI"), [Is].EqualTo(2.4).Within(0.0001))
        Assert.That(Calculation(fir, "CalcCUFTGrossVol"), [Is].GreaterThan(0))
        Assert.That(Calculation(fir, "CalcBDFTGrossVol"), [Is].GreaterThan(0))
        Assert.That(Calculation(fir, "CalcGrnBioAboveGroundTotLB"), [Is].GreaterThan(0))
        ' The 5.2-inch cedar is under the 9-inch board foot minimum.
        Assert.That(Calculation("P000001-0003-02", "CalcCUFTGrossSecondMerchVol"), [Is].GreaterThan(0))
        Assert.That(Calculation("P000001-0003-02", "CalcBDFTGrossVol"), [Is].EqualTo(0))
        ' Live trees of plot 1 in 2014: 5 per acre at 1.595 sq ft and 20 per acre at 0.147 sq ft.
        Assert.That(Value("SELECT TreesPerAcre FROM PlotSummaries WHERE PlotMeasKey = 'P000001-02' AND VolumeKey = 0"), [Is].EqualTo(25))
        Assert.That(CDbl(Value("SELECT BasalAreaAcre FROM PlotSummaries WHERE PlotMeasKey = 'P000001-02' AND VolumeKey = 0")), [Is].EqualTo(10.915).Within(0.001))
    End Sub

    <Test>
    Public Sub ProcessingWithNoPlotSelectedOnlySaysSo()
        Dim log = Process(ProcessingView(), False)

        Assert.That(log, Does.Contain("No plots selected").And.EndsWith("FINISHED PLOT PROCESSING"))
        Assert.That(Value("SELECT COUNT(*) FROM TreeCalculations"), [Is].EqualTo(5))
    End Sub

    <Test>
    Public Sub CheckingTheStepTreesRootSelectsNoStep()
        Dim view = ProcessingView()
        Dim volumes = "SELECT COUNT(*) FROM TreeCalculations WHERE CalcCuFtTotalVol > 0"
        Dim before = Value(volumes)
        FindControl(Of TreeView)(view, "ProcessStepTreeView").Nodes(0).Checked = True
        FindControl(Of Button)(view, "MoveAllRightButton").PerformClick()
        FindControl(Of Button)(view, "ProcessButton").PerformClick()

        Assert.That(FindControl(Of TextBox)(view, "LogInfoTextBox").Text, Does.EndWith("FINISHED PLOT PROCESSING"))
        Assert.That(Value(volumes), [Is].EqualTo(before))
    End Sub

    <Test>
    Public Sub CancelInTheProgressDialogStopsTheRunBeforeTheNextPlot()
        ' The user clicks Cancel while plot 1 is processed.
        Dim watch As New Timer With {.Interval = 1}
        AddHandler watch.Tick, Sub(sender, e)
                                   Dim meter = Application.OpenForms.OfType(Of Quarara.Core.UI.WinForms.ProgressDialogForm).FirstOrDefault()
                                   If meter IsNot Nothing AndAlso meter.PrimaryLabel.Text.StartsWith("Plot 1") Then
                                       watch.Stop()
                                       ClickButton(meter, "Cancel")
                                   End If
                               End Sub
        watch.Start()
        Dim log = Process(ProcessingView(), True)

        Assert.That(log, Does.Contain("PROCESSING CANCELED.").And.EndsWith("FINISHED PLOT PROCESSING"))
        Assert.That(Value("SELECT TreesPerAcre FROM PlotSummaries WHERE PlotMeasKey = 'P000003-01' AND VolumeKey = 0"), [Is].InstanceOf(Of DBNull))
    End Sub

    <Test>
    Public Sub TheTunStepWritesTheReferenceTextTunAndBlockFilesBesideTheDatabase()
        Value("UPDATE TreeCalculations SET CalcBDFTHeight = 64 WHERE TreeMeasKey = 'P000001-0001-01'")
        Process(ProcessingView(), True, "Generate CFI TUN")

        ' One reference line per plot: plot, first record, last growing seasons (none for plot 3,
        ' unmeasured in 2014), plot statuses and the growth period of the second measurement.
        Dim reference = File.ReadAllLines(Path.Combine(Folder, "0PCR_CFI.REF"))
        Assert.That(reference, [Is].EqualTo({"0000000001 00001 2003 2013 0001 0001 0010",
                                              "0000000002 00007 2003 2013 0001 0001 0010",
                                              "0000000003 00010 2003 0000 0001 0009 0010"}))
        ' Ten records (six trees, four regeneration) of the Northwestern layout: the plot, 2 + 11 * 2
        ' shorts and 13 * 2 singles.
        Dim text = File.ReadAllLines(Path.Combine(Folder, "0PCR_CFI.TXT"))
        Assert.That(text.Length, [Is].EqualTo(10))
        ' The ninth single of the first period is the board-foot height, not the total height (98).
        Assert.That(text(0).Split({":C:"}, StringSplitOptions.None)(1).Split(","c)(8), [Is].EqualTo("64"))
        Assert.That(New FileInfo(Path.Combine(Folder, "0PCR_CFI.NTU")).Length, [Is].EqualTo(10 * (4 + 24 * 2 + 26 * 4)))
        Dim block = File.ReadAllLines(Path.Combine(Folder, "0PCR_CFI.BLK"))
        Assert.That(block(0), Does.StartWith("202 (202) Douglas-fir"))
        Assert.That(block(5), [Is].EqualTo("000       ALL SOFTWOOD SPECIES"))
    End Sub

    <Test>
    Public Sub TheFvsStepFillsTheStandAndTreeTablesOfTheProjectDatabase()
        ' Problem code 25 is the first FVSDamageCodes label in label order (Broken top: 96); a
        ' severity above 0 is severity 3.
        Value("UPDATE TreeMeasurements SET Problem1 = 25, Severity1 = 2 WHERE TreeMeasKey = 'P000001-0001-02'")
        ' Damage2 takes Problem2 (root disease: 60); a second grouping column that no plot has ends
        ' the groups.
        Value("UPDATE FVSInitializationData SET ColumnID = 'B40A9D63-643A-5E12-9154-CBC8F5F6E1D0' WHERE FVSFieldName = 'Damage2'")
        Value("UPDATE TreeMeasurements SET Problem2 = 11, Severity2 = 1 WHERE TreeMeasKey = 'P000001-0001-02'")
        Value("INSERT INTO FVSInitializationData (FieldNumber, FVSTableName, FVSFieldName, FVSFieldDataType, ColumnID) VALUES (2, 'Groups', 'TreeRemarks', 'TEXT', 'AFEC40DE-0AEF-575E-99D6-33A2AEB83FCC')")
        Process(ProcessingView(), True, "Generate FVSDb")

        Assert.That(Value("SELECT COUNT(*) FROM FVS_StandInit"), [Is].EqualTo(3))
        Assert.That(Value("SELECT Groups FROM FVS_StandInit WHERE Stand_ID = 'PLT000001'"), [Is].EqualTo("Compartment_11  All_Plots"))
        ' Forest classification 1 crosses to forest type 201; the 2014 site index of plot 1 is 120.
        Assert.That(Value("SELECT Forest_Type FROM FVS_StandInit WHERE Stand_ID = 'PLT000001'"), [Is].EqualTo(201))
        Assert.That(Value("SELECT Site_Index FROM FVS_StandInit WHERE Stand_ID = 'PLT000001'"), [Is].EqualTo(120))
        ' Six trees, and the 2014 regeneration of plots 1 and 2: stems times 50 per acre.
        Assert.That(Value("SELECT COUNT(*) FROM FVS_TreeInit WHERE Tree_ID > 0"), [Is].EqualTo(6))
        Assert.That(Value("SELECT Tree_Count FROM FVS_TreeInit WHERE Stand_ID = 'PLT000001' AND Tree_ID = 0"), [Is].EqualTo(450))
        Assert.That(Value("SELECT Damage1 || '/' || Severity1 FROM FVS_TreeInit WHERE Stand_ID = 'PLT000001' AND Tree_ID = 1"), [Is].EqualTo("96/3"))
        Assert.That(Value("SELECT Damage2 || '/' || Severity2 FROM FVS_TreeInit WHERE Stand_ID = 'PLT000001' AND Tree_ID = 1"), [Is].EqualTo("60/3"))
    End Sub

    <Test>
    Public Sub TheLastPlotOfEitherListMovesToTheOther()
        Dim view = ProcessingView()
        Dim available = FindControl(Of ListBox)(view, "SourceListListBox")
        Dim selected = FindControl(Of ListBox)(view, "SelectedListListBox")
        available.SelectedIndex = available.Items.Count - 1
        Dim plot = available.SelectedItem
        FindControl(Of Button)(view, "MoveSelectedRightButton").PerformClick()
        Assert.That(selected.Items, Has.Member(plot))

        FindControl(Of Button)(view, "MoveAllRightButton").PerformClick()
        selected.SelectedIndex = selected.Items.Count - 1
        plot = selected.SelectedItem
        FindControl(Of Button)(view, "MoveSelectedLeftButton").PerformClick()
        Assert.That(available.Items, Has.Member(plot))
    End Sub

    <Test>
    Public Sub ImportAsciiAddsAndUpdatesPlotsTreesAndRegeneration()
        Dim view = ProcessingView()
        Dim data = Path.Combine(Folder, "plots.csv")
        ' A header with no measurement record (a new plot 5) leaves the next header its own plot.
        File.WriteAllLines(data, {
            "0,B1B2B3B4-0000-4000-8000-000000000005,2,5,7,25,2014,1,GH",
            "0,C471D7CF-EF79-582D-AF7C-7906F2034053,2,1,7,23,2014,1,GH",
            "1,A0C47DD7-799D-57B1-A008-02EAA8B09BD1,11,2,1,15,180,2,1240,TSHE/GASH,80,,,,,,,,,1,100,,75,,12,,Remeasured",
            "2,7DB4B29F-76CB-5656-B5F9-7D68A39D3210,1,1,202,-1,0,0,-1,142,173,-1,0,0,-1,55,65,-1,98,114,-1,-1,0,0,0,0,0,0,-1,-1,40,45,-1,-1,-1,-1,-1,Top checked",
            "3,539B8D05-3B60-57A0-BDF5-BA9C56796491,1,202,10,7,2,New regen",
            "0,A0A10334-74C1-56C8-A8CA-927D0F332FF6,2,4,7,24,2014,1,GH",
            "1,EB39E5DE-3A4A-59AF-AE44-554F6B472F33,14,2,1,20,90,2,1100,TSHE/GASH,60,,,,,,,,,1,100,,40,,12,,New plot",
            "2,83033CD9-ACC2-5325-BE06-6E3021ACC1D3,1,1,351,-1,-1,0,-1,-1,112,-1,-1,0,-1,-1,35,-1,-1,68,-1,-1,0,0,0,0,0,0,-1,-1,-1,40,-1,-1,-1,-1,-1,"})
        WhenShown("Open", Sub(dialog)
                              AllControls(dialog).OfType(Of ComboBox).Where(Function(c) c.GetType() Is GetType(ComboBox)).OrderBy(Function(c) c.Top).First().Text = "plots.csv"
                              ClickButton(dialog, "Open")
                          End Sub)
        FindControl(Of ToolStrip)(view, "ToolStrip1").Items("ImportASCIIToolStripButton").PerformClick()

        Assert.That(Value("SELECT StandAge || ' ' || PlotRemarks FROM PlotMeasurements WHERE PlotMeasKey = 'P000001-02'"), [Is].EqualTo("75 Remeasured"))
        Assert.That(Value("SELECT IDBH || ' ' || TotalHeight FROM TreeMeasurements WHERE TreeMeasKey = 'P000001-0001-02'"), [Is].EqualTo("173 114"))
        Assert.That(Value("SELECT StemCount FROM RegenMeasurements WHERE RegenMeasKey = 'P000001-02-1-202-10'"), [Is].EqualTo(7))
        Assert.That(Value("SELECT IDBH FROM TreeMeasurements WHERE TreeMeasKey = 'P000004-0001-02'"), [Is].EqualTo(112))
        ' The new plot keeps the ID of its record, so importing the file again finds it.
        Assert.That(Value("SELECT PlotNumber FROM Plots WHERE PlotID = 'A0A10334-74C1-56C8-A8CA-927D0F332FF6'"), [Is].EqualTo(4))
    End Sub

#End Region

#Region "Rules the steps rest on"

    <Test>
    Public Sub DiameterIsTheMeasuredTenthsOfLiveTreesOnMeasuredPlots()
        RunSteps("Populate DBH")

        ' IDBH 171: 17.1 inches, basal area 0.00545415 * 17.1^2 = 1.595 sq ft.
        Assert.That(Calculation("P000001-0001-02", "CalcDBH"), [Is].EqualTo(17.1).Within(0.0001))
        Assert.That(Calculation("P000001-0001-02", "CalcBA"), [Is].EqualTo(1.595).Within(0.0001))
        ' History 4 (thinned) is not live; plot 3 has status 9 in 2014, so it was not measured.
        Assert.That(Calculation("P000001-0002-02", "CalcDBH"), [Is].EqualTo(0))
        Assert.That(Calculation("P000003-0001-02", "CalcDBH"), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub PerAcreExpansionFollowsTheMinorPlotOnEveryPlot()
        RunSteps("Set Per Acre Expansion")

        Assert.That(Calculation("P000001-0003-02", "PerAcreExpansion"), [Is].EqualTo(20))
        Assert.That(Calculation("P000003-0001-02", "PerAcreExpansion"), [Is].EqualTo(5))
        ' No minor plot recorded.
        Assert.That(Calculation("P000001-0003-01", "PerAcreExpansion"), [Is].EqualTo(0))
        ' Regeneration on minor plot 2 (the sample holds 50).
        Assert.That(Value("SELECT PerAcreExpansion FROM RegenCalculations WHERE RegenMeasKey = 'P000001-01-2-242-3'"), [Is].EqualTo(20))
    End Sub

    <Test>
    Public Sub SiteIndexComesFromThePlotsSiteTreeByTheSpeciesEquation()
        RunSteps("Calculate Site Index")

        ' NC128, Douglas-fir: (4.5 + 98) (1 - e^(-0.02 * 55))^-0.5 = 125.5 and for 112 ft at 65 years
        ' 136.6; Meyer, ponderosa pine: 0.9 * 105 = 94.5 at 90 years (class 9, half to even) and
        ' 0.85 * 110 = 93.5 at 100; RA1, red alder: 49.07 and 49.97.
        Dim siteIndex = Function(key As String) Value($"SELECT CalcSiteIndex FROM PlotMeasurements WHERE PlotMeasKey = '{key}'")
        Assert.That({siteIndex("P000001-01"), siteIndex("P000001-02"), siteIndex("P000002-01"), siteIndex("P000002-02"), siteIndex("P000003-01"), siteIndex("P000003-02")},
                    [Is].EqualTo({125, 137, 94, 94, 49, 50}))
    End Sub

    <Test>
    Public Sub TheBarrettEquationRaisesTheWholeGrowthTermToItsPower()
        Value("UPDATE SpeciesMerchantabilityStandards SET SiteIndexEquation = 'SI_BARRETT_PNW232' WHERE SpeciesCode = 122")
        RunSteps("Calculate Site Index")

        ' Ponderosa pine of 105 ft at 90 years: 100.43 - 1.0377 * 128.9 * (1 - e^(-1.526))^1.231 +
        ' 1.0377 * (105 - 4.5) = 105.8.
        Assert.That(Value("SELECT CalcSiteIndex FROM PlotMeasurements WHERE PlotMeasKey = 'P000002-01'"), [Is].EqualTo(106))
    End Sub

    <Test>
    Public Sub TheBrickellEquationTakesTheCubeOfTheAge()
        Value("UPDATE Species SET SpeciesCode = 108 WHERE SpeciesCode = 122")
        Value("UPDATE SpeciesMerchantabilityStandards SET SpeciesCode = 108, SiteIndexEquation = 'SI_BRICKELL' WHERE SpeciesCode = 122")
        Value("UPDATE PlotMeasurements SET SISpecies = 108 WHERE PlotMeasKey = 'P000002-01'")
        RunSteps("Calculate Site Index")

        ' 105 ft at 90 years: the age terms -1.929 + 4.175 - 1.671 (6.167E-06 * (90^3 - 100^3)),
        ' the height terms -7.504 + 23.468 - 11.027, so 1.0295 + 0.62973 * 110.51 = 70.6.
        Assert.That(Value("SELECT CalcSiteIndex FROM PlotMeasurements WHERE PlotMeasKey = 'P000002-01'"), [Is].EqualTo(71))
    End Sub

    <Test>
    Public Sub TheKempsEquationStoresItsCubicVolume()
        Value("UPDATE SpeciesMerchantabilityStandards SET VolumeEquation = 'Kemps' WHERE SpeciesCode = 202")
        RunSteps("Populate DBH", "Calculate Total Tree Heights", "Calculate Tree Volume")

        ' Douglas-fir of 17.1 in and 112 ft: 0.204 * 17.1^2 * 112 / 100 - 0.749 = 66.06.
        Assert.That(Calculation("P000001-0001-02", "CalcCUFTGrossVol"), [Is].EqualTo(66.06).Within(0.001))
    End Sub

    <Test>
    Public Sub TheHardwoodEquationGivesVolumeFromTheSpeciesMinimumDiameterUp()
        Value("UPDATE SpeciesMerchantabilityStandards SET VolumeEquation = 'SWHardwoods', CUFTMinDBH = 4 WHERE SpeciesCode = 202")
        RunSteps("Populate DBH", "Calculate Total Tree Heights", "Calculate Tree Volume")

        ' 17.1 in and 112 ft, no stem count recorded: (-0.29013 + 0.126114 * (17.1^2 * 112)^(1/3))^3 = 52.51.
        Assert.That(Calculation("P000001-0001-02", "CalcCUFTGrossVol"), [Is].EqualTo(52.51).Within(0.01))

        Value("UPDATE SpeciesMerchantabilityStandards SET CUFTMinDBH = 18 WHERE SpeciesCode = 202")
        RunSteps("Calculate Tree Volume")
        Assert.That(Calculation("P000001-0001-02", "CalcCUFTGrossVol"), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub AVolumeEquationThatCannotBeCalculatedIsReported()
        Value("UPDATE SpeciesMerchantabilityStandards SET VolumeEquation = 'Unknown' WHERE SpeciesCode = 202")
        Dim log = Process(ProcessingView(), True, "Populate DBH", "Calculate Tree Volume")

        Assert.That(log, Does.Contain("Unable to calculate volume with equation Unknown for species 202 of tree 1 on plot 1."))
    End Sub

    <Test>
    Public Sub TopDiameterInsideBarkComesFromTheStoredOutsideBarkDiameterOnEveryRun()
        Value("UPDATE TreeCalculations SET CalcBDFTTopDOB = 8 WHERE TreeMeasKey = 'P000001-0001-01'")
        RunSteps("Calculate Top DIB")
        RunSteps("Calculate Top DIB")

        ' Douglas-fir: -0.1667 + 0.9667 * 8 = 7.6.
        Assert.That(Calculation("P000001-0001-01", "CalcBDFTTopDIB"), [Is].EqualTo(7.6).Within(0.001))
    End Sub

    <Test>
    Public Sub StandDensityIndexFollowsThePlotType()
        RunSteps("Populate DBH", "Set Per Acre Expansion", "Calculate SDI")

        ' Fixed radius plot 1: (17.1 / 10)^1.605 = 2.37. Variable radius plot 3, 2004: 5 per acre /
        ' 0.422 sq ft * 8.8 in / 40.2717 = 2.59.
        Assert.That(Calculation("P000001-0001-02", "CalcTreeSDI"), [Is].EqualTo(2.4).Within(0.0001))
        Assert.That(Calculation("P000003-0001-01", "CalcTreeSDI"), [Is].EqualTo(2.6).Within(0.0001))
    End Sub

    <Test>
    Public Sub FuelLoadsOfEachTransectComeFromItsTalliesAndPieces()
        RunSteps("Calculate Fuels")

        ' Transect 1, 30 percent slope (factor 1.044): 1-hour 11.64 * 10 * 0.0151 * 0.48 * 1.13 *
        ' 1.044 / 6 = 0.166; sound piece 11.64 * 5^2 * 0.4 * 1.044 / 50 = 2.431, rotten 11.64 * 4^2 * 0.3
        ' * 1.044 / 50 = 1.167; total with 10-hour 0.952 and 100-hour 2.527: 7.242.
        Dim load = Function(column As String, transect As Integer) CDbl(Value($"SELECT {column} FROM FuelsTransects WHERE TransectNumber = {transect}"))
        Assert.That(load("TransectTons1Hour", 1), [Is].EqualTo(0.1659).Within(0.0001))
        Assert.That(load("TransectTons1000SHour", 1), [Is].EqualTo(2.4305).Within(0.0001))
        Assert.That(load("TransectTons1000RHour", 1), [Is].EqualTo(1.1666).Within(0.0001))
        Assert.That(load("TransectTotalTonsAcre", 1), [Is].EqualTo(7.2423).Within(0.0001))
        ' Transect 2 has no lengths or slope: 6 ft for 1-hour fuels, 11.64 * 4 * 0.0151 * 0.48 * 1.13 / 6.
        Assert.That(load("TransectTons1Hour", 2), [Is].EqualTo(0.0636).Within(0.0001))
        Assert.That(load("TransectAverageDuffDepth", 2), [Is].EqualTo(1))
    End Sub

#End Region

End Class
