<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CFIProcessingView
    Inherits Global.Quarara.Core.UI.WinForms.ViewBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CFIProcessingView))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ImportASCIIToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ProcessToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PlotListSelectorPanel = New Quarara.Controls.ListSelector.ListSelectorPanel()
        Me.ProcessStepTreeView = New System.Windows.Forms.TreeView()
        Me.ProcessButton = New System.Windows.Forms.Button()
        Me.LogInfoTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBoxProcessingOptions = New System.Windows.Forms.GroupBox()
        Me.CheckBoxHarvestGrowth = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxProcessingOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportASCIIToolStripButton, Me.ToolStripSeparator1, Me.ProcessToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(500, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ImportASCIIToolStripButton
        '
        Me.ImportASCIIToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ImportASCIIToolStripButton.Image = My.Resources.Resources.ImportAsciiFile
        Me.ImportASCIIToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ImportASCIIToolStripButton.Name = "ImportASCIIToolStripButton"
        Me.ImportASCIIToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.ImportASCIIToolStripButton.Text = "ToolStripButton1"
        Me.ImportASCIIToolStripButton.ToolTipText = "Import ASCII File"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ProcessToolStripButton
        '
        Me.ProcessToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ProcessToolStripButton.Image = CType(resources.GetObject("ProcessToolStripButton.Image"), System.Drawing.Image)
        Me.ProcessToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ProcessToolStripButton.Name = "ProcessToolStripButton"
        Me.ProcessToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.ProcessToolStripButton.Text = "Process"
        Me.ProcessToolStripButton.ToolTipText = "Execute selected processes on selected plots"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.PlotListSelectorPanel)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(213, 369)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Plots to Process"
        '
        'PlotListSelectorPanel
        '
        Me.PlotListSelectorPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PlotListSelectorPanel.DisplayMember = ""
        Me.PlotListSelectorPanel.Location = New System.Drawing.Point(6, 19)
        Me.PlotListSelectorPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PlotListSelectorPanel.MinimumSize = New System.Drawing.Size(200, 150)
        Me.PlotListSelectorPanel.MoveAllLeftButtonImage = Nothing
        Me.PlotListSelectorPanel.MoveAllRightButtonImage = Nothing
        Me.PlotListSelectorPanel.MoveSelectedLeftButtonImage = Nothing
        Me.PlotListSelectorPanel.MoveSelectedRightButtonImage = Nothing
        Me.PlotListSelectorPanel.Name = "PlotListSelectorPanel"
        Me.PlotListSelectorPanel.RestoreButtonImage = Nothing
        Me.PlotListSelectorPanel.SelectedLabelText = "Selected"
        Me.PlotListSelectorPanel.Size = New System.Drawing.Size(200, 344)
        Me.PlotListSelectorPanel.SourceLabelText = "Available"
        Me.PlotListSelectorPanel.SourceListDataSource = Nothing
        Me.PlotListSelectorPanel.TabIndex = 0
        Me.PlotListSelectorPanel.UseAutoComplete = False
        Me.PlotListSelectorPanel.ValueMember = ""
        '
        'ProcessStepTreeView
        '
        Me.ProcessStepTreeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProcessStepTreeView.CheckBoxes = True
        Me.ProcessStepTreeView.Location = New System.Drawing.Point(222, 73)
        Me.ProcessStepTreeView.Name = "ProcessStepTreeView"
        Me.ProcessStepTreeView.ShowNodeToolTips = True
        Me.ProcessStepTreeView.ShowPlusMinus = False
        Me.ProcessStepTreeView.ShowRootLines = False
        Me.ProcessStepTreeView.Size = New System.Drawing.Size(275, 248)
        Me.ProcessStepTreeView.TabIndex = 2
        '
        'ProcessButton
        '
        Me.ProcessButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProcessButton.Location = New System.Drawing.Point(422, 374)
        Me.ProcessButton.Name = "ProcessButton"
        Me.ProcessButton.Size = New System.Drawing.Size(75, 23)
        Me.ProcessButton.TabIndex = 3
        Me.ProcessButton.Text = "Process"
        Me.ProcessButton.UseVisualStyleBackColor = True
        '
        'LogInfoTextBox
        '
        Me.LogInfoTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LogInfoTextBox.Location = New System.Drawing.Point(222, 327)
        Me.LogInfoTextBox.Multiline = True
        Me.LogInfoTextBox.Name = "LogInfoTextBox"
        Me.LogInfoTextBox.ReadOnly = True
        Me.LogInfoTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.LogInfoTextBox.Size = New System.Drawing.Size(275, 41)
        Me.LogInfoTextBox.TabIndex = 5
        '
        'GroupBoxProcessingOptions
        '
        Me.GroupBoxProcessingOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxProcessingOptions.Controls.Add(Me.CheckBoxHarvestGrowth)
        Me.GroupBoxProcessingOptions.Location = New System.Drawing.Point(222, 28)
        Me.GroupBoxProcessingOptions.Name = "GroupBoxProcessingOptions"
        Me.GroupBoxProcessingOptions.Size = New System.Drawing.Size(275, 39)
        Me.GroupBoxProcessingOptions.TabIndex = 6
        Me.GroupBoxProcessingOptions.TabStop = False
        Me.GroupBoxProcessingOptions.Text = "Processing Options"
        '
        'CheckBoxHarvestGrowth
        '
        Me.CheckBoxHarvestGrowth.AutoSize = True
        Me.CheckBoxHarvestGrowth.Location = New System.Drawing.Point(6, 19)
        Me.CheckBoxHarvestGrowth.Name = "CheckBoxHarvestGrowth"
        Me.CheckBoxHarvestGrowth.Size = New System.Drawing.Size(147, 17)
        Me.CheckBoxHarvestGrowth.TabIndex = 0
        Me.CheckBoxHarvestGrowth.Text = "Calculate Harvest Growth"
        Me.CheckBoxHarvestGrowth.UseVisualStyleBackColor = True
        '
        'CFIProcessingView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxProcessingOptions)
        Me.Controls.Add(Me.LogInfoTextBox)
        Me.Controls.Add(Me.ProcessButton)
        Me.Controls.Add(Me.ProcessStepTreeView)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "CFIProcessingView"
        Me.Size = New System.Drawing.Size(500, 400)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBoxProcessingOptions.ResumeLayout(False)
        Me.GroupBoxProcessingOptions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents PlotListSelectorPanel As Quarara.Controls.ListSelector.ListSelectorPanel
    Private WithEvents ProcessStepTreeView As System.Windows.Forms.TreeView
    Private WithEvents ProcessButton As System.Windows.Forms.Button
    Friend WithEvents ImportASCIIToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ProcessToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents LogInfoTextBox As System.Windows.Forms.TextBox
    Private WithEvents GroupBoxProcessingOptions As System.Windows.Forms.GroupBox
    Private WithEvents CheckBoxHarvestGrowth As System.Windows.Forms.CheckBox
End Class
