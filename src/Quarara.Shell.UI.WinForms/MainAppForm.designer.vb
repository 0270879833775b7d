<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainAppForm
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainAppForm))
        Me.MainAppMenuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileAppExitMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsHideSummaryMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsHideTaskInfoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.HideSummaryToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.HideTaskInfoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.HelpToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainStatusStripLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MainStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.MainUserStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MainSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.LeftSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.NavigationWorkSpace = New Quarara.Core.UI.WinForms.WorkspaceBase()
        Me.MainSummaryWorkSpace = New Quarara.Core.UI.WinForms.WorkspaceBase()
        Me.RightSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.MainApplicationWorkspace = New Quarara.Core.UI.WinForms.WorkspaceBase()
        Me.MainTaskWorkSpace = New Quarara.Core.UI.WinForms.WorkspaceBase()
        Me.MainAppMenuStrip.SuspendLayout()
        Me.MainToolStrip.SuspendLayout()
        Me.MainStatusStrip.SuspendLayout()
        CType(Me.MainSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainSplitContainer.Panel1.SuspendLayout()
        Me.MainSplitContainer.Panel2.SuspendLayout()
        Me.MainSplitContainer.SuspendLayout()
        CType(Me.LeftSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LeftSplitContainer.Panel1.SuspendLayout()
        Me.LeftSplitContainer.Panel2.SuspendLayout()
        Me.LeftSplitContainer.SuspendLayout()
        CType(Me.RightSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RightSplitContainer.Panel1.SuspendLayout()
        Me.RightSplitContainer.Panel2.SuspendLayout()
        Me.RightSplitContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainAppMenuStrip
        '
        Me.MainAppMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ReportsToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MainAppMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainAppMenuStrip.Name = "MainAppMenuStrip"
        Me.MainAppMenuStrip.Size = New System.Drawing.Size(1008, 24)
        Me.MainAppMenuStrip.TabIndex = 0
        Me.MainAppMenuStrip.Text = "MenuStrip"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileAppExitMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'FileAppExitMenuItem
        '
        Me.FileAppExitMenuItem.Name = "FileAppExitMenuItem"
        Me.FileAppExitMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.FileAppExitMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.FileAppExitMenuItem.Text = "E&xit"
        '
        'ReportsToolStripMenuItem
        '
        Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
        Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.ReportsToolStripMenuItem.Text = "&Reports"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolsHideSummaryMenuItem, Me.ToolsHideTaskInfoMenuItem, Me.ToolStripSeparator2})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'ToolsHideSummaryMenuItem
        '
        Me.ToolsHideSummaryMenuItem.Name = "ToolsHideSummaryMenuItem"
        Me.ToolsHideSummaryMenuItem.Size = New System.Drawing.Size(233, 22)
        Me.ToolsHideSummaryMenuItem.Text = "ToolsHideSummaryMenuItem"
        '
        'ToolsHideTaskInfoMenuItem
        '
        Me.ToolsHideTaskInfoMenuItem.Name = "ToolsHideTaskInfoMenuItem"
        Me.ToolsHideTaskInfoMenuItem.Size = New System.Drawing.Size(233, 22)
        Me.ToolsHideTaskInfoMenuItem.Text = "ToolsHideTaskInfoMenuItem"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(230, 6)
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'MainToolStrip
        '
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HideSummaryToolStripButton, Me.HideTaskInfoToolStripButton, Me.toolStripSeparator1, Me.HelpToolStripButton})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 24)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(1008, 25)
        Me.MainToolStrip.TabIndex = 1
        Me.MainToolStrip.Text = "ToolStrip"
        '
        'HideSummaryToolStripButton
        '
        Me.HideSummaryToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HideSummaryToolStripButton.Image = CType(resources.GetObject("HideSummaryToolStripButton.Image"), System.Drawing.Image)
        Me.HideSummaryToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HideSummaryToolStripButton.Name = "HideSummaryToolStripButton"
        Me.HideSummaryToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.HideSummaryToolStripButton.Text = "HideSummaryToolStripButton"
        '
        'HideTaskInfoToolStripButton
        '
        Me.HideTaskInfoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HideTaskInfoToolStripButton.Image = CType(resources.GetObject("HideTaskInfoToolStripButton.Image"), System.Drawing.Image)
        Me.HideTaskInfoToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HideTaskInfoToolStripButton.Name = "HideTaskInfoToolStripButton"
        Me.HideTaskInfoToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.HideTaskInfoToolStripButton.Text = "HideTaskInfoToolStripButton"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'HelpToolStripButton
        '
        Me.HelpToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpToolStripButton.Image = CType(resources.GetObject("HelpToolStripButton.Image"), System.Drawing.Image)
        Me.HelpToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpToolStripButton.Name = "HelpToolStripButton"
        Me.HelpToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.HelpToolStripButton.Text = "He&lp"
        '
        'MainStatusStripLabel
        '
        Me.MainStatusStripLabel.Name = "MainStatusStripLabel"
        Me.MainStatusStripLabel.Size = New System.Drawing.Size(843, 20)
        Me.MainStatusStripLabel.Spring = True
        Me.MainStatusStripLabel.Text = "Status"
        Me.MainStatusStripLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MainStatusStrip
        '
        Me.MainStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MainStatusStripLabel, Me.MainUserStatusLabel})
        Me.MainStatusStrip.Location = New System.Drawing.Point(0, 707)
        Me.MainStatusStrip.Name = "MainStatusStrip"
        Me.MainStatusStrip.Size = New System.Drawing.Size(1008, 25)
        Me.MainStatusStrip.TabIndex = 3
        Me.MainStatusStrip.Text = "StatusStrip"
        '
        'MainUserStatusLabel
        '
        Me.MainUserStatusLabel.AutoSize = False
        Me.MainUserStatusLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.MainUserStatusLabel.Name = "MainUserStatusLabel"
        Me.MainUserStatusLabel.Size = New System.Drawing.Size(150, 20)
        Me.MainUserStatusLabel.Text = "AppUser"
        '
        'MainSplitContainer
        '
        Me.MainSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.MainSplitContainer.Location = New System.Drawing.Point(0, 49)
        Me.MainSplitContainer.Name = "MainSplitContainer"
        '
        'MainSplitContainer.Panel1
        '
        Me.MainSplitContainer.Panel1.Controls.Add(Me.LeftSplitContainer)
        '
        'MainSplitContainer.Panel2
        '
        Me.MainSplitContainer.Panel2.Controls.Add(Me.RightSplitContainer)
        Me.MainSplitContainer.Size = New System.Drawing.Size(1008, 658)
        Me.MainSplitContainer.SplitterDistance = 200
        Me.MainSplitContainer.TabIndex = 8
        '
        'LeftSplitContainer
        '
        Me.LeftSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeftSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.LeftSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.LeftSplitContainer.Name = "LeftSplitContainer"
        Me.LeftSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'LeftSplitContainer.Panel1
        '
        Me.LeftSplitContainer.Panel1.Controls.Add(Me.NavigationWorkSpace)
        '
        'LeftSplitContainer.Panel2
        '
        Me.LeftSplitContainer.Panel2.Controls.Add(Me.MainSummaryWorkSpace)
        Me.LeftSplitContainer.Size = New System.Drawing.Size(200, 658)
        Me.LeftSplitContainer.SplitterDistance = 389
        Me.LeftSplitContainer.TabIndex = 0
        '
        'NavigationWorkSpace
        '
        Me.NavigationWorkSpace.AutoSize = True
        Me.NavigationWorkSpace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavigationWorkSpace.Location = New System.Drawing.Point(0, 0)
        Me.NavigationWorkSpace.Name = "NavigationWorkSpace"
        Me.NavigationWorkSpace.Size = New System.Drawing.Size(200, 389)
        Me.NavigationWorkSpace.TabIndex = 3
        '
        'MainSummaryWorkSpace
        '
        Me.MainSummaryWorkSpace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainSummaryWorkSpace.Location = New System.Drawing.Point(0, 0)
        Me.MainSummaryWorkSpace.Name = "MainSummaryWorkSpace"
        Me.MainSummaryWorkSpace.Size = New System.Drawing.Size(200, 265)
        Me.MainSummaryWorkSpace.TabIndex = 5
        '
        'RightSplitContainer
        '
        Me.RightSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RightSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.RightSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.RightSplitContainer.Name = "RightSplitContainer"
        '
        'RightSplitContainer.Panel1
        '
        Me.RightSplitContainer.Panel1.Controls.Add(Me.MainApplicationWorkspace)
        '
        'RightSplitContainer.Panel2
        '
        Me.RightSplitContainer.Panel2.Controls.Add(Me.MainTaskWorkSpace)
        Me.RightSplitContainer.Size = New System.Drawing.Size(804, 658)
        Me.RightSplitContainer.SplitterDistance = 570
        Me.RightSplitContainer.TabIndex = 0
        '
        'MainApplicationWorkspace
        '
        Me.MainApplicationWorkspace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.MainApplicationWorkspace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainApplicationWorkspace.Location = New System.Drawing.Point(0, 0)
        Me.MainApplicationWorkspace.Name = "MainApplicationWorkspace"
        Me.MainApplicationWorkspace.Size = New System.Drawing.Size(570, 658)
        Me.MainApplicationWorkspace.TabIndex = 6
        '
        'MainTaskWorkSpace
        '
        Me.MainTaskWorkSpace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTaskWorkSpace.Location = New System.Drawing.Point(0, 0)
        Me.MainTaskWorkSpace.Name = "MainTaskWorkSpace"
        Me.MainTaskWorkSpace.Size = New System.Drawing.Size(230, 658)
        Me.MainTaskWorkSpace.TabIndex = 0
        '
        'MainAppForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 732)
        Me.Controls.Add(Me.MainSplitContainer)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Controls.Add(Me.MainAppMenuStrip)
        Me.Controls.Add(Me.MainStatusStrip)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MainAppMenuStrip
        Me.MinimumSize = New System.Drawing.Size(699, 573)
        Me.Name = "MainAppForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MainAppForm"
        Me.MainAppMenuStrip.ResumeLayout(False)
        Me.MainAppMenuStrip.PerformLayout()
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.MainStatusStrip.ResumeLayout(False)
        Me.MainStatusStrip.PerformLayout()
        Me.MainSplitContainer.Panel1.ResumeLayout(False)
        Me.MainSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.MainSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainSplitContainer.ResumeLayout(False)
        Me.LeftSplitContainer.Panel1.ResumeLayout(False)
        Me.LeftSplitContainer.Panel1.PerformLayout()
        Me.LeftSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.LeftSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LeftSplitContainer.ResumeLayout(False)
        Me.RightSplitContainer.Panel1.ResumeLayout(False)
        Me.RightSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.RightSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RightSplitContainer.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Private WithEvents MainAppMenuStrip As System.Windows.Forms.MenuStrip
    Private WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Private WithEvents MainStatusStrip As System.Windows.Forms.StatusStrip
    Private WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents NavigationWorkSpace As Quarara.Core.UI.WinForms.WorkspaceBase
    Private WithEvents MainApplicationWorkspace As Quarara.Core.UI.WinForms.WorkspaceBase
    Private WithEvents MainTaskWorkSpace As Quarara.Core.UI.WinForms.WorkspaceBase
    Private WithEvents MainStatusStripLabel As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents MainUserStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents FileAppExitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsHideSummaryMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainSummaryWorkSpace As Quarara.Core.UI.WinForms.WorkspaceBase
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents LeftSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents RightSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolsHideTaskInfoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents HelpToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents HideSummaryToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents HideTaskInfoToolStripButton As System.Windows.Forms.ToolStripButton
End Class
