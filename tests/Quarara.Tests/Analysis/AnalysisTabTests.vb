Imports Mono.Data.Sqlite
Imports Quarara.BradeLio
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Analysis
Imports Quarara.Valsavik.UI

''' <summary>
''' The Analysis tab of the CFI module, opened from the navigator on a sample project whose analysis
''' folders lie in a temporary folder with the generator stand-in (CFIReports.exe). The editors are
''' modal dialogs, worked from their own message loops.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AnalysisTabTests

    ''' <summary>
    ''' Title of the single run in the sample database. The tests find it by this text in the list
    ''' and in storage, and the run's output folder under CFIAnalysis is named after it.
    ''' </summary>
    Private Const SampleRun As String = "Forested plots 2014"

    ''' <summary>
    ''' Set fresh by each SetUp and cleared in teardown after the program closes, so no test reuses
    ''' another's program.
    ''' </summary>
    Private Context As QuararaApplicationContext
    ''' <summary>
    ''' Path of this test's own copy of the sample database. Teardown deletes it after the SQLite
    ''' pools are cleared.
    ''' </summary>
    Private Database As String
    ''' <summary>
    ''' Unique temporary folder holding CFIData (the generator) and CFIAnalysis (run output).
    ''' Teardown removes it with everything in it.
    ''' </summary>
    Private Folder As String
    ''' <summary>
    ''' The tab's view, found in the control tree. The helpers below search under it for the tool
    ''' strip and the list views.
    ''' </summary>
    Private Analysis As CFIAnalysisView
    ''' <summary>
    ''' The module's controller. StoredRun reads runs back through it, so assertions check storage
    ''' rather than the screen.
    ''' </summary>
    Private Controller As VALSAVIKController

    <SetUp>
    Public Sub OpenTheAnalysisTab()
        ' A fresh copy per test keeps one test's added, copied or deleted runs out of the next.
        Database = SampleDatabase.Create()
        ' A GUID name keeps this folder apart from any other test's folder or one left behind.
        Folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(Path.Combine(Folder, "CFIData"))
        Directory.CreateDirectory(Path.Combine(Folder, "CFIAnalysis"))
        ' The generator has to lie in the data folder the project is pointed at below.
        File.Copy(Path.Combine(TestContext.CurrentContext.TestDirectory, "CFIReports.exe"), Path.Combine(Folder, "CFIData", "CFIReports.exe"))
        Using cn As New SqliteConnection("Data Source=" & Database)
            cn.Open()
            Using cm = cn.CreateCommand()
                ' With no WHERE clause every analysis project row is pointed at the temporary
                ' folders, so the sample project writes there whatever its ID.
                cm.CommandText = "UPDATE AnalysisProjects SET CFIDataPathName = @data, ProjectPathName = @runs"
                cm.Parameters.AddWithValue("@data", Path.Combine(Folder, "CFIData"))
                cm.Parameters.AddWithValue("@runs", Path.Combine(Folder, "CFIAnalysis"))
                cm.ExecuteNonQuery()
            End Using
        End Using
        ' The upper-cased project ID is the same key used below to look up the module's
        ' controller.
        NewCatalogue({SampleProjectID.ToString.ToUpper, JetConnectionString(Database)})
        Context = StartProgram(0)
        ' Mono's list views select items only once their windows exist.
        DirectCast(Context.MainForm, Form).Show()

        ' Once the project is open, the workspace's current view is the CFI main view cast on the
        ' next line.
        OpenProject(Context.MainForm, SampleProjectID)
        Dim main = DirectCast(Context.MainForm.MainAppWorkspace.CurrentView, CFIMainView)
        ' Selecting the third tab page shows the analysis view. It is then found by type, and
        ' Single fails the setup unless exactly one exists.
        main.CFIProjectTabSpace.SelectedIndex = 2
        Analysis = AllControls(main).OfType(Of CFIAnalysisView).Single
        ' The cast throws if the module registered under the upper-cased ID is not a
        ' VALSAVIKController.
        Controller = DirectCast(Context.ApplicationController.GetAppModuleByName(SampleProjectID.ToString.ToUpper), VALSAVIKController)
    End Sub

    <TearDown>
    Public Sub CloseTheProgram()
        ' The program closes first so it holds nothing open when the files are deleted.
        CloseProgram(Context)
        Context = Nothing
        ' Pooled SQLite connections keep the database file open; clearing the pools lets
        ' File.Delete succeed.
        SqliteConnection.ClearAllPools()
        File.Delete(Database)
        ' The recursive delete also removes the generator copy and every run folder a test
        ' produced.
        Directory.Delete(Folder, True)
    End Sub

    Private Sub Click(name As String)
        ' Finds the tool strip by name anywhere under the view and clicks an item by its name.
        ' Single throws unless exactly one control has that name.
        DirectCast(Analysis.Controls.Find("AnalysisToolStrip", True).Single, ToolStrip).Items(name).PerformClick()
    End Sub

    ''' <summary>
    ''' Looked up again on each call, so callers always see the list as it stands after a dialog
    ''' closes.
    ''' </summary>
    Private Function Runs() As ListView
        Return FindControl(Of ListView)(Analysis, "AnalysisRunListView")
    End Function

    Private Function ListedRuns() As String()
        ' Item texts come in display order, and the tests compare them order-sensitively.
        Return Runs().Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
    End Function

    Private Sub SelectRun(title As String)
        ' Clearing first makes edit, copy and delete act on this run alone. Single throws unless
        ' the title is listed exactly once.
        Runs().SelectedItems.Clear()
        Runs().Items.Cast(Of ListViewItem).Single(Function(i) i.Text = title).Selected = True
    End Sub

    Private Function StoredRun(title As String) As IAnalysisRun
        ' SingleOrDefault gives Nothing when no stored run has the title, which lets tests assert
        ' that a run is gone or was never renamed.
        Dim item = Controller.GetAnalysisRunsForProject(SampleProjectID).Cast(Of IAnalysisRunListItem).SingleOrDefault(Function(r) r.Title = title)
        Return If(item Is Nothing, Nothing, Controller.GetAnalysisRun(item.RunID))
    End Function

    ''' <summary>
    ''' Types into a bound box and leaves it: the binding writes the value to the run.
    ''' </summary>
    Private Shared Sub Enter(owner As Control, box As String, text As String)
        Dim found = FindControl(Of TextBox)(owner, box)
        found.Text = text
        ' WriteValue pushes the text to the bound run at once, instead of waiting for the box to
        ' be validated on losing focus.
        found.DataBindings("Text").WriteValue()
    End Sub

    Private Shared Sub ShowTab(owner As Control, page As String)
        ' Every dialog these tests use names its tab control TabControl1, and pages are picked by
        ' name.
        Dim tabs = FindControl(Of TabControl)(owner, "TabControl1")
        tabs.SelectedTab = tabs.TabPages(page)
    End Sub

    Private Shared Sub PressRunButton(owner As Control, name As String)
        FindControl(Of Button)(owner, name).PerformClick()
    End Sub

    ''' <summary>
    ''' Picks an item of a list selector and moves it to the selected list.
    ''' </summary>
    Private Shared Sub MoveRight(owner As Control, item As String)
        Dim source = FindControl(Of ListBox)(owner, "SourceListListBox")
        ' FindStringExact returns -1 when the item is not listed, and SetSelected then throws, so
        ' a wrong item fails the test here.
        source.SetSelected(source.FindStringExact(item), True)
        PressRunButton(owner, "MoveSelectedRightButton")
    End Sub

    ''' <summary>
    ''' Adds a specification through its dialog: a field of the tree, a comparator and its editor.
    ''' </summary>
    Private Shared Sub AddSpecification(run As Control, table As String, column As String, type As ComparatorType, fill As Action(Of Control))
        ' The handler is registered before the Add button is pressed, because the dialog is modal
        ' and the press returns only after it closes. The tree is walked from its root through the
        ' table node to the column node by key.
        WhenShown("Run Specification - [New]", Sub(dialog)
                                                   Dim tree = FindControl(Of TreeView)(dialog, "SpecificationTreeView")
                                                   tree.SelectedNode = tree.Nodes(0).Nodes(table).Nodes(column)
                                                   ' The comparator is set before the editor is taken,
                                                   ' and the editor is the first control in the
                                                   ' comparator panel.
                                                   FindControl(Of ComboBox)(dialog, "ComparatorTypeComboBox").SelectedItem = type
                                                   fill(FindControl(Of Panel)(dialog, "ComparatorPanel").Controls(0))
                                                   ClickButton(dialog, "Okay")
                                               End Sub)
        PressRunButton(run, "SpecificationAddButton")
    End Sub

    <Test>
    Public Sub AddedRunIsListedAndSavedEditCancelLeavesItAndApplyAndOkSaveChanges()
        ' Captured inside the editor's handler because the editor is closed by the time the
        ' assertions run.
        Dim typedEntries As String() = Nothing
        WhenShown(" - Analysis Run", Sub(dialog)
                                         Enter(dialog, "TitleTextBox", "Plots 1 and 2")
                                         ShowTab(dialog, "TabPage1")
                                         FindControl(Of RadioButton)(dialog, "InclusiveRadioButton").PerformClick()
                                         MoveRight(dialog, "1")
                                         MoveRight(dialog, "2")
                                         ShowTab(dialog, "TabPage2")
                                         AddSpecification(dialog, "PlotMeasurements", "StandAge", ComparatorType.GreaterThan,
                                                          Sub(editor) Enter(editor, "TextBox1", "50"))
                                         AddSpecification(dialog, "PlotMeasurements", "PlotStatus", ComparatorType.InList,
                                                          Sub(editor)
                                                              ' Read before any entry is moved, so it holds every
                                                              ' entry the box offers.
                                                              typedEntries = FindControl(Of TextBox)(editor, "SingleAddTextBox").AutoCompleteCustomSource.Cast(Of String).ToArray
                                                              MoveRight(editor, "1,Forested")
                                                          End Sub)
                                         ClickButton(dialog, "OK")
                                     End Sub)
        ' The click opens the modal dialog, and it returns only after the handler above has
        ' pressed OK.
        Click("AddRunToolStripButton")

        ' The new run is listed after the sample run.
        Assert.That(ListedRuns(), [Is].EqualTo({SampleRun, "Plots 1 and 2"}))
        Dim saved = StoredRun("Plots 1 and 2")
        ' PlotSelectionBasis is stored as a Short, so the enum is converted before comparing.
        Assert.That(saved.PlotSelectionBasis, [Is].EqualTo(CShort(PlotBasisType.Inclusive)))
        Assert.That(saved.PlotList, [Is].EqualTo("1,2"))
        ' Each specification is flattened to "field comparator values". EquivalentTo ignores the
        ' order of the two.
        Dim specs = saved.AnalysisRunSpecificationsList.Cast(Of IAnalysisRunSpecification).Select(Function(s) s.FieldName & " " & s.ComparisonTypeID.ToString & " " & s.ValueSet)
        Assert.That(specs, [Is].EquivalentTo({"StandAge GreaterThan 50", "PlotStatus InList 1,Forested"}))
        ' A code's display text holds a comma and is still one entry to type.
        Assert.That(typedEntries, Has.Member("1,Forested"))

        SelectRun("Plots 1 and 2")
        WhenShown("Plots 1 and 2 - Analysis Run", Sub(dialog)
                                                      Enter(dialog, "TitleTextBox", "Changed")
                                                      ClickButton(dialog, "Cancel")
                                                  End Sub)
        Click("EditRunToolStripButton")
        ' After Cancel, the typed title is not stored.
        Assert.That(StoredRun("Changed"), [Is].Null)
        ' The description is still empty because the first dialog never set one.
        Assert.That(StoredRun("Plots 1 and 2").Description, [Is].Empty)

        SelectRun("Plots 1 and 2")
        Dim applied As String = Nothing
        WhenShown("Plots 1 and 2 - Analysis Run", Sub(dialog)
                                                      Enter(dialog, "DescriptionTextBox", "Two plots")
                                                      ' Apply stores the run while the dialog stays open;
                                                      ' reading it back inside the handler proves this.
                                                      ClickButton(dialog, "Apply")
                                                      applied = StoredRun("Plots 1 and 2").Description
                                                      ' The assertion below shows this box is bound to
                                                      ' FootNoteTwo.
                                                      Enter(dialog, "TextBox4", "Note B")
                                                      ClickButton(dialog, "OK")
                                                  End Sub)
        Click("EditRunToolStripButton")
        Assert.That(applied, [Is].EqualTo("Two plots"))
        Assert.That(StoredRun("Plots 1 and 2").FootNoteTwo, [Is].EqualTo("Note B"))
        ' The second column of the run's row shows the description, so the list was refreshed
        ' after OK.
        Assert.That(Runs().Items(1).SubItems(1).Text, [Is].EqualTo("Two plots"))
    End Sub

    <Test>
    Public Sub CopiedRunIsSavedAndDeleteRemovesARunOnlyWhenConfirmed()
        SelectRun(SampleRun)
        ' The copy's dialog is titled with the source title plus " (Copy)", and OK stores the
        ' copy.
        WhenShown(SampleRun & " (Copy) - Analysis Run", Sub(dialog) ClickButton(dialog, "OK"))
        Click("CopyAnalysisRunToolStripButton")
        Assert.That(ListedRuns(), [Is].EqualTo({SampleRun, SampleRun & " (Copy)"}))
        ' The description is carried over to the copy.
        Assert.That(StoredRun(SampleRun & " (Copy)").Description, [Is].EqualTo(StoredRun(SampleRun).Description))
        ' The copy has a specification of its own.
        Assert.That(StoredRun(SampleRun & " (Copy)").AnalysisRunSpecificationsList.Cast(Of IAnalysisRunSpecification).Single.ValueSet, [Is].EqualTo(StoredRun(SampleRun).AnalysisRunSpecificationsList.Cast(Of IAnalysisRunSpecification).Single.ValueSet))

        SelectRun(SampleRun & " (Copy)")
        ' Cancel on the confirmation box must leave the copy stored.
        WhenShown("Removing Analysis Run", Sub(box) ClickButton(box, "Cancel"))
        Click("DeleteToolStripButton")
        Assert.That(StoredRun(SampleRun & " (Copy)"), [Is].Not.Null)

        ' The copy stays selected after the cancelled delete, so this OK removes it without
        ' selecting it again.
        WhenShown("Removing Analysis Run", Sub(box) ClickButton(box, "OK"))
        Click("DeleteToolStripButton")
        Assert.That(ListedRuns(), [Is].EqualTo({SampleRun}))
        Assert.That(StoredRun(SampleRun & " (Copy)"), [Is].Null)
    End Sub

    <Test>
    Public Sub RunWritesItsFilesRunsTheGeneratorAndShowsItsReport()
        ' Collects the caption of each error box, so the count of boxes can be checked.
        Dim messages As New List(Of String)
        WhenShown("Run Analysis Run: Error", Sub(box)
                                                 messages.Add(box.Text)
                                                 ClickButton(box, "OK")
                                             End Sub)
        ' With no run selected, running shows exactly one error box.
        Click("RunFTNToolStripButton")
        Assert.That(messages, [Is].EqualTo({"Run Analysis Run: Error"}))

        SelectRun(SampleRun)
        WhenShown("Gen FVS", Sub(box)
                                 ' Answering N skips the FVS grouping that the last test turns on
                                 ' with Y.
                                 AllControls(box).OfType(Of TextBox).Single.Text = "N"
                                 ClickButton(box, "OK")
                             End Sub)
        Click("RunFTNToolStripButton")

        Dim runFolder = Path.Combine(Folder, "CFIAnalysis", SampleRun)
        ' The plot file lists the chosen plots one per line. The sample run's PlotStatus EqualTo 1
        ' specification picks plots 1 and 2.
        Assert.That(File.ReadAllLines(Path.Combine(runFolder, "CFIAnalysisRun.plt")), [Is].EqualTo({"1", "2"}))
        Assert.That(File.ReadAllText(Path.Combine(runFolder, "CFIAnalysisRun.txt")), Does.Contain("Project Sort        PlotStatus 2014 EqualTo 1"))
        Dim reports = FindControl(Of ListView)(Analysis, "RunDocumentsListView")
        ' The generator's report is listed by its full path in the run folder.
        Assert.That(reports.Items.Cast(Of ListViewItem).Select(Function(i) i.Text), [Is].EqualTo({Path.Combine(runFolder, "CFIReports.PRT")}))

        Dim shown As String = Nothing
        WhenShown("Plot Analysis Run Viewer", Sub(viewer)
                                                  shown = AllControls(viewer).OfType(Of TextBox).Single.Text
                                                  viewer.Close()
                                              End Sub)
        reports.Items(0).Selected = True
        ' OnDoubleClick is protected, so it is called by reflection to raise DoubleClick as a user
        ' would. The item is selected first so the handler knows which report to open.
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(reports, {EventArgs.Empty})
        Assert.That(shown, Does.Contain("Plots in run        2"))
        Assert.That(shown, Does.Contain("Plot numbers        1 2"))
    End Sub

    ''' <summary>
    ''' Plot 2 alone is 50 to 60 years old in 2014; with an FVS grouping the run's group takes the
    ''' All_Plots stands of its plots.
    ''' </summary>
    <Test>
    Public Sub ARangeKeepsThePlotsInItAndTheirFVSStandsJoinTheRunsGroup()
        ' The program keeps its connections in WAL mode; another mode would wait for them.
        Using cn As New SqliteConnection("Data Source=" & Database & ";Journal Mode=WAL")
            cn.Open()
            Using cm = cn.CreateCommand()
                ' Both plots start in the All_Plots group, so the run's grouping has to move only
                ' the plots it keeps.
                cm.CommandText = "INSERT INTO FVS_StandInit (Stand_ID, PlotNumber, Groups) VALUES ('PLT000001', 1, 'All_Plots'), ('PLT000002', 2, 'All_Plots')"
                cm.ExecuteNonQuery()
            End Using
        End Using
        SelectRun(SampleRun)
        WhenShown(SampleRun & " - Analysis Run", Sub(dialog)
                                                     ShowTab(dialog, "TabPage2")
                                                     ' An InRange specification of 50 to 60 on StandAge.
                                                     ' Together with the sample's PlotStatus
                                                     ' specification, this leaves only plot 2.
                                                     AddSpecification(dialog, "PlotMeasurements", "StandAge", ComparatorType.InRange,
                                                                      Sub(editor)
                                                                          FindControl(Of TextBox)(editor, "TextBoxMin").Text = "50"
                                                                          FindControl(Of TextBox)(editor, "TextBoxMax").Text = "60"
                                                                      End Sub)
                                                     ClickButton(dialog, "OK")
                                                 End Sub)
        Click("EditRunToolStripButton")
        SelectRun(SampleRun)
        WhenShown("Gen FVS", Sub(box)
                                 ' Y turns on the FVS grouping for this run.
                                 AllControls(box).OfType(Of TextBox).Single.Text = "Y"
                                 ClickButton(box, "OK")
                             End Sub)
        Click("RunFTNToolStripButton")

        Assert.That(File.ReadAllLines(Path.Combine(Folder, "CFIAnalysis", SampleRun, "CFIAnalysisRun.plt")), [Is].EqualTo({"2"}))
        Dim grouped As New List(Of String)
        Using cn As New SqliteConnection("Data Source=" & Database & ";Journal Mode=WAL")
            cn.Open()
            Using cm = cn.CreateCommand()
                ' The group name is the run title with spaces as underscores: "Forested plots
                ' 2014" becomes "Forested_plots_2014".
                cm.CommandText = "SELECT Stand_ID FROM FVS_StandInit WHERE Groups = 'Forested_plots_2014'"
                Using dr = cm.ExecuteReader()
                    While dr.Read()
                        grouped.Add(dr.GetString(0))
                    End While
                End Using
            End Using
        End Using
        ' PLT000001 stays in All_Plots because plot 1 is outside the age range.
        Assert.That(grouped, [Is].EqualTo({"PLT000002"}))
    End Sub

End Class
