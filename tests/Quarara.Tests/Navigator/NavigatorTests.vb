Imports System.Data.Common
Imports Quarara.BradeLio
Imports Quarara.ProjectNavigator.UI.WinForms

''' <summary>
''' The project navigator as the program starts it, over an application catalogue and sample
''' project databases.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class NavigatorTests

    Private Context As QuararaApplicationContext
    Private Navigator As ProjectNavigatorController
    ''' <summary>
    ''' Every sample database made by NewSampleFile is recorded here, so the teardown can delete all
    ''' of them once the program has closed.
    ''' </summary>
    Private ReadOnly Files As New List(Of String)

    ''' <summary>
    ''' Creates a sample database and records its path. Last is the entry just added, so the caller
    ''' gets the new file's path.
    ''' </summary>
    Private Function NewSampleFile() As String
        Files.Add(SampleDatabase.Create())
        Return Files.Last()
    End Function

    ''' <summary>
    ''' Each link is an ID and a connection string, written to the catalogue before the program
    ''' starts. Start() with no links gives an empty catalogue. The navigator module is then fetched
    ''' from the application controller by its registered name.
    ''' </summary>
    Private Sub Start(ParamArray links As String()())
        NewCatalogue(links)
        Context = StartProgram(0)
        Navigator = DirectCast(Context.ApplicationController.GetAppModuleByName("D8FD373C-CA52-4CD9-ACDE-B991429542E5"), ProjectNavigatorController)
    End Sub

    ''' <summary>
    ''' Builds a catalogue link in the same shape as the literal links: the upper-cased sample
    ''' project ID followed by the Jet connection string for the file.
    ''' </summary>
    Private Function SampleLink(file As String) As String()
        Return {SampleProjectID.ToString.ToUpper, JetConnectionString(file)}
    End Function

    <TearDown>
    Public Sub CloseTheProgram()
        ' The program is closed before the files are deleted, so no linked database is deleted
        ' while the program that opened it still runs.
        CloseProgram(Context)
        Context = Nothing
        Files.ForEach(Sub(f) File.Delete(f))
        Files.Clear()
    End Sub

    Private Function Tree() As TreeView
        ' The tree is looked up by control name on each call rather than kept in a field.
        Return FindControl(Of TreeView)(Navigator.ProjectNavigator, "ProjectNavigatorTreeView")
    End Function

    Private Function ToolButton(name As String) As ToolStripItem
        ' Searches the items of every ToolStrip under the navigator view by item Name. First
        ' throws if no item has that name.
        Return AllControls(Navigator.ProjectNavigator).OfType(Of ToolStrip).SelectMany(Function(t) t.Items.Cast(Of ToolStripItem)).First(Function(i) i.Name = name)
    End Function

    Private Function ProjectNode() As TreeNode
        ' Walks the tree by node key: root, region, agency, reservation, and then the first child,
        ' which is the project. A missing key makes Nodes(key) return Nothing, so a wrong level
        ' fails here with a null reference.
        Return Tree().Nodes("QUARARA").Nodes("Northwest Region").Nodes("Cedar River Agency").Nodes("Cedar River Reservation").Nodes(0)
    End Function

    ''' <summary>
    ''' Types the file into the connection dialog's box, leaves it (which stores the link) and
    ''' clicks OK.
    ''' </summary>
    Private Sub AnswerConnectionDialog(title As String, file As String)
        ' The handler is registered before the action that opens the dialog, and it runs once a
        ' window with that title is shown.
        WhenShown(title, Sub(dialog)
                             Dim box = FindControl(Of TextBox)(dialog, "DBFileNameTextBox")
                             ' Focusing the box first makes the later move to OK a real leave of
                             ' the box.
                             box.Focus()
                             box.Text = file
                             FindControl(Of Button)(dialog, "OKButton").Focus()
                             ClickButton(dialog, "OK")
                         End Sub)
    End Sub

    <Test>
    Public Sub TheTreeShowsCatalogueProjectsUnderRegionAgencyReservationAndBrokenLinksAsBroken()
        ' The second link has an ID other than the sample's and a file that does not exist. It is
        ' expected directly under the root, with text ending in the file name.
        Start(SampleLink(NewSampleFile()), {"0A1B2C3D-0000-0000-0000-000000000000", JetConnectionString("/nowhere/missing.mdb")})
        Dim project = ProjectNode()
        Assert.That(project.Text, [Is].EqualTo("Cedar River CFI"))
        Assert.That(project.ImageKey, [Is].EqualTo("TreeCFIProject"))
        ' Single requires exactly one such broken node under the root.
        Dim broken = Tree().Nodes("QUARARA").Nodes.Cast(Of TreeNode).Single(Function(n) n.Text.EndsWith("missing.mdb"))
        Assert.That(broken.ImageKey, [Is].EqualTo("TreeBrokenLink"))
    End Sub

    <Test>
    Public Sub AddExistingProjectTestsTheConnectionThenSavesTheLinkAndShowsTheProject()
        ' The catalogue starts empty, so afterwards it should hold only the link added here.
        Start()
        Dim sample = NewSampleFile()
        Dim tested As Boolean = False
        WhenShown("Add Existing Project", Sub(dialog)
                                              Dim box = FindControl(Of TextBox)(dialog, "DBFileNameTextBox")
                                              box.Focus()
                                              box.Text = sample
                                              FindControl(Of Button)(dialog, "TestConnectionButton").Focus()
                                              ' The connection test message is registered inside
                                              ' the dialog's handler, before Test Connection is
                                              ' clicked. Its handler closes the message and only
                                              ' then clicks the dialog's OK, so the link is
                                              ' accepted after a test has run.
                                              WhenShown("Connection Test", Sub(message)
                                                                               tested = True
                                                                               ClickButton(message, "OK")
                                                                               ClickButton(dialog, "OK")
                                                                           End Sub)
                                              ClickButton(dialog, "Test Connection")
                                          End Sub)
        ToolButton("AddProjectToolStripButton").PerformClick()
        ' This passes only if the nested handler ran, which means the test connection message
        ' really appeared.
        Assert.That(tested, [Is].True)
        Assert.That(CatalogueLinks(), [Is].EqualTo({JetConnectionString(sample)}))
        Assert.That(ProjectNode().Text, [Is].EqualTo("Cedar River CFI"))
    End Sub

    <Test>
    Public Sub AFileThatIsNoProjectDatabaseIsRefused()
        Start()
        ' Adds an item straight to the project list, without going through the connection dialog.
        Dim item = Navigator.ProjectList.AddProjNavItem()
        ' The provider is set first, because the connection string setter below already reaches
        ' the database.
        item.NetProvider = "System.Data.OleDb"
        ' An SQLite file without the project's saved queries: the browse handler catches this.
        Assert.That(Sub() item.DataStoreConnectionString = JetConnectionString(Path.GetFullPath("AppCatalog.db")), Throws.InstanceOf(Of DbException))
        ' A file the engine cannot open: the link cannot connect and is never saved.
        item.DataStoreConnectionString = JetConnectionString(Path.Combine(TestContext.CurrentContext.TestDirectory, "AppCatalog.sql"))
        Assert.That(item.IsValid, [Is].False)
        ' The collection is saved with the invalid item still in it.
        Navigator.ProjectList.SaveProjNavItemCollection()
        Assert.That(CatalogueLinks(), [Is].Empty)
    End Sub

    <Test>
    Public Sub ModifyProjectLinkFromTheContextMenuChangesTheLinksDatabase()
        Dim sample = NewSampleFile()
        Start(SampleLink(sample))
        Dim copy = NewSampleFile()
        ' The context menu's modify command acts on the selected node, so the project is selected
        ' first.
        Tree().SelectedNode = ProjectNode()
        AnswerConnectionDialog("Modify Existing Project", copy)
        Tree().ContextMenuStrip.Items("ModifyProjectNodeToolStripMenuItem").PerformClick()
        ' The whole array is compared, so the old link must have been replaced rather than joined
        ' by the new one.
        Assert.That(CatalogueLinks(), [Is].EqualTo({JetConnectionString(copy)}))
    End Sub

    <Test>
    Public Sub RemoveProjectAsksThenTakesTheLinkOutOfCatalogueAndTree()
        Start(SampleLink(NewSampleFile()))
        Tree().SelectedNode = ProjectNode()
        ' Answers the removal confirmation with OK before the button is clicked.
        WhenShown("Remove Project Link", Sub(message) ClickButton(message, "OK"))
        ToolButton("RemoveProjectToolStripButton").PerformClick()
        Assert.That(CatalogueLinks(), [Is].Empty)
        ' Region, agency and reservation nodes go with the project, leaving the root with no
        ' children.
        Assert.That(Tree().Nodes("QUARARA").Nodes.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub ExpandAllCollapseAllAndRefreshRebuildTheTree()
        Start(SampleLink(NewSampleFile()))
        ToolButton("ExpandAllToolStripButton").PerformClick()
        Assert.That(ProjectNode().Parent.IsExpanded, [Is].True)
        ToolButton("CollapseAllToolStripButton").PerformClick()
        Assert.That(Tree().Nodes("QUARARA").IsExpanded, [Is].False)
        ' Refresh rebuilds the tree whatever its state. The root comes back expanded and the
        ' deeper levels come back collapsed.
        ToolButton("RefreshProjectTreeToolStripButton").PerformClick()
        Assert.That(Tree().Nodes("QUARARA").IsExpanded, [Is].True)
        Assert.That(ProjectNode().Parent.IsExpanded, [Is].False)
    End Sub

    <Test>
    Public Sub NewProjectShowsItsUnderConstructionMessage()
        Start()
        Dim shown As Boolean = False
        WhenShown("Under Construction", Sub(message)
                                            shown = True
                                            ClickButton(message, "OK")
                                        End Sub)
        ToolButton("NewProjectToolStripButton").PerformClick()
        Assert.That(shown, [Is].True)
    End Sub

    ''' <summary>
    ''' The event topic calls OnModuleSelected by its name. The ParamArray receives the published
    ''' values, and Selected keeps the last set.
    ''' </summary>
    Public Class SelectionListener
        Public Selected As String()
        Public Sub OnModuleSelected(ParamArray moduleInfo As String())
            Selected = moduleInfo
        End Sub
    End Class

    <Test>
    Public Sub SelectingAProjectRaisesModuleSelectedWithIDModuleAndConnection()
        Dim sample = NewSampleFile()
        Start(SampleLink(sample))
        Dim listener As New SelectionListener
        ' The listener is registered after Start, so it sees only the selection made by this test.
        Context.ApplicationController.EventTopics.AddListener("ModuleSelected", listener, "OnModuleSelected")
        Dim presenter = DirectCast(Navigator.ProjectNavigator.Presenter, ProjectNavigatorPresenter)
        ' Calls the presenter's left-click handler directly with the item held in the project
        ' node's Tag, instead of simulating a mouse click.
        presenter.OnProjectNavigatorTreeViewNodeLeftClicked(DirectCast(ProjectNode().Tag, ProjectNavigatorItem))
        ' The expected order is: project ID, module name, connection string.
        Assert.That(listener.Selected, [Is].EqualTo({SampleProjectID.ToString.ToUpper, "Quarara.Valsavik.UI", JetConnectionString(sample)}))
    End Sub

End Class
