Imports Quarara.BradeLio
Imports Quarara.Valsavik.UI
Imports Mono.Data.Sqlite

''' <summary>
''' The Inventory tab's reports and field data recorder (FDR) files, run from its Reports &gt;
''' Inventory menu on a copy of the sample project kept in a folder of its own (the reports and the
''' validation rules file are written beside the database). Files picked in the program's file
''' dialogs sit in a folder that stays: Mono's file dialogs open in the last folder they used.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class InventoryReportsTests

    ''' <summary>
    ''' The running program, started afresh in each SetUp and disposed in TearDown.
    ''' </summary>
    Private Context As QuararaApplicationContext
    ''' <summary>
    ''' A new GUID-named temp folder for each test. The database copy, the reports and
    ''' ValidationRules.xml are all written here, so Directory.Delete in TearDown removes them
    ''' together.
    ''' </summary>
    Private Folder As String
    Private Database As String
    ''' <summary>
    ''' Shared by every test and never deleted, because the program's file dialogs reopen in the
    ''' last folder they used. TearDown empties its files instead.
    ''' </summary>
    Private Shared ReadOnly Picked As String = Path.Combine(Path.GetTempPath(), "InventoryReportsTests")

    <SetUp>
    Public Sub OpenTheSampleProject()
        ' A folder of its own per test matters because Report compares every report against the
        ' same file name, 0PCR_CFI.OUT. Without it, a report left by an earlier test could be
        ' read.
        Folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(Folder)
        Directory.CreateDirectory(Picked)
        Database = Path.Combine(Folder, "sample.mdb")
        ' Moving the new database into Folder puts the program's output files beside it, where the
        ' tests look for them.
        File.Move(SampleDatabase.Create(), Database)
        ' The ID is upper-cased because OpenProject compares the navigator item's ID against the
        ' upper-cased GUID.
        NewCatalogue({SampleDatabase.SampleProjectID.ToString.ToUpper, SampleDatabase.JetConnectionString(Database)})
        ' A minimum splash time of zero seconds, so startup waits for nothing.
        Context = StartProgram(0)
        DirectCast(Context.MainForm, Form).Show()
        OpenProject(Context.MainForm, SampleDatabase.SampleProjectID)
        ' A job that fails says so in a message box, which is answered so that the test can end.
        For Each title In {"Report Generation Error", "FDR Processing Error"}
            ' WhenShown's timer stops at its first match. Each error box title is therefore
            ' answered at most once per test.
            WhenShown(title, Sub(box) ClickButton(box, "OK"))
        Next
    End Sub

    <TearDown>
    Public Sub CloseTheProgram()
        ' The program's forms and context go first, then the pooled SQLite connections are
        ' cleared, so no connection still holds the database when its folder is deleted.
        CloseProgram(Context)
        SqliteConnection.ClearAllPools()
        Directory.Delete(Folder, True)
        ' Only the files go. Picked itself must stay for the dialogs.
        For Each leftOver In Directory.GetFiles(Picked)
            File.Delete(leftOver)
        Next
    End Sub

    ''' <summary>
    ''' Searches the whole control tree of the main form. Single throws unless exactly one inventory
    ''' view is present.
    ''' </summary>
    Private Function Inventory() As CFIInventoryView
        Return AllControls(DirectCast(Context.MainForm, Form)).OfType(Of CFIInventoryView).Single
    End Function

    ''' <summary>
    ''' Selects exactly the given plot numbers and deselects every other plot. Each item's text must
    ''' parse as an integer. With no arguments, every plot ends up deselected.
    ''' </summary>
    Private Sub SelectPlots(ParamArray numbers As Integer())
        For Each item As ListViewItem In Inventory.InventoryPlotList.Items
            item.Selected = numbers.Contains(CInt(item.Text))
        Next
    End Sub

    ''' <summary>
    ''' Returns an array rather than a single item, so a test can see zero entries once the
    ''' Inventory tab has been left.
    ''' </summary>
    Private Function InventoryMenus() As ToolStripItem()
        Return Context.MainForm.MainAppReportsMenu.DropDownItems.Cast(Of ToolStripItem).Where(Function(i) i.Name = "ReportsInventoryMenuItem").ToArray
    End Function

    Private Sub Choose(menuItem As String)
        ' Single throws unless exactly one Inventory menu is on the Reports menu.
        DirectCast(InventoryMenus.Single, ToolStripMenuItem).DropDownItems(menuItem).PerformClick()
    End Sub

    ''' <summary>
    ''' Chooses the report and returns the text its viewer shows, which must be the output file's.
    ''' </summary>
    Private Function Report(menuItem As String, viewerTitle As String) As String
        Dim shown As String = Nothing
        ' The handler must be registered before Choose, because the viewer opens modally and
        ' Choose returns only once it closes. Closing the viewer from inside the handler is what
        ' lets Choose return.
        WhenShown(viewerTitle, Sub(viewer)
                                   shown = AllControls(viewer).OfType(Of TextBox).Single.Text
                                   viewer.Close()
                               End Sub)
        Choose(menuItem)
        ' Every report is expected in the same file. If the viewer never opened, shown is still
        ' Nothing and this check fails.
        Assert.That(shown, [Is].EqualTo(File.ReadAllText(Path.Combine(Folder, "0PCR_CFI.OUT"))))
        Return shown
    End Function

    ''' <summary>
    ''' Answers a file dialog of the program with a file name typed in its name box.
    ''' </summary>
    Private Sub WhenAsked(title As String, fileName As String, button As String)
        WhenShown(title, Sub(dialog)
                             ' The name box is taken to be the dialog's only drop-down-style
                             ' ComboBox.
                             AllControls(dialog).OfType(Of ComboBox).Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                             ClickButton(dialog, button)
                         End Sub)
    End Sub

    Private Function Query(sql As String) As String
        ' Convert.ToString reads both NULL and Nothing as an empty string. That is why one check
        ' below wraps its column in quote().
        Return Convert.ToString(SampleDatabase.Scalar(Database, sql))
    End Function

    <Test>
    Public Sub PlotListingListsTheSelectedPlotsWithTheirTreesAndRegeneration()
        ' Plots 1 and 3 are selected, so plot 2 must be absent from the listing.
        SelectPlots(1, 3)
        Dim listing = Report("ReportsPlotListingMenuItem", "Plot Listing Viewer")
        Assert.That(listing, Does.Contain("CEDAR RIVER RESERVATION - 2014 CFI PLOT LISTING"))
        Assert.That(listing, Does.Contain("PLOT NUMBER:       1").And.Contain("PLOT NUMBER:       3").And.Not.Contain("PLOT NUMBER:       2"))
        Assert.That(listing, Does.Contain("2014  Status to be checked"))
        Assert.That(listing, Does.Contain("         351  2014     1     0   101    70   40    55"))
        Assert.That(listing, Does.Contain("  2004     2     242     3      4     1"))

        ' With nothing selected, the report must be empty, and Report still checks that the empty
        ' viewer text matches the file.
        SelectPlots()
        Assert.That(Report("ReportsPlotListingMenuItem", "Plot Listing Viewer"), [Is].Empty)
    End Sub

    <Test>
    Public Sub PlotErrorListingAddsTheBrokenChecksOfEachPlot()
        SelectPlots(2, 3)
        Dim listing = Report("ReportsPlotErrorListingMenuItem", "Plot Error Listing Viewer")
        Assert.That(listing, Does.Contain("CFI PLOT ERROR CHECK"))
        ' Splitting on both CRLF and LF counts whole lines whatever ending the report uses.
        ' Exactly one line may start with the P01 range message.
        Assert.That(listing.Split({vbCrLf, vbLf}, StringSplitOptions.None).Count(Function(l) l.StartsWith("2014 <P01>PlotStatus value 9 outside range 1 to 4.")), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub PlotTallySheetsLeaveTheCurrentPeriodsMissingValuesToFillIn()
        SelectPlots(2)
        Dim sheets = Report("ReportsPlotTallySheetsMenuItem", "Plot Tally Viewer")
        Assert.That(sheets, Does.Contain("CFI PLOT TALLY SHEET").And.Contain("CFI PLOT TALLY (TREE DATA)").And.Contain("CFI PLOT TALLY (REGEN DATA)"))
        ' The underscores are the blanks left for the crew to fill in.
        Assert.That(sheets, Does.Contain("2014  07/22/2014      1  CD      2013   10      1    0.9    55   ___      55"))
        Assert.That(sheets, Does.Contain("         122  2014     1     0   204   110  100    30   __   __   __    _"))
    End Sub

    <Test>
    Public Sub BlankTallySheetHasThePageOfEachSection()
        Dim sheet = Report("ReportsBlankTallySheetMenuItem", "Plot Blank Tally Viewer")
        Assert.That(sheet, Does.Contain("CFI PLOT TALLY (PLOT DATA)").And.Contain("CFI PLOT TALLY (TREE DATA)").And.Contain("CFI PLOT TALLY (REGEN DATA)"))
        Assert.That(sheet, Does.Contain("PLOT NUMBER: _______"))
        Assert.That(sheet, Does.Contain("              2014      "))
    End Sub

    <Test>
    Public Sub DownloadWritesOneRecorderFileForEachSelectedPlot()
        SelectPlots(2)
        ' The folder dialog is accepted as it opens. The next check expects the recorder files in
        ' Folder.
        WhenShown("Browse For Folder", Sub(dialog) ClickButton(dialog, "OK"))
        Choose("ReportsFDRDownloadMenuItem")

        ' One file per selected plot, with the plot number padded to four digits: plot 2 gives
        ' PLT0002.CFI.
        Assert.That(Directory.GetFiles(Folder, "PLT*").Select(Function(f) Path.GetFileName(f)), [Is].EqualTo({"PLT0002.CFI"}))
        Dim lines = File.ReadAllLines(Path.Combine(Folder, "PLT0002.CFI"))
        Assert.That(lines(0), Does.StartWith("0,{9F829D5C-BD0D-517D-BFA7-70F6A7431CFA},-1.0,   2,"))
        Assert.That(lines(1), [Is].EqualTo("1,{D336B7AC-2842-5A51-98F3-4B0C3D2BC8EE},12,2,1,8,90,2,980,TSHE/GASH,55,0.9,55,12,Windthrow on the east edge"))
        ' Substring(41) skips "2," (2 characters), the braced GUID (38) and the following comma
        ' (1), leaving only the tree fields to compare.
        Assert.That(lines.Where(Function(l) l.StartsWith("2,")).Select(Function(l) l.Substring(41)), [Is].EqualTo({
            "2014,1,1,122,0,204,,100,110,,,,,,,30,,", "2004,1,1,122,0,188,,90,105,,,,,,,30,,",
            "2014,2,1,202,3,121,,60,88,,,,,,,0,,", "2004,2,1,202,0,121,,50,88,,,,,,,45,,"}))
        Assert.That(lines.Last, [Is].EqualTo("3,{7F352099-02EF-55BF-A95D-3E7B31E75EAA},202,1,8,6,2,"))
    End Sub

    <Test>
    Public Sub UploadSavesTheRecordersDataAndLogsWhatItReadSavedAndRefused()
        ' Plot 1's file updates existing rows and adds a tree and a regeneration row. The tree
        ' record with an empty second field must be refused.
        File.WriteAllLines(Path.Combine(Picked, "PLT0001.csv"), {
            "0,{C471D7CF-EF79-582D-AF7C-7906F2034053},2.0,   1,2014-07-22,1,XY",
            "1,{A0C47DD7-799D-57B1-A008-02EAA8B09BD1},11,2,1,15,180,2,1240,TSHE/GASH,75,1,70,12,",
            "2,{5796B97B-BEA8-49E0-B1DD-8F0BD7FD79BF},2014,1,1,202,1,175,,65,112,,,,,,,45,,",
            "2,{11111111-2222-3333-4444-555555555555},2014,4,1,351,2,25,,5,20,,,,,,,70,,New tree",
            "2,{22222222-2222-3333-4444-555555555555},2014,,1,351,2,25,,5,20,,,,,,,70,,",
            "3,{80ED2572-B06F-5CB8-8E55-539DAAD71EB5},263,1,15,11,3,",
            "3,{AAAAAAAA-BBBB-CCCC-DDDD-EEEEEEEEEEEE},351,2,4,3,1,By the creek"})
        ' A plot number the sample lacks, so its plot and measurements are created by the upload.
        File.WriteAllLines(Path.Combine(Picked, "PLT0004.csv"), {
            "0,{12345678-90AB-CDEF-1234-567890ABCDEF},2.0,   4,2014-07-25,1,GH",
            "1,{87654321-90AB-CDEF-1234-567890ABCDEF},14,2,1,10,45,1,1100,TSHE/GASH,50,0.8,35,12,New plot",
            "2,{33333333-2222-3333-4444-555555555555},2014,1,1,202,2,60,,20,45,,,,,,,50,,"})
        ' This header carries -1.0 in the field where the other files have 2.0. The log must show
        ' the file aborted.
        File.WriteAllLines(Path.Combine(Picked, "PLT0002.out"), {
            "0,{9F829D5C-BD0D-517D-BFA7-70F6A7431CFA},-1.0,   2,2014-07-22,1,ZZ"})
        ' A valid-looking header followed by a record whose first field is X. This file too must
        ' be logged as aborted.
        File.WriteAllLines(Path.Combine(Picked, "PLT0003.out"), {
            "0,{2F6C0D27-379C-54DD-B6F0-C2D3AF28CF1A},2.0,   3,2014-07-22,1,QQ",
            "X,{2F6C0D27-379C-54DD-B6F0-C2D3AF28CF1A}"})
        ' The outer handler types the Picked folder and clicks Open to move the dialog there. The
        ' WhenAsked it registers then finds the same dialog still open and selects the four files,
        ' using the quoted multi-name form.
        WhenShown("Open", Sub(dialog)
                              WhenAsked("Open", """PLT0001.csv"" ""PLT0002.out"" ""PLT0003.out"" ""PLT0004.csv""", "Open")
                              AllControls(dialog).OfType(Of ComboBox).Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Picked
                              ClickButton(dialog, "Open")
                          End Sub)
        Choose("ReportsFDRUploadMenuItem")

        Assert.That(Query("SELECT Crew FROM PlotMeasurements WHERE PlotMeasKey = 'P000001-02'"), [Is].EqualTo("XY"))
        Assert.That(Query("SELECT IDBH FROM TreeMeasurements WHERE TreeMeasKey = 'P000001-0001-02'"), [Is].EqualTo("175"))
        Assert.That(Query("SELECT TreeRemarks FROM TreeMeasurements WHERE TreeMeasKey = 'P000001-0004-02'"), [Is].EqualTo("New tree"))
        ' quote() shows NULL as the text NULL, which distinguishes an unset BDFTDefect from an
        ' empty string.
        Assert.That(Query("SELECT quote(BDFTDefect) FROM TreeMeasurements WHERE TreeMeasKey = 'P000001-0004-02'"), [Is].EqualTo("NULL"))
        Assert.That(Query("SELECT StemCount FROM RegenMeasurements WHERE MeasurementID = '80ED2572-B06F-5CB8-8E55-539DAAD71EB5'"), [Is].EqualTo("11"))
        Assert.That(Query("SELECT Remarks FROM RegenMeasurements WHERE MeasurementID = 'AAAAAAAA-BBBB-CCCC-DDDD-EEEEEEEEEEEE'"), [Is].EqualTo("By the creek"))
        ' Plot 2 keeps crew CD because its file was refused, so ZZ was never saved.
        Assert.That(Query("SELECT Crew FROM PlotMeasurements WHERE PlotMeasKey = 'P000002-02'"), [Is].EqualTo("CD"))
        Assert.That(Query("SELECT PlotRemarks FROM PlotMeasurements WHERE PlotMeasKey = 'P000004-02'"), [Is].EqualTo("New plot"))
        Assert.That(Query("SELECT PlotNumber FROM Plots WHERE PlotID = '12345678-90AB-CDEF-1234-567890ABCDEF'"), [Is].EqualTo("4"))
        Assert.That(Query("SELECT IDBH FROM TreeMeasurements WHERE TreeMeasKey = 'P000004-0001-02'"), [Is].EqualTo("60"))

        ' The upload log stays open after Choose returns, so it is found among the open forms.
        Dim logView = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "Upload Log")
        Dim nodes As New List(Of String)
        ' A stack walk collects the text of every node at every depth. Has.Member makes the
        ' visiting order irrelevant.
        Dim pending As New Stack(Of TreeNode)(AllControls(logView).OfType(Of TreeView).Single.Nodes.Cast(Of TreeNode))
        While pending.Count > 0
            Dim node = pending.Pop
            nodes.Add(node.Text)
            node.Nodes.Cast(Of TreeNode).ToList.ForEach(AddressOf pending.Push)
        End While
        logView.Close()
        Assert.That(nodes, Has.Member("DBH-175").And.Member("REMARKS-By the creek"))
        Assert.That(nodes, Has.Member("Measurement Data Save-Plot measurements saved to database."))
        Assert.That(nodes, Has.Member("{22222222-2222-3333-4444-555555555555} Missing Tree Number-Data upload for record aborted."))
        Assert.That(nodes, Has.Member("Check Version-Incorrect plot data file version."))
        Assert.That(nodes, Has.Member(Path.Combine(Picked, "PLT0002.out") & "-data file upload aborted."))
        Assert.That(nodes, Has.Member(Path.Combine(Picked, "PLT0003.out") & "-data file upload aborted."))
    End Sub

    <Test>
    Public Sub ParameterFilesListTheRecordersFieldCodesAndTheEnabledRules()
        Dim codes = Path.Combine(Picked, "FieldCodes.txt")
        ' Registered before Choose because the Save As dialog is modal. The full path is typed, so
        ' the dialog's current folder does not matter.
        WhenAsked("Save As", codes, "Save")
        Choose("ReportsFDRParameterFileMenuItem")

        Dim lines = File.ReadAllLines(codes)
        ' Fixed-width columns, so the padding is compared exactly.
        Assert.That(lines(0), [Is].EqualTo("0      1  -1    - < Replace Me >                   GUID         0   1           "))
        Assert.That(lines, Has.Member("2      6  4     - 4 - Thinned                      HISTORY      2   0           "))
        ' The rules file is written beside the database, not at the picked path.
        Dim rules = File.ReadAllText(Path.Combine(Folder, "ValidationRules.xml"))
        Assert.That(rules, Does.Contain("<ValidationNumber>P01</ValidationNumber>").And.Contain("<ValidationNumber>R01</ValidationNumber>"))
        ' P02 must be left out, since only the enabled rules are listed.
        Assert.That(rules, Does.Not.Contain("<ValidationNumber>P02</ValidationNumber>"))
    End Sub

    <Test>
    Public Sub LeavingTheInventoryTabTakesItsMenuAway()
        Dim tabs = AllControls(DirectCast(Context.MainForm, Form)).OfType(Of CFIMainView).Single.CFIProjectTabSpace
        ' Leaving the Inventory tab must remove its menu from Reports.
        tabs.SelectedIndex = 1
        Assert.That(InventoryMenus, [Is].Empty)
        tabs.SelectedIndex = 0
        ' Returning must add the menu back exactly once, not a second copy.
        Assert.That(InventoryMenus.Length, [Is].EqualTo(1))
    End Sub

End Class
