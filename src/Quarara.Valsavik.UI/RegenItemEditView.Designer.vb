<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegenItemEditView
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
        Me.PlotNumberValueLabel = New System.Windows.Forms.Label()
        Me.PlotNumberLabel = New System.Windows.Forms.Label()
        Me.picButtons = New System.Windows.Forms.Panel()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelEntryButton = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ElementValueSectionPanel = New System.Windows.Forms.Panel()
        Me.ElementValueScrollPanel = New System.Windows.Forms.Panel()
        Me.ElementValueContainerPanel = New System.Windows.Forms.Panel()
        Me.ElementItemNameSectionPanel = New System.Windows.Forms.Panel()
        Me.ElementItemNameContainerPanel = New System.Windows.Forms.Panel()
        Me.picButtons.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.ElementValueSectionPanel.SuspendLayout()
        Me.ElementValueScrollPanel.SuspendLayout()
        Me.ElementItemNameSectionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PlotNumberValueLabel
        '
        Me.PlotNumberValueLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PlotNumberValueLabel.Location = New System.Drawing.Point(12, 18)
        Me.PlotNumberValueLabel.Name = "PlotNumberValueLabel"
        Me.PlotNumberValueLabel.Size = New System.Drawing.Size(100, 20)
        Me.PlotNumberValueLabel.TabIndex = 53
        '
        'PlotNumberLabel
        '
        Me.PlotNumberLabel.AutoSize = True
        Me.PlotNumberLabel.Location = New System.Drawing.Point(9, 2)
        Me.PlotNumberLabel.Name = "PlotNumberLabel"
        Me.PlotNumberLabel.Size = New System.Drawing.Size(65, 13)
        Me.PlotNumberLabel.TabIndex = 52
        Me.PlotNumberLabel.Text = "Plot Number"
        '
        'picButtons
        '
        Me.picButtons.BackColor = System.Drawing.Color.Transparent
        Me.picButtons.Controls.Add(Me.OKButton)
        Me.picButtons.Controls.Add(Me.CancelEntryButton)
        Me.picButtons.Controls.Add(Me.ApplyButton)
        Me.picButtons.Cursor = System.Windows.Forms.Cursors.Default
        Me.picButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picButtons.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picButtons.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picButtons.Location = New System.Drawing.Point(0, 229)
        Me.picButtons.Name = "picButtons"
        Me.picButtons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picButtons.Size = New System.Drawing.Size(362, 30)
        Me.picButtons.TabIndex = 51
        Me.picButtons.TabStop = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKButton.Location = New System.Drawing.Point(119, 3)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OKButton.Size = New System.Drawing.Size(73, 23)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "&OK"
        Me.OKButton.UseVisualStyleBackColor = False
        '
        'CancelEntryButton
        '
        Me.CancelEntryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelEntryButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancelEntryButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelEntryButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelEntryButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelEntryButton.Location = New System.Drawing.Point(198, 3)
        Me.CancelEntryButton.Name = "CancelEntryButton"
        Me.CancelEntryButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelEntryButton.Size = New System.Drawing.Size(73, 23)
        Me.CancelEntryButton.TabIndex = 1
        Me.CancelEntryButton.Text = "&Cancel"
        Me.CancelEntryButton.UseVisualStyleBackColor = False
        '
        'ApplyButton
        '
        Me.ApplyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplyButton.BackColor = System.Drawing.SystemColors.Control
        Me.ApplyButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ApplyButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplyButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ApplyButton.Location = New System.Drawing.Point(277, 3)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ApplyButton.Size = New System.Drawing.Size(73, 23)
        Me.ApplyButton.TabIndex = 2
        Me.ApplyButton.Text = "&Apply"
        Me.ApplyButton.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ElementValueSectionPanel)
        Me.GroupBox1.Controls.Add(Me.ElementItemNameSectionPanel)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 41)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(338, 180)
        Me.GroupBox1.TabIndex = 50
        Me.GroupBox1.TabStop = False
        '
        'ElementValueSectionPanel
        '
        Me.ElementValueSectionPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ElementValueSectionPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ElementValueSectionPanel.Controls.Add(Me.ElementValueScrollPanel)
        Me.ElementValueSectionPanel.Location = New System.Drawing.Point(167, 19)
        Me.ElementValueSectionPanel.Name = "ElementValueSectionPanel"
        Me.ElementValueSectionPanel.Size = New System.Drawing.Size(165, 155)
        Me.ElementValueSectionPanel.TabIndex = 45
        '
        'ElementValueScrollPanel
        '
        Me.ElementValueScrollPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ElementValueScrollPanel.AutoScroll = True
        Me.ElementValueScrollPanel.Controls.Add(Me.ElementValueContainerPanel)
        Me.ElementValueScrollPanel.Location = New System.Drawing.Point(0, 0)
        Me.ElementValueScrollPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.ElementValueScrollPanel.Name = "ElementValueScrollPanel"
        Me.ElementValueScrollPanel.Size = New System.Drawing.Size(161, 151)
        Me.ElementValueScrollPanel.TabIndex = 2
        '
        'ElementValueContainerPanel
        '
        Me.ElementValueContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ElementValueContainerPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.ElementValueContainerPanel.Name = "ElementValueContainerPanel"
        Me.ElementValueContainerPanel.Size = New System.Drawing.Size(88, 59)
        Me.ElementValueContainerPanel.TabIndex = 0
        '
        'ElementItemNameSectionPanel
        '
        Me.ElementItemNameSectionPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ElementItemNameSectionPanel.Controls.Add(Me.ElementItemNameContainerPanel)
        Me.ElementItemNameSectionPanel.Location = New System.Drawing.Point(6, 19)
        Me.ElementItemNameSectionPanel.Name = "ElementItemNameSectionPanel"
        Me.ElementItemNameSectionPanel.Size = New System.Drawing.Size(155, 155)
        Me.ElementItemNameSectionPanel.TabIndex = 44
        '
        'ElementItemNameContainerPanel
        '
        Me.ElementItemNameContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ElementItemNameContainerPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.ElementItemNameContainerPanel.Name = "ElementItemNameContainerPanel"
        Me.ElementItemNameContainerPanel.Size = New System.Drawing.Size(155, 50)
        Me.ElementItemNameContainerPanel.TabIndex = 0
        '
        'RegenItemEditView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PlotNumberValueLabel)
        Me.Controls.Add(Me.PlotNumberLabel)
        Me.Controls.Add(Me.picButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "RegenItemEditView"
        Me.Size = New System.Drawing.Size(362, 259)
        Me.picButtons.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ElementValueSectionPanel.ResumeLayout(False)
        Me.ElementValueScrollPanel.ResumeLayout(False)
        Me.ElementItemNameSectionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PlotNumberValueLabel As Label
    Friend WithEvents PlotNumberLabel As Label
    Public WithEvents picButtons As Panel
    Public WithEvents OKButton As Button
    Public WithEvents CancelEntryButton As Button
    Public WithEvents ApplyButton As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ElementValueSectionPanel As Panel
    Friend WithEvents ElementValueScrollPanel As Panel
    Friend WithEvents ElementValueContainerPanel As Panel
    Friend WithEvents ElementItemNameSectionPanel As Panel
    Friend WithEvents ElementItemNameContainerPanel As Panel
End Class
