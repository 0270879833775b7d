' Loads the saved project entries, shows them in the navigator view and lets the user add, edit or
' remove them through File menu commands. Run fills ControllerProjectList before calling the base
' Run, and the overridden AddCommands, AddViews and ExtendMenu register the named commands, place
' the view and insert the menu items. A menu click takes the ICommand stored on the item and
' executes it, which leads to methods such as ShowAddExistingProject or RemoveProject. Those
' methods change items in the shared list, persist the whole list with SaveProjNavItemCollection
' and then redraw the tree.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms
Imports System.Environment

Public Class ProjectNavigatorController
    Inherits ModuleControllerBase

#Region "ProjectNavigatorController Declarations"

    ''' <summary>
    ''' Fixed identifier returned by ModuleID, so every instance of this controller reports the same
    ''' value.
    ''' </summary>
    Private ControllerModuleID As Guid = New Guid("{D8FD373C-CA52-4cd9-ACDE-B991429542E5}")
    ''' <summary>
    ''' Provider invariant name and connection string of the catalog database that holds the
    ''' Projects table; ProjectNavigatorInitializer sets both before Run, and the collection copies
    ''' them when it is built, so later changes do not reach a list that is already loaded.
    ''' </summary>
    Private ControllerDBNetProviderType As String = String.Empty
    Private ControllerDBConnectionString As String = String.Empty
    ''' <summary>
    ''' Stays Nothing until Run succeeds; the methods below use it without a check, so they require
    ''' Run to have completed.
    ''' </summary>
    Private ControllerProjectList As ProjectNavigatorItemCollection = Nothing
    ''' <summary>
    ''' Created in AddViews; RefreshProjectTree and the edit methods use it.
    ''' </summary>
    Private ControllerProjectNavigatorView As ProjectNavigatorView = Nothing

#End Region

#Region "ProjectNavigatorController Properties"

    Public Overrides ReadOnly Property ModuleID As System.Guid
        Get
            Return ControllerModuleID
        End Get
    End Property

    Public Property DBNetProviderType As String
        Get
            Return ControllerDBNetProviderType
        End Get
        Set(value As String)
            ControllerDBNetProviderType = value
        End Set
    End Property

    Public Property DBConnectionString As String
        Get
            Return ControllerDBConnectionString
        End Get
        Set(value As String)
            ControllerDBConnectionString = value
        End Set
    End Property

    Public ReadOnly Property ProjectList As ProjectNavigatorItemCollection
        Get
            Return ControllerProjectList
        End Get
    End Property

    Public ReadOnly Property ProjectNavigator As ProjectNavigatorView
        Get
            Return ControllerProjectNavigatorView
        End Get
    End Property

#End Region

#Region "ProjectNavigatorController Constructor"

    Public Sub New(ByVal appController As IApplicationController)
        MyBase.New(appController)
    End Sub

#End Region

