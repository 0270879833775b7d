<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CFIAnalysisView
    Inherits Quarara.Core.UI.WinForms.ViewBase

    '''<summary>
    '''Required designer variable.
    '''</summary>
    Private components As System.ComponentModel.IContainer

    '''<summary>
    '''Clean up any resources being used.
    '''</summary>
    '''<param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CFIAnalysisView))
        Me.AnalysisToolStrip = New System.Windows.Forms.ToolStrip()
        Me.AddRunToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.EditRunToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DeleteToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.RunFTNToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.CopyAnalysisRunToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.AnalysisStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatisticsToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DatabaseToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.AnalysisSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.AnalysisRunListView = New System.Windows.Forms.ListView()
        Me.TitleColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DescriptionColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.NotesColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RunAdditionalInfoTabControl = New System.Windows.Forms.TabControl()
        Me.RunAdditionalDocuments = New System.Windows.Forms.TabPage()
        Me.RunDocumentsListView = New System.Windows.Forms.ListView()
        Me.PrintFiles = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RunDocumentsToolStrip = New System.Windows.Forms.ToolStrip()
        Me.AnalysisToolStrip.SuspendLayout()
        Me.AnalysisStatusStrip.SuspendLayout()
        CType(Me.AnalysisSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AnalysisSplitContainer.Panel1.SuspendLayout()
        Me.AnalysisSplitContainer.Panel2.SuspendLayout()
        Me.AnalysisSplitContainer.SuspendLayout()
        Me.RunAdditionalInfoTabControl.SuspendLayout()
        Me.RunAdditionalDocuments.SuspendLayout()
        Me.SuspendLayout()
        '
        'AnalysisToolStrip
        '
        Me.AnalysisToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.AnalysisToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddRunToolStripButton, Me.EditRunToolStripButton, Me.DeleteToolStripButton, Me.RunFTNToolStripButton, Me.CopyAnalysisRunToolStripButton})
        Me.AnalysisToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.AnalysisToolStrip.Name = "AnalysisToolStrip"
        Me.AnalysisToolStrip.Size = New System.Drawing.Size(300, 25)
        Me.AnalysisToolStrip.TabIndex = 6
        Me.AnalysisToolStrip.Text = "ToolStrip1"
        '
        'AddRunToolStripButton
        '
        Me.AddRunToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddRunToolStripButton.Image = My.Resources.Resources.AddNewAnalysisRun
        Me.AddRunToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddRunToolStripButton.Name = "AddRunToolStripButton"
        Me.AddRunToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.AddRunToolStripButton.Text = "Add Analysis Run"
        Me.AddRunToolStripButton.ToolTipText = "Add new analysis run"
        '
        'EditRunToolStripButton
        '
        Me.EditRunToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.EditRunToolStripButton.Image = My.Resources.Resources.EditAnalysisRun
        Me.EditRunToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EditRunToolStripButton.Name = "EditRunToolStripButton"
        Me.EditRunToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.EditRunToolStripButton.Text = "Edit Analysis Run"
        Me.EditRunToolStripButton.ToolTipText = "Edit selected analysis run"
        '
        'DeleteToolStripButton
        '
        Me.DeleteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DeleteToolStripButton.Image = My.Resources.Resources.DeleteAnalysisRun
        Me.DeleteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeleteToolStripButton.Name = "DeleteToolStripButton"
        Me.DeleteToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.DeleteToolStripButton.Text = "Delete Analysis Runs"
        Me.DeleteToolStripButton.ToolTipText = "Delete selected analysis runs"
        '
        'RunFTNToolStripButton
        '
        Me.RunFTNToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RunFTNToolStripButton.Image = CType(resources.GetObject("RunFTNToolStripButton.Image"), System.Drawing.Image)
        Me.RunFTNToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RunFTNToolStripButton.Name = "RunFTNToolStripButton"
        Me.RunFTNToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.RunFTNToolStripButton.Text = "Launch NWRO"
        Me.RunFTNToolStripButton.ToolTipText = "Launch New CFI analysis processor"
        '
        'CopyAnalysisRunToolStripButton
        '
        Me.CopyAnalysisRunToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CopyAnalysisRunToolStripButton.Image = CType(resources.GetObject("CopyAnalysisRunToolStripButton.Image"), System.Drawing.Image)
        Me.CopyAnalysisRunToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyAnalysisRunToolStripButton.Name = "CopyAnalysisRunToolStripButton"
        Me.CopyAnalysisRunToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.CopyAnalysisRunToolStripButton.Text = "Copy Analysis Run"
        Me.CopyAnalysisRunToolStripButton.ToolTipText = "Copy Analysis Run"
        '
        'AnalysisStatusStrip
        '
        Me.AnalysisStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatisticsToolStripStatusLabel, Me.DatabaseToolStripStatusLabel})
        Me.AnalysisStatusStrip.Location = New System.Drawing.Point(0, 278)
        Me.AnalysisStatusStrip.Name = "AnalysisStatusStrip"
        Me.AnalysisStatusStrip.Size = New System.Drawing.Size(300, 22)
        Me.AnalysisStatusStrip.SizingGrip = False
        Me.AnalysisStatusStrip.TabIndex = 7
        Me.AnalysisStatusStrip.Text = "StatusStrip1"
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
        Me.DatabaseToolStripStatusLabel.Size = New System.Drawing.Size(285, 17)
        Me.DatabaseToolStripStatusLabel.Spring = True
        Me.DatabaseToolStripStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AnalysisSplitContainer
        '
        Me.AnalysisSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AnalysisSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.AnalysisSplitContainer.Location = New System.Drawing.Point(0, 25)
        Me.AnalysisSplitContainer.Name = "AnalysisSplitContainer"
        Me.AnalysisSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'AnalysisSplitContainer.Panel1
        '
        Me.AnalysisSplitContainer.Panel1.Controls.Add(Me.AnalysisRunListView)
        '
        'AnalysisSplitContainer.Panel2
        '
        Me.AnalysisSplitContainer.Panel2.Controls.Add(Me.RunAdditionalInfoTabControl)
        Me.AnalysisSplitContainer.Size = New System.Drawing.Size(300, 253)
        Me.AnalysisSplitContainer.SplitterDistance = 25
        Me.AnalysisSplitContainer.TabIndex = 9
        '
        'AnalysisRunListView
        '
        Me.AnalysisRunListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.TitleColumnHeader, Me.DescriptionColumnHeader, Me.NotesColumnHeader})
        Me.AnalysisRunListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AnalysisRunListView.FullRowSelect = True
        Me.AnalysisRunListView.GridLines = True
        Me.AnalysisRunListView.HideSelection = False
        Me.AnalysisRunListView.Location = New System.Drawing.Point(0, 0)
        Me.AnalysisRunListView.Name = "AnalysisRunListView"
        Me.AnalysisRunListView.Size = New System.Drawing.Size(300, 25)
        Me.AnalysisRunListView.TabIndex = 0
        Me.AnalysisRunListView.UseCompatibleStateImageBehavior = False
        Me.AnalysisRunListView.View = System.Windows.Forms.View.Details
        '
        'TitleColumnHeader
        '
        Me.TitleColumnHeader.Text = "Title"
        Me.TitleColumnHeader.Width = 80
        '
        'DescriptionColumnHeader
        '
        Me.DescriptionColumnHeader.Text = "Description"
        Me.DescriptionColumnHeader.Width = 115
        '
        'NotesColumnHeader
        '
        Me.NotesColumnHeader.Text = "Notes"
        Me.NotesColumnHeader.Width = 175
        '
        'RunAdditionalInfoTabControl
        '
        Me.RunAdditionalInfoTabControl.Controls.Add(Me.RunAdditionalDocuments)
        Me.RunAdditionalInfoTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RunAdditionalInfoTabControl.Location = New System.Drawing.Point(0, 0)
        Me.RunAdditionalInfoTabControl.Name = "RunAdditionalInfoTabControl"
        Me.RunAdditionalInfoTabControl.SelectedIndex = 0
        Me.RunAdditionalInfoTabControl.Size = New System.Drawing.Size(300, 224)
        Me.RunAdditionalInfoTabControl.TabIndex = 0
        '
        'RunAdditionalDocuments
        '
        Me.RunAdditionalDocuments.Controls.Add(Me.RunDocumentsListView)
        Me.RunAdditionalDocuments.Controls.Add(Me.RunDocumentsToolStrip)
        Me.RunAdditionalDocuments.Location = New System.Drawing.Point(4, 22)
        Me.RunAdditionalDocuments.Name = "RunAdditionalDocuments"
        Me.RunAdditionalDocuments.Padding = New System.Windows.Forms.Padding(3)
        Me.RunAdditionalDocuments.Size = New System.Drawing.Size(292, 198)
        Me.RunAdditionalDocuments.TabIndex = 0
        Me.RunAdditionalDocuments.Text = "Documents"
        Me.RunAdditionalDocuments.UseVisualStyleBackColor = True
        '
        'RunDocumentsListView
        '
        Me.RunDocumentsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.PrintFiles})
        Me.RunDocumentsListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RunDocumentsListView.FullRowSelect = True
        Me.RunDocumentsListView.GridLines = True
        Me.RunDocumentsListView.Location = New System.Drawing.Point(3, 28)
        Me.RunDocumentsListView.Margin = New System.Windows.Forms.Padding(2)
        Me.RunDocumentsListView.Name = "RunDocumentsListView"
        Me.RunDocumentsListView.Size = New System.Drawing.Size(286, 167)
        Me.RunDocumentsListView.TabIndex = 1
        Me.RunDocumentsListView.UseCompatibleStateImageBehavior = False
        Me.RunDocumentsListView.View = System.Windows.Forms.View.Details
        '
        'PrintFiles
        '
        Me.PrintFiles.Text = "Print Files"
        Me.PrintFiles.Width = 700
        '
        'RunDocumentsToolStrip
        '
        Me.RunDocumentsToolStrip.Location = New System.Drawing.Point(3, 3)
        Me.RunDocumentsToolStrip.Name = "RunDocumentsToolStrip"
        Me.RunDocumentsToolStrip.Size = New System.Drawing.Size(286, 25)
        Me.RunDocumentsToolStrip.TabIndex = 0
        Me.RunDocumentsToolStrip.Text = "RunDocumentsToolStrip"
        '
        'CFIAnalysisView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AnalysisSplitContainer)
        Me.Controls.Add(Me.AnalysisStatusStrip)
        Me.Controls.Add(Me.AnalysisToolStrip)
        Me.Name = "CFIAnalysisView"
        Me.Size = New System.Drawing.Size(300, 300)
        Me.AnalysisToolStrip.ResumeLayout(False)
        Me.AnalysisToolStrip.PerformLayout()
        Me.AnalysisStatusStrip.ResumeLayout(False)
        Me.AnalysisStatusStrip.PerformLayout()
        Me.AnalysisSplitContainer.Panel1.ResumeLayout(False)
        Me.AnalysisSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.AnalysisSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AnalysisSplitContainer.ResumeLayout(False)
        Me.RunAdditionalInfoTabControl.ResumeLayout(False)
        Me.RunAdditionalDocuments.ResumeLayout(False)
        Me.RunAdditionalDocuments.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents AnalysisToolStrip As System.Windows.Forms.ToolStrip
    Private WithEvents AnalysisStatusStrip As System.Windows.Forms.StatusStrip
    Private WithEvents StatisticsToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents DatabaseToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents AnalysisSplitContainer As System.Windows.Forms.SplitContainer
    Private WithEvents AnalysisRunListView As System.Windows.Forms.ListView
    Friend WithEvents TitleColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents DescriptionColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents NotesColumnHeader As System.Windows.Forms.ColumnHeader
    Private WithEvents RunAdditionalInfoTabControl As System.Windows.Forms.TabControl
    Friend WithEvents RunAdditionalDocuments As System.Windows.Forms.TabPage
    Private WithEvents AddRunToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents EditRunToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DeleteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RunFTNToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RunDocumentsListView As System.Windows.Forms.ListView
    Friend WithEvents RunDocumentsToolStrip As ToolStrip
    Friend WithEvents PrintFiles As ColumnHeader
    Friend WithEvents CopyAnalysisRunToolStripButton As ToolStripButton
End Class
