' Shows the user's projects as a tree (root, then region, agency, reservation, project) and passes
' tree, toolbar and context-menu actions to a ProjectNavigatorPresenter. The presenter fills the
' tree through FillProjectNavigatorTreeView or RefreshTree, and adds single projects through
' AddNewNode. Each button and menu item holds its command object in its Tag, and the click
' handlers pick the action by the Tag's type. Items whose CanConnect is False become broken-link
' nodes directly under the root. Removing one of those goes through RemoveBrokenLink and drops the
' node here, without running the remove command. AddNewNode finds the root by its "QUARARA" key,
' so the tree must be filled first.
Imports System.Data.Common
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms

Partial Public Class ProjectNavigatorView
    Inherits Quarara.Core.UI.WinForms.ViewBase

    ''' <summary>
    ''' Returned as the view's title by ViewTitle.
    ''' </summary>
    Private Const _PanelLabel As String = "Project Navigator Panel"

    Public Overrides ReadOnly Property ViewTitle As String
        Get
            Return _PanelLabel
        End Get
    End Property

    ''' <summary>
    ''' Casts the base Presenter on every call, so it works only after the constructor has assigned
    ''' the presenter; SetupCommands and every event handler depend on it.
    ''' </summary>
    Private ReadOnly Property ViewPresenter() As ProjectNavigatorPresenter
        Get
            Return DirectCast(MyBase.Presenter, ProjectNavigatorPresenter)
        End Get
    End Property

    ''' <summary>
    ''' The order matters: images are registered under the keys that the tree-building code later
    ''' puts in ImageKey, and the presenter must exist before SetupCommands, which passes
    ''' ViewPresenter into the expand and collapse commands.
    ''' </summary>
    Public Sub New(controller As IModuleController)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ProjectNavigatorImageList.Images.Add("TreeFolderOpen", My.Resources.TreeFolderOpen)
        Me.ProjectNavigatorImageList.Images.Add("TreeFolderClosed", My.Resources.TreeFolderClosed)
        Me.ProjectNavigatorImageList.Images.Add("TreeBrokenLink", My.Resources.TreeBrokenLink)
        Me.ProjectNavigatorImageList.Images.Add("TreeCFIProject", My.Resources.TreeCFIProject)

        '   Ok, we are good to go
        Me.Presenter = New ProjectNavigatorPresenter(controller, Me)

        '   Load the commands
        SetupCommands()
    End Sub
    ''' <summary>
    ''' Passes the base view's principal-change notification, with the same sender and arguments, to
    ''' the presenter.
    ''' </summary>
    Private Sub ProjectNavigatorView_CurrentPrincipalChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles MyBase.CurrentPrincipalChanged

        DirectCast(Me.Presenter, ProjectNavigatorPresenter).OnCurrentPrincipalChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Only raises the closed notification with empty arguments; reacting to it is left to the
    ''' handlers of that event.
    ''' </summary>
    Public Overrides Sub CloseView()
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Looks up module commands by name and stores each in the Tag of its control for the click
    ''' handlers to read back. The toolbar button and the context-menu item share one RemoveProject
    ''' command object, so a Project set on it through one path stays until the next removal sets it
    ''' again.
    ''' </summary>
    Private Sub SetupCommands()
        '   Main toolbar buttons
        Me.NewProjectToolStripButton.Tag = Me.ModuleController.GetModuleCommand("ShowNewProject")
        Me.AddProjectToolStripButton.Tag = ModuleController.GetModuleCommand("ShowAddExistingProject")
        Dim removeProject = ModuleController.GetModuleCommand("RemoveProject")
        Me.RemoveProjectToolStripButton.Tag = removeProject
        Me.RemoveProjectNodeToolStripMenuItem.Tag = removeProject
        Me.RefreshProjectTreeToolStripButton.Tag = ModuleController.GetModuleCommand("RefreshProjectTree")
        ' Unlike the module commands above, expand and collapse are built here around this view's
        ' presenter.
        Me.ExpandAllToolStripButton.Tag = New ExpandAllTreeNodesCommand(ViewPresenter, "ExpandAllTreeNodes")
        Me.CollapseAllToolStripButton.Tag = New CollapseAllTreeNodesCommand(ViewPresenter, "CollapseAllTreeNodes")

        '   Context menu items
        Me.ModifyProjectNodeToolStripMenuItem.Tag =
            ModuleController.GetModuleCommand("ShowModifyExistingProject")

    End Sub

    Public Sub ExpandAllTreeNodes()
        ProjectNavigatorTreeView.ExpandAll()
    End Sub

    Public Sub CollapseAllTreeNodes()
        ProjectNavigatorTreeView.CollapseAll()
    End Sub

    ''' <summary>
    ''' Enter on a selected node acts like a left click; a grouping node has no Tag, so the
    ''' presenter then receives Nothing.
    ''' </summary>
    Private Sub ProjectNavigatorTreeView_KeyUp(sender As Object, e As KeyEventArgs) _
    Handles ProjectNavigatorTreeView.KeyUp
        If e.KeyCode = Keys.Enter AndAlso Me.ProjectNavigatorTreeView.SelectedNode IsNot Nothing Then
            Dim selectedItem = CType(Me.ProjectNavigatorTreeView.SelectedNode.Tag, ProjectNavigatorItem)

            ViewPresenter.OnProjectNavigatorTreeViewNodeLeftClicked(selectedItem)
        End If
    End Sub

    ''' <summary>
    ''' A left click forwards the node's item, or Nothing for a grouping node. A right click only
    ''' makes the node the selected one, which is how the context-menu handler knows which node was
    ''' clicked. Other buttons do nothing.
    ''' </summary>
    Private Sub ProjectNavigatorTreeView_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) _
    Handles ProjectNavigatorTreeView.NodeMouseClick
        Dim selectedItem = CType(e.Node.Tag, ProjectNavigatorItem)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ViewPresenter.OnProjectNavigatorTreeViewNodeLeftClicked(selectedItem)
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            Me.ProjectNavigatorTreeView.SelectedNode = e.Node
        End If
    End Sub

    ''' <summary>
    ''' Handles all six toolbar buttons. Only the remove command needs a selected project; every
    ''' other Tag is forwarded as a plain ICommand.
    ''' </summary>
    Private Sub ProjectNavigatorToolStrip_ButtonClick(sender As Object, e As EventArgs) _
        Handles NewProjectToolStripButton.Click, AddProjectToolStripButton.Click, RemoveProjectToolStripButton.Click,
                        RefreshProjectTreeToolStripButton.Click, ExpandAllToolStripButton.Click, CollapseAllToolStripButton.Click

        If (TypeOf CType(sender, ToolStripButton).Tag Is RemoveProjectCommand) Then
            Dim command = DirectCast(CType(sender, ToolStripButton).Tag, RemoveProjectCommand)

            Try
                ' Broken links are taken out of the tree here directly and never reach the remove
                ' command. If no node or only a grouping node is selected, the cast Tag is Nothing
                ' and the resulting exception ends in the selection message below; any other
                ' failure shows its own message.
                If Not CType(Me.ProjectNavigatorTreeView.SelectedNode.Tag, ProjectNavigatorItem).CanConnect Then
                    ViewPresenter.RemoveBrokenLink(CType(Me.ProjectNavigatorTreeView.SelectedNode.Tag, ProjectNavigatorItem))
                    Me.ProjectNavigatorTreeView.SelectedNode.Remove()
                Else
                    '   fill the command out with the selected project
                    command.Project = CType(Me.ProjectNavigatorTreeView.SelectedNode.Tag, ProjectNavigatorItem)
                    ' The command now carries the selected item and is run through the presenter.
                    ViewPresenter.OnProjectNavigatorToolstripItemChosen(command)
                End If

            Catch ex As Exception
                ' Decides which message to show. With no selection or a Tag-less grouping node,
                ' the user is told to pick a project; otherwise the exception's own message is
                ' shown.
                If Me.ProjectNavigatorTreeView.SelectedNode Is Nothing OrElse Me.ProjectNavigatorTreeView.SelectedNode.Tag Is Nothing Then
                    MessageBox.Show("Must select a project to remove", "Project Removal: Error")
                Else
                    MessageBox.Show(ex.Message, "Project Removal: Error")
                End If
            End Try

        Else
            ViewPresenter.OnProjectNavigatorToolstripItemChosen(DirectCast(CType(sender, ToolStripButton).Tag, ICommand))
        End If
    End Sub

    ''' <summary>
    ''' Handles the two context-menu items. It reads the item of the selected node, which the
    ''' right-click handler set.
    ''' </summary>
    Private Sub ProjectNavigatorTreeMenuStrip_ItemClick(sender As Object, e As EventArgs) _
    Handles ModifyProjectNodeToolStripMenuItem.Click, RemoveProjectNodeToolStripMenuItem.Click

        ' A right-click selects its node, so this is the right-clicked node; a grouping node or
        ' no node gives Nothing.
        Dim projectItem As ProjectNavigatorItem = Nothing
        If ProjectNavigatorTreeView.SelectedNode IsNot Nothing Then
            projectItem = CType(ProjectNavigatorTreeView.SelectedNode.Tag, ProjectNavigatorItem)
        End If

        ' Modify gets the item even when it is Nothing, so the presenter must deal with a missing
        ' project.
        If (TypeOf CType(sender, ToolStripMenuItem).Tag Is ModifyProjectNodeCommand) Then
            Dim command = DirectCast(CType(sender, ToolStripMenuItem).Tag, ModifyProjectNodeCommand)

            '   fill the command out with the selected project
            command.Project = projectItem
            ViewPresenter.OnProjectNavigatorTreeMenuStripItemChosen(command)
            Exit Sub
        End If

        If (TypeOf CType(sender, ToolStripMenuItem).Tag Is RemoveProjectCommand) Then
            Dim command = DirectCast(CType(sender, ToolStripMenuItem).Tag, RemoveProjectCommand)

            ' Unlike the toolbar path, the menu path checks for a missing project up front instead
            ' of relying on an exception.
            If projectItem Is Nothing Then
                MessageBox.Show("Must select a project to remove", "Project Removal: Error")
                Exit Sub
            End If
            ' A broken link is removed from the presenter's records and from the tree here,
            ' without the remove command.
            If Not projectItem.CanConnect Then
                ViewPresenter.RemoveBrokenLink(projectItem)
                Me.ProjectNavigatorTreeView.SelectedNode.Remove()
                Exit Sub
            End If

            '   fill the command out with the selected project
            command.Project = projectItem
            ViewPresenter.OnProjectNavigatorTreeMenuStripItemChosen(command)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from the list. BeginUpdate and EndUpdate sit in Try/Finally so the
    ''' tree redraws again even if an item throws partway through, such as a connection string
    ''' without a Data Source entry.
    ''' </summary>
    Friend Sub FillProjectNavigatorTreeView(list As ProjectNavigatorItemCollection)
        Me.ProjectNavigatorTreeView.BeginUpdate()
        Try
        Me.ProjectNavigatorTreeView.Nodes.Clear()
        ' These tree-wide image keys apply to every node without its own keys, so grouping nodes
        ' and ordinary projects show folder icons.
        Me.ProjectNavigatorTreeView.ImageKey = "TreeFolderClosed"
        Me.ProjectNavigatorTreeView.SelectedImageKey = "TreeFolderOpen"

        ' The root is keyed "QUARARA"; AddNewNode finds it by this key, so both must stay the
        ' same.
        Dim rootNode = Me.ProjectNavigatorTreeView.Nodes.Add("QUARARA", "QUARARA")

        '   Populate
        For Each projectItem As ProjectNavigatorItem In list
            Dim regionNode As TreeNode = Nothing
            Dim agencyNode As TreeNode = Nothing
            Dim reservationNode As TreeNode = Nothing
            Dim projectNode As TreeNode = Nothing

            ' Grouping nodes are keyed by their names and reused once they exist. For example, two
            ' items in region "North", agency "A", with reservations "R1" and "R2" give one North
            ' node, one A node beneath it, and two reservation nodes.
            If projectItem.CanConnect Then
                '   add the region node
                If Not rootNode.Nodes.ContainsKey(projectItem.RegionName) Then
                    regionNode = rootNode.Nodes.Add(projectItem.RegionName, projectItem.RegionName)
                Else
                    regionNode = rootNode.Nodes(projectItem.RegionName)
                End If

                '   add the agency node
                If Not regionNode.Nodes.ContainsKey(projectItem.AgencyName) Then
                    agencyNode = regionNode.Nodes.Add(projectItem.AgencyName, projectItem.AgencyName)
                Else
                    agencyNode = regionNode.Nodes(projectItem.AgencyName)
                End If

                '   add the reservation node
                If Not agencyNode.Nodes.ContainsKey(projectItem.ReservationName) Then
                    reservationNode = agencyNode.Nodes.Add(projectItem.ReservationName, projectItem.ReservationName)
                Else
                    reservationNode = agencyNode.Nodes(projectItem.ReservationName)
                End If

                '   add the project node
                projectNode = reservationNode.Nodes.Add(projectItem.ID, projectItem.ProjectName)
                ' A project node is keyed by ID and labelled with ProjectName. Its Tag holds the
                ' item that the click handlers cast back; grouping nodes get no Tag.
                projectNode.Tag = projectItem

                '    Set the tool tip to be the data source
                Dim dbStringBuilder = New DbConnectionStringBuilder
                ' The tooltip is the connection string's "Data Source" value, looked up through
                ' the generic builder without opening a connection.
                dbStringBuilder.ConnectionString = projectItem.DataStoreConnectionString

                Dim tooltip As String = dbStringBuilder("Data Source").ToString
                projectNode.ToolTipText = tooltip

                '   Determine if this is a CFI Project Node and set the icon
                If (projectItem.ProjectTypeID.Equals(1)) Then
                    ' Project type 1 gets its own icon; every other type keeps the folder keys set
                    ' on the tree.
                    projectNode.ImageKey = "TreeCFIProject"
                    projectNode.SelectedImageKey = "TreeCFIProject"
                End If

            Else
                '   Cannot connect to the database
                Dim defaultConnection As System.Data.Common.DbConnection = Nothing

                '   Get a connection and change the provider
                Dim factory = System.Data.Common.DbProviderFactories.GetFactory(projectItem.NetProvider)
                ' The provider's factory creates a connection only to parse the connection string
                ' into display parts; the connection is never opened.
                defaultConnection = factory.CreateConnection
                defaultConnection.ConnectionString = projectItem.DataStoreConnectionString

                '   Setup the node
                If TypeOf (factory) Is System.Data.OleDb.OleDbFactory Then
                    ' For Jet OLE DB sources only the file name is shown. For example,
                    ' "C:\data\proj.mdb" gives "proj.mdb"; a path with no backslash gives
                    ' LastIndexOf -1, so Substring(0) shows the whole string.
                    If CType(defaultConnection, OleDb.OleDbConnection).Provider.Equals(
                        "Microsoft.Jet.OLEDB.4.0") Then

                        ' get the name of the file to display, so we don't display whole path.
                        Dim fileName As String = defaultConnection.DataSource.Substring(
                            defaultConnection.DataSource.LastIndexOf("\") + 1)
                        ' Broken links go straight under the root with no region, agency or
                        ' reservation grouping.
                        projectNode = rootNode.Nodes.Insert(0, fileName)
                    Else
                        projectNode = rootNode.Nodes.Insert(0, defaultConnection.DataSource)
                    End If

                Else
                    ' For non-OLE DB factories the database name is shown instead of the data
                    ' source.
                    projectNode = rootNode.Nodes.Insert(0, defaultConnection.Database)
                End If

                projectNode.Tag = projectItem
                projectNode.ToolTipText = "Can not connect to project data source"
                projectNode.ImageKey = "TreeBrokenLink"
                projectNode.SelectedImageKey = "TreeBrokenLink"
            End If
        Next
        ' Sorting reorders every level, so the first position given to broken links by Insert(0)
        ' lasts only until this call.
        Me.ProjectNavigatorTreeView.Sort()
        ' Only the root is expanded; the rebuild drops any deeper expansion and the selection.
        rootNode.Expand()
        Finally
            Me.ProjectNavigatorTreeView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Adds one project without clearing the tree, using the same grouping, tooltip and icon rules
    ''' as the fill. It always builds a grouped project node, so it is meant for items that can
    ''' connect. The root must already exist, or rootNode is Nothing and the first lookup throws.
    ''' </summary>
    Public Sub AddNewNode(project As ProjectNavigatorItem)
        '   get the root (QUARARA) node
        Dim rootNode As TreeNode = Me.ProjectNavigatorTreeView.Nodes("QUARARA")

        Dim regionNode As TreeNode = Nothing
        Dim agencyNode As TreeNode = Nothing
        Dim reservationNode As TreeNode = Nothing
        Dim projectNode As TreeNode = Nothing

        '   add the region node
        If Not rootNode.Nodes.ContainsKey(project.RegionName) Then
            regionNode = rootNode.Nodes.Add(project.RegionName, project.RegionName)
        Else
            regionNode = rootNode.Nodes(project.RegionName)
        End If

        '   add the agency node
        If Not regionNode.Nodes.ContainsKey(project.AgencyName) Then
            agencyNode = regionNode.Nodes.Add(project.AgencyName, project.AgencyName)
        Else
            agencyNode = regionNode.Nodes(project.AgencyName)
        End If

        '   add the reservation node
        If Not agencyNode.Nodes.ContainsKey(project.ReservationName) Then
            reservationNode = agencyNode.Nodes.Add(project.ReservationName, project.ReservationName)
        Else
            reservationNode = agencyNode.Nodes(project.ReservationName)
        End If

        '   add the project node
        projectNode = reservationNode.Nodes.Add(project.ID, project.ProjectName)
        projectNode.Tag = project

        '    Set the tool tip to be the data source
        Dim dbStringBuilder = New DbConnectionStringBuilder
        ' As in the fill, the connection string must have a "Data Source" entry.
        dbStringBuilder.ConnectionString = project.DataStoreConnectionString

        Dim tooltip As String = dbStringBuilder("Data Source").ToString
        projectNode.ToolTipText = tooltip

        'icons!
        If (project.ProjectTypeID.Equals(1)) Then
            projectNode.ImageKey = "TreeCFIProject"
            projectNode.SelectedImageKey = "TreeCFIProject"
        End If

        '   Sort the tree
        Me.ProjectNavigatorTreeView.Sort()
    End Sub

    ''' <summary>
    ''' Refreshing is a full rebuild through FillProjectNavigatorTreeView, not an in-place update.
    ''' </summary>
    Public Sub RefreshTree(list As ProjectNavigatorItemCollection)
        FillProjectNavigatorTreeView(list)
    End Sub

End Class
