' Drives the project navigator module. It loads the project item list, registers four named
' commands, adds File menu entries for them, and places the navigator view in the main navigation
' workspace. Menu clicks pull an ICommand out of the clicked item's Tag and execute it. Adding and
' modifying a project both wrap a connection edit view in a modal host form; the shared list is
' saved and the tree refreshed only when the dialog returns OK, and a new item is taken back out
' of the list on cancel or on a failed save. Removing a project asks for confirmation, announces
' the removal through the application's event topics, then saves and refreshes.
Imports System.ComponentModel.Composition

Imports Quarara.UI.Core
Imports System.Drawing

Public Class ProjectNavigatorController
    Inherits ModuleControllerBase

    Private ControllerModuleID As System.Guid
    ''' <summary>
    ''' Provider name and connection string of the application catalog, filled in from configuration
    ''' by ProjectNavigatorInitializer.Load before Run.
    ''' </summary>
    Private ControllerDBNetProviderType As String
    Private ControllerDBConnectionString As String
    ''' <summary>
    ''' Shared project list; it is Nothing until Run loads it, so adding, modifying, removing and
    ''' refreshing all rely on Run having completed.
    ''' </summary>
    Private ControllerProjectList As ProjectNavigatorItemCollection
    ''' <summary>
    ''' Created in AddViews; ProjectNavigator returns Nothing before then.
    ''' </summary>
    Private ControllerProjectNavigatorView As ProjectNavigatorView

    Public Overrides ReadOnly Property ModuleID() As System.Guid
        Get
            Return ControllerModuleID
        End Get
    End Property

    Public Property DBNetProviderType() As String
        Get
            Return ControllerDBNetProviderType
        End Get
        Set(ByVal value As String)
            ControllerDBNetProviderType = value
        End Set
    End Property

    Public Property DBConnectionString() As String
        Get
            Return ControllerDBConnectionString
        End Get
        Set(ByVal value As String)
            ControllerDBConnectionString = value
        End Set
    End Property

    Public ReadOnly Property ProjectList() As ProjectNavigatorItemCollection
        Get
            Return ControllerProjectList
        End Get
    End Property

    Public ReadOnly Property ProjectNavigator() As ProjectNavigatorView
        Get
            Return ControllerProjectNavigatorView
        End Get
    End Property

    ''' <summary>
    ''' The list is loaded before MyBase.Run so code reached from the base Run can use it; any load
    ''' error is rethrown as a ProjectNavigatorException with the original as its inner exception.
    ''' </summary>
    Public Overrides Sub Run()
        Try
            ControllerProjectList = ProjectNavigatorItemCollection.GetProjNavItemCollection(Me)
        Catch ex As Exception
            Throw (New ProjectNavigatorException("Unable to load Project Navigator.", ex))
        End Try
        MyBase.Run()
    End Sub

    Public Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As EventArgs)
        ' Expects the sender to be a menu item whose Tag holds an ICommand; any other sender or
        ' Tag makes a cast throw.
        Dim cmd As ICommand = CType(CType(sender, ToolStripMenuItem).Tag, ICommand)
        OnCommandSelected(cmd)
    End Sub

    Public Sub OnCommandSelected(ByVal command As ICommand)
        command.Execute()
    End Sub

    Public Sub ShowNewProject()
        MessageBox.Show("New project dialog will be here.", "Under Construction", MessageBoxButtons.OK)
    End Sub

    Public Sub ShowAddExistingProject()
        Dim newprojview As ConnectionEditView
        Dim newprojhost As Form

        ' The new item joins the list before the dialog opens, so the edit view works on a live
        ' list member; each outcome below either keeps it after a successful save or removes it
        ' again.
        Dim newprojitem As ProjectNavigatorItem = ControllerProjectList.AddProjNavItem()

        newprojview = New ConnectionEditView(Me, newprojitem)
        newprojhost = AssembleProjectHostForm(newprojview, "Add Existing Project")
        ' The closing handler makes the hosted view run its own CloseView however the form is
        ' closed, the title-bar button included.
        AddHandler newprojhost.FormClosing, AddressOf ConnectionEditFormClosing
        newprojview.Dock = DockStyle.Fill
        newprojhost.Controls.Add(newprojview)
        ' ShowDialog blocks until the form closes, so DialogResult is settled when read.
        newprojhost.ShowDialog()
        If newprojhost.DialogResult = Windows.Forms.DialogResult.OK Then
            Try
                ' The save runs before the tree node is added; if either throws, the error is
                ' shown instead of raised and the item is taken back out of the list.
                ControllerProjectList.SaveProjNavItemCollection()

                ProjectNavigator.AddNewNode(newprojitem)
                Me.RefreshProjectTree()
            Catch ex As Exception

                MessageBox.Show(ex.Message, "Add Existing Project Error", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
                ControllerProjectList.Remove(newprojitem)
            End Try
        Else
            ControllerProjectList.Remove(newprojitem)
        End If
        ' The handler is detached before disposal so the form no longer holds a delegate pointing
        ' at this controller.
        RemoveHandler newprojhost.FormClosing, AddressOf ConnectionEditFormClosing
        newprojhost.Dispose()
    End Sub

    Public Sub ShowModifyExistingProject(ByVal projectnavitem As ProjectNavigatorItem)
        Dim modifyprojview As ConnectionEditView
        Dim modifyprojhost As Form

        ' A Nothing item is ignored. On cancel this method only skips saving and refreshing;
        ' nothing here restores the item's earlier values.
        If Not (projectnavitem Is Nothing) Then
            modifyprojview = New ConnectionEditView(Me, projectnavitem)
            modifyprojhost = AssembleProjectHostForm(modifyprojview, "Modify Existing Project")
            AddHandler modifyprojhost.FormClosing, AddressOf ConnectionEditFormClosing
            modifyprojview.Dock = DockStyle.Fill
            modifyprojhost.Controls.Add(modifyprojview)
            modifyprojhost.ShowDialog()
            If modifyprojhost.DialogResult = Windows.Forms.DialogResult.OK Then
                ControllerProjectList.SaveProjNavItemCollection()
                ProjectNavigator.RefreshTree(ControllerProjectList)
            End If
            RemoveHandler modifyprojhost.FormClosing, AddressOf ConnectionEditFormClosing
            modifyprojhost.Dispose()
        End If
    End Sub

    Private Sub ConnectionEditFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        Dim formcontrol As Control

        ' Closes the first ConnectionEditView among the form's direct child controls; if there is
        ' none, the loop ends without effect.
        For Each formcontrol In (CType(sender, Form)).Controls
            If TypeOf formcontrol Is ConnectionEditView Then
                CType(formcontrol, ConnectionEditView).CloseView()
                Exit For
            End If
        Next
    End Sub

    Public Sub RemoveProject(ByVal projectnavitem As ProjectNavigatorItem)
        Dim confirmMessage As String = String.Empty
        Dim confirmCaption As String
        Dim messageParams As String()

        If Not (projectnavitem Is Nothing) Then
            ' An item with a region name is identified by its region, agency, reservation and
            ' project path, otherwise by its connection string. Example: region R, agency A,
            ' reservation S and project P give "R\A\S\P" on the line after the prompt.
            If Not (String.IsNullOrEmpty(projectnavitem.RegionName)) Then
                confirmMessage = _
                    String.Format("Remove the link to:{0}{1}\{2}\{3}\{4}", _
                                  Environment.NewLine, _
                                  projectnavitem.RegionName, _
                                  projectnavitem.AgencyName, _
                                  projectnavitem.ReservationName, _
                                  projectnavitem.ProjectName)
            Else
                confirmMessage = _
                    String.Format("Remove the link to:{0}{1}", _
                                  Environment.NewLine, _
                                  projectnavitem.DataStoreConnectionString)
            End If
            confirmCaption = "Remove Project Link"
            If MessageBox.Show(confirmMessage, confirmCaption, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                ' Listeners get the item's ID, module name and connection string as a string array
                ' on the "ModuleRemoved" topic before the item removes itself; the list is then
                ' saved and the tree rebuilt.
                messageParams = {projectnavitem.ID, projectnavitem.AppModule, projectnavitem.DataStoreConnectionString}
                AppController.EventTopics.Raise("ModuleRemoved", messageParams)
                projectnavitem.Remove()

                ControllerProjectList.SaveProjNavItemCollection()
                RefreshProjectTree()
            End If
        End If
    End Sub

    Public Sub RefreshProjectTree()
        ProjectNavigator.RefreshTree(ControllerProjectList)
    End Sub

    Protected Overrides Sub AddCommands()
        ' These names are keys as well: ExtendMenu fetches each command with GetModuleCommand
        ' using the same string, so renaming one here means renaming it there too.
        Const NewProjCommandText As String = "ShowNewProject"
        Const AddProjCommandText As String = "ShowAddExistingProject"
        Const RemoveProjCommandText As String = "RemoveProject"
        Const RefreshProjCommandText As String = "RefreshProjectTree"
        Dim cmd As ICommand

        cmd = New NewProjectCommand(Me, NewProjCommandText)
        AddModuleCommand(cmd)
        cmd = New AddProjectCommand(Me, AddProjCommandText)
        AddModuleCommand(cmd)
        cmd = New RemoveProjectCommand(Me, RemoveProjCommandText)
        AddModuleCommand(cmd)
        cmd = New RefreshProjectTreeCommand(Me, RefreshProjCommandText)
        AddModuleCommand(cmd)
    End Sub

    Protected Overrides Sub AddViews()
        ' A new view is created on each call; if the workspace already contains the view, it is
        ' shown instead of being added again.
        ControllerProjectNavigatorView = New ProjectNavigatorView(Me)
        If Not AppController.GetWorkspaceByName("MainNavigationWorkspace").ContainsView(ProjectNavigator) Then
            AppController.GetWorkspaceByName("MainNavigationWorkspace").AddView(ProjectNavigator, DockStyle.Fill)
        Else
            AppController.GetWorkspaceByName("MainNavigationWorkspace").ShowView(ProjectNavigator)
        End If
    End Sub

    Protected Overrides Sub ExtendMenu()
        Const NewProjTextSpec As String = "New Project..."
        Const AddProjTextSpec As String = "Add Existing Project..."
        Const RemoveProjTextSpec As String = "Remove Project"
        Const RefreshProjTextSpec As String = "Refresh Project List"
        Dim menumgr As MenuManager
        Dim cmd As ICommand
        Dim parentfilemenu As ToolStripMenuItem = Nothing
        Dim menuitem As ToolStripMenuItem = Nothing

        ' The menu manager wraps the main menu strip; the four items go into the File menu at
        ' indexes 0 through 3, the first three with a divider above and the refresh item with a
        ' divider below.
        menumgr = New MenuManager(CType(AppController.GetUISiteByName("MainAppMenuStrip"), MenuStrip))

        'File Menu
        parentfilemenu = CType(AppController.GetUISiteByName("MainAppFileMenu"), ToolStripMenuItem)

        'New Project Dialog
        cmd = GetModuleCommand("ShowNewProject")
        menuitem = menumgr.InsertDropdownMenuItem(parentfilemenu, _
                                                   "FileNewProjectMenuItem", _
                                                   NewProjTextSpec, _
                                                   Keys.None, _
                                                   My.Resources.newProjectItem, _
                                                   cmd, _
                                                   0, _
                                                   MenuManagerDividerPositionEnum.Above)
        ' Every item gets the same click handler; which command runs depends on the Tag that
        ' OnMenuItemClicked reads at click time.
        AddHandler menuitem.Click, AddressOf OnMenuItemClicked

        'Add Existing Dialog
        cmd = GetModuleCommand("ShowAddExistingProject")
        menuitem = menumgr.InsertDropdownMenuItem(parentfilemenu, _
                                                   "FileAddExistingProjectMenuItem", _
                                                   AddProjTextSpec, _
                                                   Keys.None, _
                                                   My.Resources.addProjectItem, _
                                                   cmd, _
                                                   1, _
                                                   MenuManagerDividerPositionEnum.Above)
        AddHandler menuitem.Click, AddressOf OnMenuItemClicked

        'Remove Project
        cmd = GetModuleCommand("RemoveProject")
        menuitem = menumgr.InsertDropdownMenuItem(parentfilemenu, _
                                                   "FileRemoveProjectMenuItem", _
                                                   RemoveProjTextSpec, _
                                                   Keys.None, _
                                                   My.Resources.deleteProjectItem, _
                                                   cmd, _
                                                   2, _
                                                   MenuManagerDividerPositionEnum.Above)
        AddHandler menuitem.Click, AddressOf OnMenuItemClicked

        cmd = GetModuleCommand("RefreshProjectTree")
        menuitem = menumgr.InsertDropdownMenuItem(parentfilemenu, _
                                                   "FileRefreshProjectTreeMenuItem", _
                                                   RefreshProjTextSpec, _
                                                   Keys.None, _
                                                   My.Resources.refreshProjectTree, _
                                                   cmd, _
                                                   3, _
                                                   MenuManagerDividerPositionEnum.Below)
        AddHandler menuitem.Click, AddressOf OnMenuItemClicked

    End Sub

    Protected Overrides Sub ExtendToolStrip()

    End Sub

    Private Function AssembleProjectHostForm(ByVal panel As ConnectionEditView, ByVal title As String) As Form
        Dim newform As Form = New Form

        ' The form starts at the panel's minimum size. Each dimension then grows by the frame
        ' overhead (outer size minus client size), so the client area, not the outer frame,
        ' matches the panel. Example: a 400x300 panel whose client area first comes out 384x262
        ' gives a 416x338 form.
        newform.Size = New Size(panel.MinimumSize.Width, panel.MinimumSize.Height)
        '--------Fix Form ClienteSize based upon Panel ClientSize---------
        newform.Width = newform.Width + (newform.Width - newform.ClientSize.Width)
        newform.Height = newform.Height + (newform.Height - newform.ClientSize.Height)
        ' The adjusted size becomes the minimum, so the client area cannot be shrunk below the
        ' panel's minimum size.
        newform.MinimumSize = New Size(newform.Width, newform.Height)
        newform.StartPosition = FormStartPosition.CenterScreen
        newform.Text = title
        newform.ShowIcon = False
        newform.MaximizeBox = False
        newform.MinimizeBox = False
        newform.HelpButton = False
        Return newform
    End Function

End Class
