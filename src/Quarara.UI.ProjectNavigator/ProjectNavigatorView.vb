Imports Quarara.UI.Core
Imports System.Data.Common
Imports System.Data.OleDb

''' <summary>
''' Side panel that shows project links as a tree of root, region, agency, reservation pool and
''' project. Unreachable projects sit directly under the root as broken links.
''' </summary>
Public Class ProjectNavigatorView
    Inherits ViewBase


#Region " Class Variables"
    Private Const _PanelLabel As String = "Project Navigator Panel"
#End Region

#Region " Properties"
    'the title method that is used to present in the tab
    Public Overrides ReadOnly Property ViewTitle() As String
        Get
            Return _PanelLabel
        End Get
    End Property

    'cast the presenter as a the class we expect
    Private ReadOnly Property ViewPresenter() As ProjectNavigatorPresenter
        Get
            Return DirectCast(Presenter, ProjectNavigatorPresenter)
        End Get
    End Property
#End Region


    Public Sub New(ByVal controller As IModuleController)
        InitializeComponent()
        ' These keys are looked up by string when nodes are filled, so a renamed key leaves those
        ' nodes without their icon.
        With ProjectNavigatorImageList.Images
            .Add("TreeFolderOpen", My.Resources.TreeFolderOpen)
            .Add("TreeFolderClosed", My.Resources.TreeFolderClosed)
            .Add("TreeBrokenLink", My.Resources.TreeBrokenLink)
            .Add("TreeCFIProject", My.Resources.TreeCFIProject)
        End With
        ' The presenter must exist before SetupCommands, because the expand and collapse commands
        ' take ViewPresenter, which casts Presenter.
        Presenter = New ProjectNavigatorPresenter(controller, Me)
        SetupCommands()
    End Sub
    Private Sub ProjectNavigatorView_CurrentPrincipalChanged(sender As Object, e As EventArgs) _
    Handles MyBase.CurrentPrincipalChanged
        CType(Presenter, ProjectNavigatorPresenter).OnCurrentPrincipalChanged(sender, e)
    End Sub

    Public Overrides Sub CloseView()
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

    Private Sub SetupCommands()
        ' Each toolstrip item carries its command in Tag, and the click handlers dispatch on the
        ' Tag's runtime type.
        NewProjectToolStripButton.Tag = ModuleController.GetModuleCommand("ShowNewProject")
        AddProjectToolStripButton.Tag = ModuleController.GetModuleCommand("ShowAddExistingProject")
        Dim removeProjectCommand As ICommand = ModuleController.GetModuleCommand("RemoveProject")
        ' The button and the context menu share one RemoveProjectCommand instance, so its Project
        ' is overwritten before every dispatch.
        RemoveProjectToolStripButton.Tag = removeProjectCommand
        RemoveProjectNodeToolStripMenuItem.Tag = removeProjectCommand
        RefreshProjectTreeToolStripButton.Tag = ModuleController.GetModuleCommand("RefreshProjectTree")
        ExpandAllToolStripButton.Tag = New ExpandAllTreeNodesCommand(ViewPresenter, "ExpandAllTreeNodes")
        CollapseAllToolStripButton.Tag = New CollapseAllTreeNodesCommand(ViewPresenter, "CollapseAllTreeNodes")
        ModifyProjectNodeToolStripMenuItem.Tag = ModuleController.GetModuleCommand("ShowModifyExistingProject")
    End Sub

    Public Sub ExpandAllTreeNodes()
        ProjectNavigatorTreeView.ExpandAll()
    End Sub

    Public Sub CollapseAllTreeNodes()
        ProjectNavigatorTreeView.CollapseAll()
    End Sub


    Private Sub ProjectNavigatorTreeView_KeyUp(sender As Object, e As KeyEventArgs) Handles ProjectNavigatorTreeView.KeyUp
        ' Check if the key pressed was Return, then give this event the same 'treatment' as tree view node event
        If e.KeyCode = Keys.Return AndAlso ProjectNavigatorTreeView.SelectedNode IsNot Nothing Then
            ' This needs a selected node. Folder nodes carry no Tag, so the presenter receives
            ' Nothing for them.
            Dim projectNode As ProjectNavigatorItem = CType(ProjectNavigatorTreeView.SelectedNode.Tag, ProjectNavigatorItem)
            ViewPresenter.OnProjectNavigatorTreeViewNodeLeftClicked(projectNode)
        End If
    End Sub

    Private Sub ProjectNavigatorTreeView_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) _
        Handles ProjectNavigatorTreeView.NodeMouseClick
        ' Region, agency, pool and root nodes have no Tag, so projectNode is Nothing when one of
        ' them is clicked.
        Dim projectNode As ProjectNavigatorItem = CType(e.Node.Tag, ProjectNavigatorItem)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ViewPresenter.OnProjectNavigatorTreeViewNodeLeftClicked(projectNode)
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ProjectNavigatorTreeView.SelectedNode = e.Node
        End If
    End Sub

    Private Sub ProjectNavigatorToolStrip_ButtonClick(sender As Object, e As EventArgs) _
            Handles NewProjectToolStripButton.Click, AddProjectToolStripButton.Click,
            RemoveProjectToolStripButton.Click, RefreshProjectTreeToolStripButton.Click,
            ExpandAllToolStripButton.Click, CollapseAllToolStripButton.Click

        ' ProjectNavigator does not need to know anything about how to display the different
        ' containers.  Simply raise an event that a ToolStrip button was clicked.  Shell code will
        ' handle this event and know what to call to display a container.
        If TypeOf (CType(sender, ToolStripButton).Tag) Is RemoveProjectCommand Then
            Dim command As RemoveProjectCommand = CType(CType(sender, ToolStripButton).Tag, RemoveProjectCommand)
            ' Is there anything selected?
            Dim selectedProject As ProjectNavigatorItem
            ' With no node or a folder node selected, an exception here shows the selection
            ' message; any other failure shows its own message.
            Try
                ' Is the selected item a connected project?
                selectedProject = CType(ProjectNavigatorTreeView.SelectedNode.Tag, ProjectNavigatorItem)
                ' Broken links are removed here without the shell's command. Only connected
                ' projects go through RemoveProjectCommand.
                If Not selectedProject.CanConnect Then
                    ViewPresenter.RemoveBrokenLink(
                        CType(ProjectNavigatorTreeView.SelectedNode.Tag, ProjectNavigatorItem))
                    ProjectNavigatorTreeView.SelectedNode.Remove()
                Else
                    ' put it into our command
                    command.Project = selectedProject
                    ' Use the presenter to tell the shell that the tool strip button was clicked
                    ViewPresenter.OnProjectNavigatorToolstripItemChosen(command)
                End If
            Catch ex As Exception
                If ProjectNavigatorTreeView.SelectedNode Is Nothing OrElse ProjectNavigatorTreeView.SelectedNode.Tag Is Nothing Then
                    ' If not then we want to tell the user they must select something to remove
                    MessageBox.Show("Must select a project to remove", "Project Removal: Error")
                Else
                    MessageBox.Show(ex.Message, "Project Removal: Error")
                End If

            End Try
        Else
            ' This defers to the presenter which tells the shell what was clicked
            ' Pass on just the command
            Dim command As ICommand = CType(CType(sender, ToolStripButton).Tag, ICommand)
            ViewPresenter.OnProjectNavigatorToolstripItemChosen(command)
        End If
    End Sub

    Private Sub ProjectNavigatorTreeMenuStrip_ItemClick(sender As Object, e As EventArgs) _
        Handles ModifyProjectNodeToolStripMenuItem.Click, RemoveProjectNodeToolStripMenuItem.Click
        ' ProjectNavigator does not need to know anything about how to display the different
        ' containers.  Simply raise an event that a ToolStrip button was clicked.  Shell code will
        ' handle this event and know what to call to display a container.
        Dim selectedProject As ProjectNavigatorItem = Nothing
        If ProjectNavigatorTreeView.SelectedNode IsNot Nothing Then
            selectedProject = CType(ProjectNavigatorTreeView.SelectedNode.Tag, ProjectNavigatorItem)
        End If

        ' The project comes from SelectedNode. A right-click on a node selects it, so this is the
        ' right-clicked node, which may be a folder with a Nothing Tag.
        If TypeOf (CType(sender, ToolStripMenuItem).Tag) Is ModifyProjectNodeCommand Then
            Dim command As ModifyProjectNodeCommand = CType(CType(sender, ToolStripMenuItem).Tag, ModifyProjectNodeCommand)
            ' stick the project from the node that was righ clicked
            ' into the command
            command.Project = selectedProject
            ' Use the presenter to tell the shell that the tool strip button was clicked
            ViewPresenter.OnProjectNavigatorTreeMenuStripItemChosen(command)
        ElseIf TypeOf (CType(sender, ToolStripMenuItem).Tag) Is RemoveProjectCommand Then
            Dim command As RemoveProjectCommand = CType(CType(sender, ToolStripMenuItem).Tag, RemoveProjectCommand)

            If selectedProject Is Nothing Then
                MessageBox.Show("Must select a project to remove", "Project Removal: Error")
            ElseIf Not selectedProject.CanConnect Then
                ViewPresenter.RemoveBrokenLink _
                (CType(ProjectNavigatorTreeView.SelectedNode.Tag, ProjectNavigatorItem))
                ProjectNavigatorTreeView.SelectedNode.Remove()
            Else
                ' put it into our command
                command.Project = selectedProject
                ' Use the presenter to tell the shell that the tool strip button was clicked
                ViewPresenter.OnProjectNavigatorTreeMenuStripItemChosen(command)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from the list, so expansion and selection are lost on every call.
    ''' </summary>
    Friend Sub FillProjectNavigatorTreeView(list As ProjectNavigatorItemCollection)
        'is called from the NavigatorPresenter.

        Dim prntNode As TreeNode
        Dim lnkNode As TreeNode
        Dim prjNode As ProjectNavigatorItem
        Dim agencyNode As TreeNode
        Dim regionNode As TreeNode
        Dim tbReservationNode As TreeNode

        With ProjectNavigatorTreeView

            ' BeginUpdate suppresses repainting while nodes are added and must be matched by the
            ' EndUpdate below.
            .BeginUpdate()
            Try
            .Nodes.Clear()

            ' assign some images to the folders 
            .ImageKey = "TreeFolderClosed"
            .SelectedImageKey = "TreeFolderOpen"

            ' Add parent nodes
            'Purpose of the code below: to arrange the project list format in a tree like manner.
            'Parentnode is the apex node for all other nodes: it is the QUARARA node.
            'Hence, Quarara node must always be added seperately, as it will not come from db.
            prntNode = .Nodes.Add("QUARARA", "QUARARA")

            'fill the treenode hirarchy with projects    
            For Each prjNode In list

                ' These are reset on each pass so a broken-link item never reuses nodes from the
                ' previous project.
                regionNode = Nothing
                agencyNode = Nothing
                tbReservationNode = Nothing
                lnkNode = Nothing

                'add regions
                If prjNode.CanConnect Then
                    ' Grouping relies on node keys. Key lookup is case-insensitive, so "North" and
                    ' "north" share the first node created. An empty or Nothing name never
                    ' matches, so each such project gets its own group node.
                    If Not prntNode.Nodes.ContainsKey(prjNode.RegionName) Then
                        regionNode = prntNode.Nodes.Add(prjNode.RegionName, prjNode.RegionName)
                    Else
                        regionNode = prntNode.Nodes(prjNode.RegionName)
                    End If
                    ''add FundedByAgency
                    If Not regionNode.Nodes.ContainsKey(prjNode.AgencyName) Then
                        agencyNode = regionNode.Nodes.Add(prjNode.AgencyName, prjNode.AgencyName)
                    Else
                        agencyNode = regionNode.Nodes(prjNode.AgencyName)
                    End If
                    'add ReservationPool
                    If Not agencyNode.Nodes.ContainsKey(prjNode.ReservationName) Then
                        tbReservationNode = agencyNode.Nodes.Add(prjNode.ReservationName, prjNode.ReservationName)
                    Else
                        tbReservationNode = agencyNode.Nodes(prjNode.ReservationName)
                    End If
                    'add ProjectName
                    lnkNode = tbReservationNode.Nodes.Add(prjNode.ID, prjNode.ProjectName)
                    lnkNode.Tag = prjNode

                    Dim tbDbConnection As New DbConnectionStringBuilder()
                    tbDbConnection.ConnectionString = prjNode.DataStoreConnectionString
                    Dim tbServerName As String
                    ' The connection string must contain a Data Source key, because the builder's
                    ' indexer throws when the key is absent.
                    tbServerName = tbDbConnection("Data Source").ToString()
                    lnkNode.ToolTipText = tbServerName

                    If prjNode.ProjectTypeID.Equals(1) Then
                        ' Later if need to trap for the master project need to make this cfimaster
                        lnkNode.ImageKey = "TreeCFIProject"
                        lnkNode.SelectedImageKey = "TreeCFIProject"
                    End If
                Else
                    Dim tbFac As DbProviderFactory = Nothing
                    Dim tbConnection As DbConnection = Nothing
                    ' since others than olebd use catalog instead of dbfile
                    tbFac = DbProviderFactories.GetFactory(prjNode.NetProvider)
                    tbConnection = tbFac.CreateConnection
                    tbConnection.ConnectionString = prjNode.DataStoreConnectionString
                    If TypeOf tbFac Is OleDbFactory Then
                        ' This is an exact, case-sensitive match on the provider string.
                        If CType(tbConnection, OleDbConnection).Provider.Equals("Microsoft.Jet.OLEDB.4.0") Then
                            Dim tbDbName As String
                            tbDbName = _
                                tbConnection.DataSource.Substring(tbConnection.DataSource.LastIndexOf("\") + 1)
                            ' Broken links get no key and no region grouping. The Sort below
                            ' reorders them by text, so index 0 holds only until then.
                            lnkNode = prntNode.Nodes.Insert(0, tbDbName)
                        Else
                            lnkNode = prntNode.Nodes.Insert(0, tbConnection.DataSource)
                        End If
                    Else
                        ' for all other the database
                        lnkNode = prntNode.Nodes.Insert(0, tbConnection.Database)
                    End If
                    lnkNode.Tag = prjNode
                    lnkNode.ToolTipText = "Can not connect to project data source"
                    lnkNode.ImageKey = "TreeBrokenLink"
                    lnkNode.SelectedImageKey = "TreeBrokenLink"
                End If

            Next

            'Sort all the nodes.
            ProjectNavigatorTreeView.Sort()
            ' Only the root is expanded, leaving regions visible but collapsed.
            prntNode.Expand()
            Finally
            ProjectNavigatorTreeView.EndUpdate()
            End Try

        End With

    End Sub

    'purpose of this method is to add a new project node when a new project is added from the add project dialog.
    Public Sub AddNewNode(project As ProjectNavigatorItem)
        Dim prntNode As TreeNode
        Dim lnkNode As TreeNode
        Dim agencyNode As TreeNode
        Dim regionNode As TreeNode
        Dim tbReservationNode As TreeNode

        ' This assumes the tree was filled first. Without the root node, Item returns Nothing.
        prntNode = ProjectNavigatorTreeView.Nodes.Item("QUARARA")

        regionNode = Nothing
        agencyNode = Nothing
        tbReservationNode = Nothing
        lnkNode = Nothing

        'add regions
        If Not prntNode.Nodes.ContainsKey(project.RegionName) Then
            regionNode = prntNode.Nodes.Add(project.RegionName, project.RegionName)
        Else
            regionNode = prntNode.Nodes(project.RegionName)
        End If
        ''add FundedByAgency
        If Not regionNode.Nodes.ContainsKey(project.AgencyName) Then
            agencyNode = regionNode.Nodes.Add(project.AgencyName, project.AgencyName)
        Else
            agencyNode = regionNode.Nodes(project.AgencyName)
        End If
        'add ReservationPool
        If Not agencyNode.Nodes.ContainsKey(project.ReservationName) Then
            tbReservationNode = agencyNode.Nodes.Add(project.ReservationName, project.ReservationName)
        Else
            tbReservationNode = agencyNode.Nodes(project.ReservationName)
        End If
        'add ProjectName
        lnkNode = tbReservationNode.Nodes.Add(project.ID, project.ProjectName)
        lnkNode.Tag = project

        Dim tbDbConnection As New DbConnectionStringBuilder()
        tbDbConnection.ConnectionString = project.DataStoreConnectionString
        Dim tbServerName As String
        tbServerName = tbDbConnection("Data Source").ToString()

        lnkNode.ToolTipText = tbServerName


        ' Here the CFI icon depends on ProjectTypeID, as in the fill.
        If project.ProjectTypeID.Equals(1) Then
            ' Later if need to trap for the master project need to make this cfimaster
            lnkNode.ImageKey = "TreeCFIProject"
            lnkNode.SelectedImageKey = "TreeCFIProject"
        End If

        ' This re-sorts the entire tree by node text, not just the new branch.
        ProjectNavigatorTreeView.Sort()
    End Sub

    ''' <summary>
    ''' A refresh is a full rebuild, so the previous expansion state is discarded.
    ''' </summary>
    Public Sub RefreshTree(list As ProjectNavigatorItemCollection)
        FillProjectNavigatorTreeView(list)
    End Sub
End Class
