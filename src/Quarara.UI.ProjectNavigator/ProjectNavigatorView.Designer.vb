<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProjectNavigatorView
    Inherits Quarara.UI.Core.ViewBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProjectNavigatorView))
        Me.ProjectNavigatorTreeMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ModifyProjectNodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveProjectNodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectNavigatorTabControl = New System.Windows.Forms.TabControl()
        Me.ProjectTabPage = New System.Windows.Forms.TabPage()
        Me.ProjectNavigatorToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NewProjectToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.AddProjectToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.RemoveProjectToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.RefreshProjectTreeToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExpandAllToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.CollapseAllToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ProjectNavigatorTreeView = New System.Windows.Forms.TreeView()
        Me.ProjectNavigatorImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ProjectNavigatorTreeMenuStrip.SuspendLayout()
        Me.ProjectNavigatorTabControl.SuspendLayout()
        Me.ProjectTabPage.SuspendLayout()
        Me.ProjectNavigatorToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProjectNavigatorTreeMenuStrip
        '
        Me.ProjectNavigatorTreeMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ModifyProjectNodeToolStripMenuItem, Me.RemoveProjectNodeToolStripMenuItem})
        Me.ProjectNavigatorTreeMenuStrip.Name = "ProjectNavigatorTreeMenuStrip"
        Me.ProjectNavigatorTreeMenuStrip.Size = New System.Drawing.Size(183, 48)
        '
        'ModifyProjectNodeToolStripMenuItem
        '
        Me.ModifyProjectNodeToolStripMenuItem.Name = "ModifyProjectNodeToolStripMenuItem"
        Me.ModifyProjectNodeToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ModifyProjectNodeToolStripMenuItem.Text = "Modify Project Link"
        '
        'RemoveProjectNodeToolStripMenuItem
        '
        Me.RemoveProjectNodeToolStripMenuItem.Name = "RemoveProjectNodeToolStripMenuItem"
        Me.RemoveProjectNodeToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.RemoveProjectNodeToolStripMenuItem.Text = "Remove Project Link"
        '
        'ProjectNavigatorTabControl
        '
        Me.ProjectNavigatorTabControl.Controls.Add(Me.ProjectTabPage)
        Me.ProjectNavigatorTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProjectNavigatorTabControl.Location = New System.Drawing.Point(0, 0)
        Me.ProjectNavigatorTabControl.Name = "ProjectNavigatorTabControl"
        Me.ProjectNavigatorTabControl.SelectedIndex = 0
        Me.ProjectNavigatorTabControl.Size = New System.Drawing.Size(200, 200)
        Me.ProjectNavigatorTabControl.TabIndex = 1
        '
        'ProjectTabPage
        '
        Me.ProjectTabPage.Controls.Add(Me.ProjectNavigatorTreeView)
        Me.ProjectTabPage.Controls.Add(Me.ProjectNavigatorToolStrip)
        Me.ProjectTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ProjectTabPage.Name = "ProjectTabPage"
        Me.ProjectTabPage.Padding = New System.Windows.Forms.Padding(3, 3, 3, 3)
        Me.ProjectTabPage.Size = New System.Drawing.Size(192, 174)
        Me.ProjectTabPage.TabIndex = 0
        Me.ProjectTabPage.Text = "Projects"
        Me.ProjectTabPage.UseVisualStyleBackColor = True
        '
        'ProjectNavigatorToolStrip
        '
        Me.ProjectNavigatorToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ProjectNavigatorToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewProjectToolStripButton, Me.AddProjectToolStripButton, Me.RemoveProjectToolStripButton, Me.RefreshProjectTreeToolStripButton, Me.ToolStripSeparator1, Me.ExpandAllToolStripButton, Me.CollapseAllToolStripButton})
        Me.ProjectNavigatorToolStrip.Location = New System.Drawing.Point(3, 3)
        Me.ProjectNavigatorToolStrip.Name = "ProjectNavigatorToolStrip"
        Me.ProjectNavigatorToolStrip.Size = New System.Drawing.Size(186, 25)
        Me.ProjectNavigatorToolStrip.Stretch = True
        Me.ProjectNavigatorToolStrip.TabIndex = 4
        Me.ProjectNavigatorToolStrip.Text = "ToolStrip1"
        '
        'NewProjectToolStripButton
        '
        Me.NewProjectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewProjectToolStripButton.Image = CType(resources.GetObject("NewProjectToolStripButton.Image"), System.Drawing.Image)
        Me.NewProjectToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewProjectToolStripButton.Name = "NewProjectToolStripButton"
        Me.NewProjectToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.NewProjectToolStripButton.Text = "New Project"
        '
        'AddProjectToolStripButton
        '
        Me.AddProjectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddProjectToolStripButton.Image = Global.Quarara.UI.ProjectNavigator.My.Resources.Resources.addProjectItem
        Me.AddProjectToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddProjectToolStripButton.Name = "AddProjectToolStripButton"
        Me.AddProjectToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.AddProjectToolStripButton.Text = "Add Existing Project"
        '
        'RemoveProjectToolStripButton
        '
        Me.RemoveProjectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RemoveProjectToolStripButton.Image = Global.Quarara.UI.ProjectNavigator.My.Resources.Resources.deleteProjectItem
        Me.RemoveProjectToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveProjectToolStripButton.Name = "RemoveProjectToolStripButton"
        Me.RemoveProjectToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.RemoveProjectToolStripButton.Text = "Remove Project"
        '
        'RefreshProjectTreeToolStripButton
        '
        Me.RefreshProjectTreeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RefreshProjectTreeToolStripButton.Image = CType(resources.GetObject("RefreshProjectTreeToolStripButton.Image"), System.Drawing.Image)
        Me.RefreshProjectTreeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshProjectTreeToolStripButton.Name = "RefreshProjectTreeToolStripButton"
        Me.RefreshProjectTreeToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.RefreshProjectTreeToolStripButton.Text = "Refresh Project List"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ExpandAllToolStripButton
        '
        Me.ExpandAllToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExpandAllToolStripButton.Image = Global.Quarara.UI.ProjectNavigator.My.Resources.Resources.expandAllProjectItems
        Me.ExpandAllToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExpandAllToolStripButton.Name = "ExpandAllToolStripButton"
        Me.ExpandAllToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.ExpandAllToolStripButton.Text = "Expand all nodes"
        '
        'CollapseAllToolStripButton
        '
        Me.CollapseAllToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CollapseAllToolStripButton.Image = Global.Quarara.UI.ProjectNavigator.My.Resources.Resources.collapseAllProjectItems
        Me.CollapseAllToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CollapseAllToolStripButton.Name = "CollapseAllToolStripButton"
        Me.CollapseAllToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.CollapseAllToolStripButton.Text = "Collapse all nodes"
        '
        'ProjectNavigatorTreeView
        '
        Me.ProjectNavigatorTreeView.ContextMenuStrip = Me.ProjectNavigatorTreeMenuStrip
        Me.ProjectNavigatorTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProjectNavigatorTreeView.HideSelection = False
        Me.ProjectNavigatorTreeView.ImageIndex = 0
        Me.ProjectNavigatorTreeView.ImageList = Me.ProjectNavigatorImageList
        Me.ProjectNavigatorTreeView.Indent = 14
        Me.ProjectNavigatorTreeView.Location = New System.Drawing.Point(3, 28)
        Me.ProjectNavigatorTreeView.Name = "ProjectNavigatorTreeView"
        Me.ProjectNavigatorTreeView.SelectedImageIndex = 0
        Me.ProjectNavigatorTreeView.ShowNodeToolTips = True
        Me.ProjectNavigatorTreeView.Size = New System.Drawing.Size(186, 143)
        Me.ProjectNavigatorTreeView.TabIndex = 3
        '
        'ProjectNavigatorImageList
        '
        Me.ProjectNavigatorImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ProjectNavigatorImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ProjectNavigatorImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ProjectNavigatorView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ProjectNavigatorTabControl)
        Me.Name = "ProjectNavigatorView"
        Me.Size = New System.Drawing.Size(200, 200)
        Me.ProjectNavigatorTreeMenuStrip.ResumeLayout(False)
        Me.ProjectNavigatorTabControl.ResumeLayout(False)
        Me.ProjectTabPage.ResumeLayout(False)
        Me.ProjectTabPage.PerformLayout()
        Me.ProjectNavigatorToolStrip.ResumeLayout(False)
        Me.ProjectNavigatorToolStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProjectTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ModifyProjectNodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewProjectToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddProjectToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RemoveProjectToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RefreshProjectTreeToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExpandAllToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CollapseAllToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RemoveProjectNodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ProjectNavigatorTreeMenuStrip As System.Windows.Forms.ContextMenuStrip
    Private WithEvents ProjectNavigatorTabControl As System.Windows.Forms.TabControl
    Private WithEvents ProjectNavigatorToolStrip As System.Windows.Forms.ToolStrip
    Private WithEvents ProjectNavigatorTreeView As System.Windows.Forms.TreeView
    Private WithEvents ProjectNavigatorImageList As System.Windows.Forms.ImageList

End Class
