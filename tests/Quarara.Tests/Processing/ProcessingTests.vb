Imports Quarara.BradeLio
Imports Quarara.Core.UI
Imports Quarara.ProjectNavigator.UI.WinForms
Imports Quarara.Valsavik.UI

''' <summary>
''' The Processing tab of the CFI module as the program opens it over a copy of the sample project.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ProcessingTests

    Private Context As QuararaApplicationContext
    Private DatabaseFile As String

    <SetUp>
    Public Sub OpenTheSampleProject()
        DatabaseFile = SampleDatabase.Create()
        NewCatalogue({SampleProjectID.ToString.ToUpper, JetConnectionString(DatabaseFile)})
        Context = StartProgram(0)
        Dim navigator = DirectCast(Context.ApplicationController.GetAppModuleByName("D8FD373C-CA52-4CD9-ACDE-B991429542E5"), ProjectNavigatorController)
        Dim tree = FindControl(Of TreeView)(navigator.ProjectNavigator, "ProjectNavigatorTreeView")
        Dim node = tree.Nodes("QUARARA").Nodes("Northwest Region").Nodes("Cedar River Agency").Nodes("Cedar River Reservation").Nodes(0)
        DirectCast(navigator.ProjectNavigator.Presenter, ProjectNavigatorPresenter).OnProjectNavigatorTreeViewNodeLeftClicked(CType(node.Tag, ProjectNavigatorItem))
    End Sub

    <TearDown>
    Public Sub CloseTheProgram()
        CloseProgram(Context)
        Mono.Data.Sqlite.SqliteConnection.ClearAllPools()
        For Each name In {DatabaseFile, DatabaseFile & "-wal", DatabaseFile & "-shm"}
            File.Delete(name)
        Next
    End Sub

    Private Function ProcessingView() As CFIProcessingView
        Dim main = DirectCast(Context.MainForm, IMainForm)
        DirectCast(main, Form).Show()
        Dim tabs = DirectCast(main.MainAppWorkspace.CurrentView, CFIMainView).CFIProjectTabSpace
        tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).Single(Function(p) TypeOf p.Tag Is CFIProcessingView)
        Application.DoEvents()
        Return DirectCast(tabs.SelectedTab.Tag, CFIProcessingView)
    End Function

    <Test>
    Public Sub Scratch()
        Dim view = ProcessingView()
        FindControl(Of Button)(view, "MoveAllRightButton").PerformClick()
        Dim steps = FindControl(Of TreeView)(view, "ProcessStepTreeView")
        For Each n As TreeNode In steps.Nodes(0).Nodes
            n.Checked = True
        Next
        Dim pres = view.GetType().GetField("_Presenter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(view)
        Dim proc = CType(pres.GetType().GetField("_PlotProcessor", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(pres), IProcessor)
        Dim all As New System.Text.StringBuilder
        AddHandler proc.Processing, Sub(s, e) all.AppendLine(s.GetType().Name & ": " & e.Message)
        FindControl(Of Button)(view, "ProcessButton").PerformClick()
        File.WriteAllText("/tmp/i8-all.txt", all.ToString())
        File.WriteAllText("/tmp/i8-log.txt", FindControl(Of TextBox)(view, "LogInfoTextBox").Text)
        File.Copy("Logs/QuararaBradeLio.log", "/tmp/i8-applog.txt", True) : Mono.Data.Sqlite.SqliteConnection.ClearAllPools() : File.Copy(DatabaseFile, "/tmp/i8-after.mdb", True) : If File.Exists(DatabaseFile & "-wal") Then File.Copy(DatabaseFile & "-wal", "/tmp/i8-after.mdb-wal", True)
    End Sub

End Class