#Region "ProjectNavigatorController Methods"

    Public Overrides ReadOnly Property LifeCycle As ModuleLifeCycle
        Get
            Return ModuleLifeCycle.Start
        End Get
    End Property

    Public Overrides Sub Run()
        ' Any load failure is rethrown as ProjectNavigatorException with the original as inner
        ' exception, so MyBase.Run is not reached when the list cannot be loaded.
        Try
            ControllerProjectList = ProjectNavigatorItemCollection.GetProjNavItemCollection(Me)
        Catch ex As Exception
            Throw New ProjectNavigatorException("Unable to load Project Navigator.", ex)
        End Try
        MyBase.Run()
    End Sub

    Public Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As EventArgs)
        ' The sender must be a ToolStripMenuItem whose Tag holds an ICommand; any other sender or
        ' Tag type makes DirectCast throw.
        Dim cmd As ICommand = DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, ICommand)
        OnCommandSelected(cmd)
    End Sub

    Public Sub OnCommandSelected(ByVal command As ICommand)
        command.Execute()
    End Sub

    Public Sub ShowNewProject()
        MessageBox.Show("New project dialog will be here.", "Under Construction", MessageBoxButtons.OK)
    End Sub

    Public Sub ShowAddExistingProject()
        ' The blank item joins the list before the dialog opens so the edit view works on a live
        ' entry; every path below either saves it or takes it out of the list again.
        Dim pni As ProjectNavigatorItem = ControllerProjectList.AddProjNavItem()
        Dim connectionEditPanel As New ConnectionEditView(Me, pni)

        ' create a host form for the Connection Edit panel
        Dim connectionEditForm As Form = AssembleProjectHostForm(connectionEditPanel, "Add Existing Project")
        ' CloseView on the panel runs however the form is closed; the handler is detached again
        ' before Dispose.
        AddHandler connectionEditForm.FormClosing, AddressOf ConnectionEditFormClosing

        connectionEditPanel.Dock = DockStyle.Fill
        connectionEditForm.Controls.Add(connectionEditPanel)

        ' open the form modally
        connectionEditForm.ShowDialog()

        ' check the dialogresult, save or discard the new project navigation item
        If (connectionEditForm.DialogResult = DialogResult.OK) Then
            ' If saving or adding the node fails, the error is shown and the new item is taken out
            ' of the in-memory list.
            Try
                ControllerProjectList.SaveProjNavItemCollection()
                Me.ProjectNavigator.AddNewNode(pni)
                RefreshProjectTree()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Add Existing Project Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ControllerProjectList.Remove(pni)
            End Try
        Else
            ControllerProjectList.Remove(pni)
        End If
        RemoveHandler connectionEditForm.FormClosing, AddressOf ConnectionEditFormClosing
        connectionEditForm.Dispose()
    End Sub

    Public Sub ShowModifyExistingProject(ByVal projectnavitem As ProjectNavigatorItem)
        ' A Nothing item is ignored. The dialog edits the item directly, so a cancel skips saving
        ' but keeps any changed values in memory with IsDirty set, and the next save of the list
        ' writes them.
        If Not projectnavitem Is Nothing Then
            Dim connectionEditPanel As New ConnectionEditView(Me, projectnavitem)

            ' create a host form for the Connection Edit panel
            Dim connectionEditForm As Form = AssembleProjectHostForm(connectionEditPanel, "Modify Existing Project")
            AddHandler connectionEditForm.FormClosing, AddressOf ConnectionEditFormClosing

            connectionEditPanel.Dock = DockStyle.Fill
            connectionEditForm.Controls.Add(connectionEditPanel)

            ' open the form modally
            connectionEditForm.ShowDialog()

            ' check the dialogresult, save or discard the new project navigation item
            If (connectionEditForm.DialogResult = DialogResult.OK) Then
                ControllerProjectList.SaveProjNavItemCollection()
                Me.ProjectNavigator.RefreshTree(ControllerProjectList)
            End If
            RemoveHandler connectionEditForm.FormClosing, AddressOf ConnectionEditFormClosing
            connectionEditForm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Only the form's direct child controls are searched, and CloseView is called on the first
    ''' ConnectionEditView found.
    ''' </summary>
    Private Sub ConnectionEditFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        For Each control As Control In DirectCast(sender, Form).Controls
            If TypeOf control Is ConnectionEditView Then
                DirectCast(control, ConnectionEditView).CloseView()
                Exit For
            End If
        Next
    End Sub

    Public Sub RemoveProject(ByVal projectnavitem As ProjectNavigatorItem)
        If Not projectnavitem Is Nothing Then
            Dim msg As String = String.Empty
            ' An item with a RegionName is shown as a Region\Agency\Reservation\Project path;
            ' otherwise its data store connection string is shown instead.
            If Not String.IsNullOrEmpty(projectnavitem.RegionName) Then
                msg = String.Format("Remove the link to:{0}{1}\{2}\{3}\{4}", NewLine, projectnavitem.RegionName, projectnavitem.AgencyName, projectnavitem.ReservationName, projectnavitem.ProjectName)
            Else
                msg = String.Format("Remove the link to:{0}{1}", NewLine, projectnavitem.DataStoreConnectionString)
            End If
            Dim ttl As String = "Remove Project Link"
            If MessageBox.Show(msg, ttl, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                ' Subscribers to "ModuleRemoved" receive the values in this order: ID, AppModule,
                ' DataStoreConnectionString; the event is raised before the row is deleted.
                Dim moduleinfo() As String = New String() {projectnavitem.ID, projectnavitem.AppModule, projectnavitem.DataStoreConnectionString}
                AppController.EventTopics.Raise("ModuleRemoved", moduleinfo)
                ' Remove only flags the item; the save that follows deletes the row for a stored
                ' item and drops the item from the list.
                projectnavitem.Remove()
                ControllerProjectList.SaveProjNavItemCollection()
                RefreshProjectTree()
            End If
        End If
    End Sub

    Public Sub RefreshProjectTree()
        Me.ProjectNavigator.RefreshTree(ControllerProjectList)
    End Sub

    ''' <summary>
    ''' The method name strings given here are the same keys ExtendMenu later passes to
    ''' GetModuleCommand; ShowModifyExistingProject is registered but gets no menu item below.
    ''' </summary>
    Protected Overrides Sub AddCommands()
        AddModuleCommand(New NewProjectCommand(Me, "ShowNewProject"))
        AddModuleCommand(New AddProjectCommand(Me, "ShowAddExistingProject"))
        AddModuleCommand(New RemoveProjectCommand(Me, "RemoveProject"))
        AddModuleCommand(New RefreshProjectTreeCommand(Me, "RefreshProjectTree"))
        AddModuleCommand(New ModifyProjectNodeCommand(Me, "ShowModifyExistingProject"))
    End Sub

    Protected Overrides Sub AddViews()
        ' Each call creates a new view instance; it is added to the workspace the first time and
        ' only shown if the workspace already contains it.
        ControllerProjectNavigatorView = New ProjectNavigatorView(Me)
        If Not AppController.GetWorkspaceByName("MainNavigationWorkspace").ContainsView(Me.ProjectNavigator) Then
            AppController.GetWorkspaceByName("MainNavigationWorkspace").AddView(Me.ProjectNavigator, DockStyle.Fill)
        Else
            AppController.GetWorkspaceByName("MainNavigationWorkspace").ShowView(Me.ProjectNavigator)
        End If
    End Sub

    Protected Overrides Sub ExtendMenu()
        ' The UI sites must exist under these names with these types, or DirectCast throws.
        Dim menumgr As New MenuManager(DirectCast(AppController.GetUISiteByName("MainAppMenuStrip"), MenuStrip))
        Dim ddmenu As ToolStripMenuItem = Nothing
        Dim mnuitm As ToolStripMenuItem = Nothing
        Dim cmd As ICommand = Nothing

        ddmenu = DirectCast(AppController.GetUISiteByName("MainAppFileMenu"), ToolStripMenuItem)
        cmd = GetModuleCommand("ShowNewProject")
        ' Positions 0 to 3 put the four items at the top of the File menu in this order; only the
        ' last one asks for a divider below it.
        mnuitm = menumgr.InsertDropdownMenuItem(ddmenu, "FileNewProjectMenuItem", "New Project...", System.Windows.Forms.Keys.None, My.Resources.newProjectItem, cmd, 0, MenuManagerDividerPositionEnum.None)
        ' Every inserted item sends its Click to OnMenuItemClicked.
        AddHandler mnuitm.Click, AddressOf OnMenuItemClicked

        cmd = GetModuleCommand("ShowAddExistingProject")
        mnuitm = menumgr.InsertDropdownMenuItem(ddmenu, "FileAddExistingProjectMenuItem", "Add Existing Project...", System.Windows.Forms.Keys.None, My.Resources.addProjectItem, cmd, 1, MenuManagerDividerPositionEnum.None)
        AddHandler mnuitm.Click, AddressOf OnMenuItemClicked

        cmd = GetModuleCommand("RemoveProject")
        mnuitm = menumgr.InsertDropdownMenuItem(ddmenu, "FileRemoveProjectMenuItem", "Remove Project", System.Windows.Forms.Keys.None, My.Resources.deleteProjectItem, cmd, 2, MenuManagerDividerPositionEnum.None)
        AddHandler mnuitm.Click, AddressOf OnMenuItemClicked

        cmd = GetModuleCommand("RefreshProjectTree")
        mnuitm = menumgr.InsertDropdownMenuItem(ddmenu, "FileRefreshProjectTreeMenuItem", "Refresh Project List", System.Windows.Forms.Keys.None, My.Resources.refreshProjectTree, cmd, 3, MenuManagerDividerPositionEnum.Below)
        AddHandler mnuitm.Click, AddressOf OnMenuItemClicked
    End Sub

    Protected Overrides Sub ExtendToolStrip()
        ' no toolstrip extensions in this controller
    End Sub

    ''' <summary>
    ''' The outer size is first set to the panel's MinimumSize, then grown by the frame's share
    ''' (Size minus ClientSize), so the client area matches the panel. Example: a 400x300 minimum
    ''' with a frame taking 16x39 gives a 384x261 client area, so the form grows to 416x339 and the
    ''' client area becomes 400x300. The panel itself is added by the caller.
    ''' </summary>
    Private Function AssembleProjectHostForm(ByVal panel As ConnectionEditView, ByVal title As String) As Form
        Dim host As New Form
        Dim size As New Size(panel.MinimumSize.Width, panel.MinimumSize.Height)
        host.Size = size
        host.Width += (host.Width - host.ClientSize.Width)
        host.Height += (host.Height - host.ClientSize.Height)
        host.MinimumSize = New Size(host.Width, host.Height)
        host.StartPosition = FormStartPosition.CenterScreen
        host.Text = title
        host.ShowIcon = False
        host.MaximizeBox = False
        host.MinimizeBox = False
        host.HelpButton = False
        AssembleProjectHostForm = host
    End Function

#End Region

End Class
