Imports Quarara.BradeLio
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms
Imports Quarara.ProjectNavigator.UI.WinForms
Imports Mono.Data.Sqlite

''' <summary>
''' Starts the program as QuararaBootStrapper.Main joins it (splash manager, context, composer,
''' controller, setting keys, Initialize), without entering the message loop; and answers the
''' modal dialogs the program opens.
''' </summary>
Public Module ProgramStart

    Public Function StartProgram(minimumSeconds As Integer) As QuararaApplicationContext
        Dim splashManager As New SplashScreenManager()
        splashManager.SplashForm = New SplashScreen() With {.ApplicationTitle = "BradeLio", .ApplicationSubtitle = "Tests",
                                                            .ApplicationVersion = New Version(1, 0, 0, 0), .ApplicationCopyRight = "Quarara"}
        splashManager.MinimumSecondsSplashShown = minimumSeconds
        Dim context As New QuararaApplicationContext(splashManager)
        context.Composer = New ApplicationComposer()
        context.ApplicationController = New QuararaApplicationController(context)
        context.ModulePathSettingKeyName = "ModulePath"
        context.PlugInPathSettingKeyName = "PlugInPath"
        context.Initialize()
        Return context
    End Function

    Public Sub CloseProgram(context As QuararaApplicationContext)
        If context IsNot Nothing Then
            DirectCast(context.MainForm, Form).Dispose()
            context.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' A new application catalogue (AppCatalog.db in the working folder, as the program names it)
    ''' holding these project links: {ID, connection string}.
    ''' </summary>
    Public Sub NewCatalogue(ParamArray links As String()())
        File.Delete("AppCatalog.db")
        Using cn As New SqliteConnection("Data Source=AppCatalog.db")
            cn.Open()
            Using cm = cn.CreateCommand()
                cm.CommandText = File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AppCatalog.sql"))
                cm.ExecuteNonQuery()
            End Using
            For Each link In links
                Using cm = cn.CreateCommand()
                    cm.CommandText = "INSERT INTO Projects VALUES (@ID, 'Quarara.Valsavik.UI', 'System.Data.OleDb', @Link, '')"
                    cm.Parameters.AddWithValue("@ID", link(0))
                    cm.Parameters.AddWithValue("@Link", link(1))
                    cm.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    Public Function CatalogueLinks() As List(Of String)
        Dim links As New List(Of String)
        Using cn As New SqliteConnection("Data Source=AppCatalog.db")
            cn.Open()
            Using cm = cn.CreateCommand()
                cm.CommandText = "SELECT DataStoreConnectionString FROM Projects"
                Using dr = cm.ExecuteReader()
                    While dr.Read()
                        links.Add(dr.GetString(0))
                    End While
                End Using
            End Using
        End Using
        Return links
    End Function

    ''' <summary>
    ''' Runs answer on the first open form whose caption is title, as soon as it shows: the program
    ''' opens its dialogs modally, so the answer comes from a timer of the dialog's message loop.
    ''' </summary>
    Public Sub WhenShown(title As String, answer As Action(Of Form))
        Dim poll As New Timer With {.Interval = 100}
        AddHandler poll.Tick, Sub(s, e)
                                  Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = title)
                                  If dialog IsNot Nothing Then
                                      poll.Stop()
                                      poll.Dispose()
                                      answer(dialog)
                                  End If
                              End Sub
        poll.Start()
    End Sub

    Public Function FindControl(Of T As Control)(owner As Control, name As String) As T
        Return DirectCast(owner.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' Clicks the button of a message box or dialog by its text.
    ''' </summary>
    Public Sub ClickButton(dialog As Form, text As String)
        Dim found = AllControls(dialog).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = text)
        found.PerformClick()
    End Sub

    Public Function AllControls(owner As Control) As IEnumerable(Of Control)
        Return owner.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>
    ''' Runs the program's Main until drive has worked its main window, which then closes. A failure
    ''' anywhere closes every window, so the program ends and the test reports it.
    ''' </summary>
    Public Sub RunProgram(drive As Action(Of IMainForm))
        Dim failure As Exception = Nothing
        Dim started As EventHandler = Nothing
        started = Sub(sender, e)
                      Dim main As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) TypeOf f Is IMainForm AndAlso f.Visible)
                      If main Is Nothing Then Return
                      RemoveHandler Application.Idle, started
                      main.BeginInvoke(Sub()
                                           Try
                                               drive(DirectCast(main, IMainForm))
                                           Catch ex As Exception
                                               failure = If(failure, ex)
                                           End Try
                                           main.Close()
                                       End Sub)
                  End Sub
        Dim failed As Threading.ThreadExceptionEventHandler = Sub(sender, e)
                                                                   failure = If(failure, e.Exception)
                                                                   For Each f As Form In Application.OpenForms.Cast(Of Form).Reverse.ToArray
                                                                       f.Close()
                                                                   Next
                                                               End Sub
        AddHandler Application.Idle, started
        AddHandler Application.ThreadException, failed
        AppDomain.CurrentDomain.ExecuteAssembly(GetType(AboutBox).Assembly.Location)
        RemoveHandler Application.ThreadException, failed
        Assert.That(failure, [Is].Null)
    End Sub

    Public Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    ''' <summary>
    ''' What a left click on the project's node in the navigator does.
    ''' </summary>
    Public Sub OpenProject(main As IMainForm, projectID As Guid)
        Dim navigator = DirectCast(main.MainNavigationWorkspace, Control).Controls.OfType(Of ProjectNavigatorView).Single
        Dim tree = FindControl(Of TreeView)(navigator, "ProjectNavigatorTreeView")
        Dim project = AllNodes(tree.Nodes).Select(Function(n) TryCast(n.Tag, ProjectNavigatorItem)).First(Function(p) p IsNot Nothing AndAlso p.ID = projectID.ToString.ToUpper)
        DirectCast(navigator.Presenter, ProjectNavigatorPresenter).OnProjectNavigatorTreeViewNodeLeftClicked(project)
    End Sub

End Module
