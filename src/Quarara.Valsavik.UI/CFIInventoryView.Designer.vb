<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CFIInventoryView
    Inherits Quarara.Core.UI.WinForms.ViewBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CFIInventoryView))
        Me.InventoryToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.PlotListingToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.PlotErrorCheckToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.PlotTallyToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.BlankTallyToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.PlotFDRUploadToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.PlotFDRParameterToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.PlotFDRDownloadToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.InventoryStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatisticsToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DatabaseToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.InventorySplitContainer = New System.Windows.Forms.SplitContainer()
        Me.InventoryPlotListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.InvAdditionalInfoTabControl = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.InventoryToolStrip.SuspendLayout()
        Me.InventoryStatusStrip.SuspendLayout()
        Me.InventorySplitContainer.Panel1.SuspendLayout()
        Me.InventorySplitContainer.Panel2.SuspendLayout()
        Me.InventorySplitContainer.SuspendLayout()
        Me.InvAdditionalInfoTabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'InventoryToolStrip
        '
        Me.InventoryToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.InventoryToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel2, Me.ToolStripLabel1, Me.PlotListingToolStripButton, Me.PlotErrorCheckToolStripButton, Me.ToolStripLabel3, Me.PlotTallyToolStripButton, Me.BlankTallyToolStripButton, Me.ToolStripLabel4, Me.PlotFDRUploadToolStripButton, Me.PlotFDRParameterToolStripButton, Me.PlotFDRDownloadToolStripButton})
        Me.InventoryToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.InventoryToolStrip.Name = "InventoryToolStrip"
        Me.InventoryToolStrip.Size = New System.Drawing.Size(400, 25)
        Me.InventoryToolStrip.TabIndex = 5
        Me.InventoryToolStrip.Text = "ToolStrip1"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(13, 22)
        Me.ToolStripLabel2.Text = " "
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(64, 22)
        Me.ToolStripLabel1.Text = " Reports"
        '
        'PlotListingToolStripButton
        '
        Me.PlotListingToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PlotListingToolStripButton.Image = CType(resources.GetObject("PlotListingToolStripButton.Image"), System.Drawing.Image)
        Me.PlotListingToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PlotListingToolStripButton.Name = "PlotListingToolStripButton"
        Me.PlotListingToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PlotListingToolStripButton.Text = "Plot Listing"
        Me.PlotListingToolStripButton.ToolTipText = "Generate plot listing report"
        '
        'PlotErrorCheckToolStripButton
        '
        Me.PlotErrorCheckToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PlotErrorCheckToolStripButton.Image = CType(resources.GetObject("PlotErrorCheckToolStripButton.Image"), System.Drawing.Image)
        Me.PlotErrorCheckToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PlotErrorCheckToolStripButton.Name = "PlotErrorCheckToolStripButton"
        Me.PlotErrorCheckToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PlotErrorCheckToolStripButton.Text = "Plot Error Check"
        Me.PlotErrorCheckToolStripButton.ToolTipText = "Generate plot error check report"
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(44, 22)
        Me.ToolStripLabel3.Text = " Tally"
        '
        'PlotTallyToolStripButton
        '
        Me.PlotTallyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PlotTallyToolStripButton.Image = CType(resources.GetObject("PlotTallyToolStripButton.Image"), System.Drawing.Image)
        Me.PlotTallyToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PlotTallyToolStripButton.Name = "PlotTallyToolStripButton"
        Me.PlotTallyToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PlotTallyToolStripButton.Text = "Plot Tally Sheets"
        Me.PlotTallyToolStripButton.ToolTipText = "Plot Tally Sheets"
        '
        'BlankTallyToolStripButton
        '
        Me.BlankTallyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlankTallyToolStripButton.Image = CType(resources.GetObject("BlankTallyToolStripButton.Image"), System.Drawing.Image)
        Me.BlankTallyToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BlankTallyToolStripButton.Name = "BlankTallyToolStripButton"
        Me.BlankTallyToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.BlankTallyToolStripButton.Text = "Print Blank Tally"
        Me.BlankTallyToolStripButton.ToolTipText = "Print Blank Tally Sheets"
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripLabel4.Text = " FDR"
        '
        'PlotFDRUploadToolStripButton
        '
        Me.PlotFDRUploadToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PlotFDRUploadToolStripButton.Image = CType(resources.GetObject("PlotFDRUploadToolStripButton.Image"), System.Drawing.Image)
        Me.PlotFDRUploadToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PlotFDRUploadToolStripButton.Name = "PlotFDRUploadToolStripButton"
        Me.PlotFDRUploadToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PlotFDRUploadToolStripButton.Text = "FDR Upload"
        Me.PlotFDRUploadToolStripButton.ToolTipText = "Upload completed FDR files"
        '
        'PlotFDRParameterToolStripButton
        '
        Me.PlotFDRParameterToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PlotFDRParameterToolStripButton.Image = CType(resources.GetObject("PlotFDRParameterToolStripButton.Image"), System.Drawing.Image)
        Me.PlotFDRParameterToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PlotFDRParameterToolStripButton.Name = "PlotFDRParameterToolStripButton"
        Me.PlotFDRParameterToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PlotFDRParameterToolStripButton.Text = "FDR Parameter"
        Me.PlotFDRParameterToolStripButton.ToolTipText = "Download FDR parameter files"
        '
        'PlotFDRDownloadToolStripButton
        '
        Me.PlotFDRDownloadToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PlotFDRDownloadToolStripButton.Image = CType(resources.GetObject("PlotFDRDownloadToolStripButton.Image"), System.Drawing.Image)
        Me.PlotFDRDownloadToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PlotFDRDownloadToolStripButton.Name = "PlotFDRDownloadToolStripButton"
        Me.PlotFDRDownloadToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PlotFDRDownloadToolStripButton.Text = "FDR Download"
        Me.PlotFDRDownloadToolStripButton.ToolTipText = "Generate FDR download files"
        '
        'InventoryStatusStrip
        '
        Me.InventoryStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatisticsToolStripStatusLabel, Me.DatabaseToolStripStatusLabel})
        Me.InventoryStatusStrip.Location = New System.Drawing.Point(0, 347)
        Me.InventoryStatusStrip.Name = "InventoryStatusStrip"
        Me.InventoryStatusStrip.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.InventoryStatusStrip.Size = New System.Drawing.Size(400, 22)
        Me.InventoryStatusStrip.SizingGrip = False
        Me.InventoryStatusStrip.TabIndex = 6
        Me.InventoryStatusStrip.Text = "StatusStrip1"
        '
        'StatisticsToolStripStatusLabel
        '
        Me.StatisticsToolStripStatusLabel.Name = "StatisticsToolStripStatusLabel"
        Me.StatisticsToolStripStatusLabel.Size = New System.Drawing.Size(0, 17)
        Me.StatisticsToolStripStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DatabaseToolStripStatusLabel
        '
        Me.DatabaseToolStripStatusLabel.Name = "DatabaseToolStripStatusLabel"
        Me.DatabaseToolStripStatusLabel.Size = New System.Drawing.Size(380, 17)
        Me.DatabaseToolStripStatusLabel.Spring = True
        Me.DatabaseToolStripStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InventorySplitContainer
        '
        Me.InventorySplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InventorySplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.InventorySplitContainer.Location = New System.Drawing.Point(0, 25)
        Me.InventorySplitContainer.Margin = New System.Windows.Forms.Padding(4)
        Me.InventorySplitContainer.Name = "InventorySplitContainer"
        Me.InventorySplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'InventorySplitContainer.Panel1
        '
        Me.InventorySplitContainer.Panel1.Controls.Add(Me.InventoryPlotListView)
        '
        'InventorySplitContainer.Panel2
        '
        Me.InventorySplitContainer.Panel2.Controls.Add(Me.InvAdditionalInfoTabControl)
        Me.InventorySplitContainer.Size = New System.Drawing.Size(400, 322)
        Me.InventorySplitContainer.SplitterDistance = 187
        Me.InventorySplitContainer.SplitterWidth = 5
        Me.InventorySplitContainer.TabIndex = 8
        '
        'InventoryPlotListView
        '
        Me.InventoryPlotListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.InventoryPlotListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InventoryPlotListView.FullRowSelect = True
        Me.InventoryPlotListView.GridLines = True
        Me.InventoryPlotListView.HideSelection = False
        Me.InventoryPlotListView.Location = New System.Drawing.Point(0, 0)
        Me.InventoryPlotListView.Margin = New System.Windows.Forms.Padding(4)
        Me.InventoryPlotListView.Name = "InventoryPlotListView"
        Me.InventoryPlotListView.Size = New System.Drawing.Size(400, 187)
        Me.InventoryPlotListView.TabIndex = 0
        Me.InventoryPlotListView.UseCompatibleStateImageBehavior = False
        Me.InventoryPlotListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Plot Number"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Plot Type"
        '
        'InvAdditionalInfoTabControl
        '
        Me.InvAdditionalInfoTabControl.Controls.Add(Me.TabPage3)
        Me.InvAdditionalInfoTabControl.Controls.Add(Me.TabPage4)
        Me.InvAdditionalInfoTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InvAdditionalInfoTabControl.Location = New System.Drawing.Point(0, 0)
        Me.InvAdditionalInfoTabControl.Margin = New System.Windows.Forms.Padding(4)
        Me.InvAdditionalInfoTabControl.Name = "InvAdditionalInfoTabControl"
        Me.InvAdditionalInfoTabControl.SelectedIndex = 0
        Me.InvAdditionalInfoTabControl.Size = New System.Drawing.Size(400, 130)
        Me.InvAdditionalInfoTabControl.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Size = New System.Drawing.Size(392, 101)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 25)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage4.Size = New System.Drawing.Size(392, 100)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'CFIInventoryView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.InventorySplitContainer)
        Me.Controls.Add(Me.InventoryStatusStrip)
        Me.Controls.Add(Me.InventoryToolStrip)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "CFIInventoryView"
        Me.Size = New System.Drawing.Size(400, 369)
        Me.InventoryToolStrip.ResumeLayout(False)
        Me.InventoryToolStrip.PerformLayout()
        Me.InventoryStatusStrip.ResumeLayout(False)
        Me.InventoryStatusStrip.PerformLayout()
        Me.InventorySplitContainer.Panel1.ResumeLayout(False)
        Me.InventorySplitContainer.Panel2.ResumeLayout(False)
        Me.InventorySplitContainer.ResumeLayout(False)
        Me.InvAdditionalInfoTabControl.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents InventoryPlotListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage

    Private WithEvents InventoryToolStrip As System.Windows.Forms.ToolStrip
    Private WithEvents InventoryStatusStrip As System.Windows.Forms.StatusStrip
    Private WithEvents StatisticsToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents DatabaseToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents InventorySplitContainer As System.Windows.Forms.SplitContainer
    Private WithEvents InvAdditionalInfoTabControl As System.Windows.Forms.TabControl
    Friend WithEvents PlotListingToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PlotErrorCheckToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PlotFDRDownloadToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PlotFDRUploadToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PlotFDRParameterToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents BlankTallyToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents PlotTallyToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel

End Class
