Imports Mono.Data.Sqlite
Imports Quarara.BradeLio
Imports Quarara.Core.UI
Imports Quarara.ProjectNavigator.UI.WinForms
Imports Quarara.Valsavik.UI

''' <summary>
''' The CFI module as the project navigator opens and closes it. Each test links copies of
''' the sample project database in the catalogue, runs the program's Main and works the navigator
''' once the main window shows. Message boxes are answered OK from a timer and their titles kept.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ValsavikModuleTests

    Private Shared ReadOnly SecondProjectID As New Guid("6B8D0F2A-4C6E-4A8B-9D1F-3A5C7E9B1D3F")

    ''' <summary>
    ''' Ticks every 100 ms while a run is in progress to look for an open message box. WithEvents
    ''' lets DialogTimer_Tick handle it.
    ''' </summary>
    Private WithEvents DialogTimer As New Timer With {.Interval = 100}
    ''' <summary>
    ''' Titles of the message boxes answered during a run, in the order they appeared. The tests
    ''' compare this list exactly, and SetUp clears it.
    ''' </summary>
    Private Messages As New List(Of String)
    ''' <summary>
    ''' Files made by NewProject, kept so TearDown can delete each one.
    ''' </summary>
    Private Databases As New List(Of String)

    <SetUp>
    Public Sub LinkSampleProjects()
        Messages.Clear()
        ' Links two catalogue entries, each keyed by an upper-cased project ID. The sample copy
        ' stays unchanged. The second copy has its project, measurement periods and plots moved to
        ' SecondProjectID and is described as "Birch Creek CFI", which the banner assertions
        ' expect.
        NewCatalogue({SampleProjectID.ToString.ToUpper, JetConnectionString(NewProject(SampleProjectID, String.Empty))},
                     {SecondProjectID.ToString.ToUpper, JetConnectionString(NewProject(SecondProjectID, "UPDATE Projects SET ProjectID = @id, Description = 'Birch Creek CFI'; UPDATE ProjectMeasurementPeriods SET ProjectID = @id; UPDATE Plots SET ProjectID = @id;"))})
    End Sub

    <TearDown>
    Public Sub DeleteDatabases()
        ' Closes pooled SQLite connections first so that no open connection still holds a database
        ' file when it is deleted.
        SqliteConnection.ClearAllPools()
        For Each db In Databases
            File.Delete(db)
        Next
        Databases.Clear()
    End Sub

    ''' <summary>
    ''' Makes a project database from the sample scripts, changed by the given SQL (@id is the
    ''' project ID).
    ''' </summary>
    Private Function NewProject(projectID As Guid, change As String) As String
        Dim db = SampleDatabase.Create()
        Databases.Add(db)
        ' An empty change leaves the copy exactly as the sample scripts build it.
        If change <> String.Empty Then
            Using cn As New SqliteConnection("Data Source=" & db)
                cn.Open()
                Using cm = cn.CreateCommand()
                    cm.CommandText = change
                    ' The ID is written upper-case, the same form used for the catalogue keys and
                    ' for the navigator item IDs that ProjectNode compares.
                    cm.Parameters.AddWithValue("@id", projectID.ToString.ToUpper)
                    cm.ExecuteNonQuery()
                End Using
            End Using
        End If
        Return db
    End Function

    ''' <summary>
    ''' Runs the program (ProgramStart.RunProgram), answering its message boxes meanwhile.
    ''' </summary>
    Private Sub RunAnsweringMessages(drive As Action(Of IMainForm))
        ' The timer starts before the run so any box shown during it gets answered. Finally stops
        ' it even if the run throws, so it cannot tick into the next test.
        DialogTimer.Start()
        Try
            RunProgram(drive)
        Finally
            DialogTimer.Stop()
        End Try
    End Sub

    Private Sub DialogTimer_Tick(sender As Object, e As EventArgs) Handles DialogTimer.Tick
        ' Picks the most recently opened visible form whose type is named MessageBoxForm. If there
        ' is none, the tick does nothing.
        Dim box As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.GetType.Name = "MessageBoxForm")
        If box Is Nothing Then Return
        ' Stopping here keeps later ticks from recording the same box again before it closes. The
        ' queued click restarts the timer.
        DialogTimer.Stop()
        Messages.Add(box.Text)
        ' The OK click is posted to run after this tick returns rather than inside it. The title
        ' is already kept in Messages.
        box.BeginInvoke(Sub()
                            box.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                            DialogTimer.Start()
                        End Sub)
    End Sub

    Private Shared Function Navigator(main As IMainForm) As ProjectNavigatorView
        ' Single expects exactly one navigator view and throws on zero or several.
        Return DirectCast(main.MainNavigationWorkspace, Control).Controls.OfType(Of ProjectNavigatorView).Single
    End Function

    Private Shared Function ProjectNode(main As IMainForm, projectID As Guid) As TreeNode
        Dim tree = FindControl(Of TreeView)(Navigator(main), "ProjectNavigatorTreeView")
        ' Searches every tree node for the item whose ID matches the upper-cased GUID. First
        ' throws if the project is not in the tree.
        Return AllNodes(tree.Nodes).First(Function(n) TypeOf n.Tag Is ProjectNavigatorItem AndAlso CType(n.Tag, ProjectNavigatorItem).ID = projectID.ToString.ToUpper)
    End Function

    Private Shared Function Banners(main As IMainForm) As String()
        ' Banner titles of every CFI view still in the application workspace, showing which
        ' projects stay open.
        Return DirectCast(main.MainAppWorkspace, Control).Controls.OfType(Of CFIMainView).Select(Function(v) v.MainBannerTitle).ToArray
    End Function

    Private Shared Function InventoryMenus(main As IMainForm) As Integer
        ' Counts menu items by name, so menus added twice show up as 2.
        Return main.MainAppReportsMenu.DropDownItems.Cast(Of ToolStripItem).Count(Function(i) i.Name = "ReportsInventoryMenuItem")
    End Function

    <Test>
    Public Sub SelectingTheSampleProjectOpensItsMainView()
        Dim banner As String = Nothing
        Dim tabs As String() = Nothing
        Dim menus As Integer = 0
        ' Values are captured inside the run and asserted after RunProgram returns.
        RunAnsweringMessages(Sub(main)
                       OpenProject(main, SampleProjectID)
                       Dim view = DirectCast(main.MainAppWorkspace.CurrentView, CFIMainView)
                       banner = view.MainBannerTitle
                       tabs = view.CFIProjectTabSpace.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray
                       menus = InventoryMenus(main)
                   End Sub)

        ' Opening the sample project must raise no message box at all.
        Assert.That(Messages, [Is].Empty)
        Assert.That(banner, [Is].EqualTo("Cedar River Reservation - Cedar River CFI"))
        Assert.That(tabs, [Is].EqualTo({"Inventory", "Processing", "Analysis"}))
        Assert.That(menus, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub AnotherProjectReopensTheModuleAndRemovingItsLinkClosesIt()
        Dim current As String = Nothing
        Dim menus As Integer = 0
        Dim closedModule As IModuleController = Nothing
        Dim left As String() = Nothing
        Dim menusAfterReselect As Integer = 0
        RunAnsweringMessages(Sub(main)
                       OpenProject(main, SampleProjectID)
                       OpenProject(main, SecondProjectID)
                       current = DirectCast(main.MainAppWorkspace.CurrentView, CFIMainView).MainBannerTitle
                       menus = InventoryMenus(main)

                       Dim nav = Navigator(main)
                       ' Selecting the second project's node makes it the target of the remove
                       ' button.
                       DirectCast(nav.Controls.Find("ProjectNavigatorTreeView", True).Single, TreeView).SelectedNode = ProjectNode(main, SecondProjectID)
                       ' The remove click raises a box titled "Remove Project Link". The timer
                       ' answers it with OK, confirming the removal.
                       DirectCast(nav.Controls.Find("ProjectNavigatorToolStrip", True).Single, ToolStrip).Items("RemoveProjectToolStripButton").PerformClick()
                       ' Returns Nothing once the removed project's module has been closed.
                       closedModule = main.AppController.GetAppModuleByName(SecondProjectID.ToString.ToUpper)
                       left = Banners(main)
                       ' The workspace already shows the project left open; selecting it again
                       ' must not add its menus twice.
                       OpenProject(main, SampleProjectID)
                       ' Must still be 1 after the sample project is selected again.
                       menusAfterReselect = InventoryMenus(main)
                   End Sub)

        ' The second project's view is current after it is opened.
        Assert.That(current, [Is].EqualTo("Cedar River Reservation - Birch Creek CFI"))
        Assert.That(menus, [Is].EqualTo(1))
        Assert.That(Messages, [Is].EqualTo({"Remove Project Link"}))
        Assert.That(closedModule, [Is].Null)
        ' Only the sample project's view remains after the removal.
        Assert.That(left, [Is].EqualTo({"Cedar River Reservation - Cedar River CFI"}))
        Assert.That(menusAfterReselect, [Is].EqualTo(1))
    End Sub

End Class
