<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FuelsEditView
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
        Me.components = New System.ComponentModel.Container()
        Dim SpeciesCodeLabel As System.Windows.Forms.Label
        Dim TreeNumberLabel As System.Windows.Forms.Label
        Me.MeasurementsPanel = New System.Windows.Forms.Panel()
        Me.SpeciesCodeTextBox = New System.Windows.Forms.TextBox()
        Me.FuelsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.OKButton = New System.Windows.Forms.Button()
        Me.picButtons = New System.Windows.Forms.Panel()
        Me.CancelEntryButton = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.SpeciesNameLabel1 = New System.Windows.Forms.Label()
        Me.TreeNumberTextBox = New System.Windows.Forms.TextBox()
        SpeciesCodeLabel = New System.Windows.Forms.Label()
        TreeNumberLabel = New System.Windows.Forms.Label()
        CType(Me.FuelsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'SpeciesCodeLabel
        '
        SpeciesCodeLabel.AutoSize = True
        SpeciesCodeLabel.Location = New System.Drawing.Point(113, 3)
        SpeciesCodeLabel.Name = "SpeciesCodeLabel"
        SpeciesCodeLabel.Size = New System.Drawing.Size(73, 13)
        SpeciesCodeLabel.TabIndex = 59
        SpeciesCodeLabel.Text = "Species Code"
        '
        'TreeNumberLabel
        '
        TreeNumberLabel.AutoSize = True
        TreeNumberLabel.Location = New System.Drawing.Point(3, 3)
        TreeNumberLabel.Name = "TreeNumberLabel"
        TreeNumberLabel.Size = New System.Drawing.Size(69, 13)
        TreeNumberLabel.TabIndex = 60
        TreeNumberLabel.Text = "Tree Number"
        '
        'MeasurementsPanel
        '
        Me.MeasurementsPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MeasurementsPanel.Location = New System.Drawing.Point(6, 45)
        Me.MeasurementsPanel.Name = "MeasurementsPanel"
        Me.MeasurementsPanel.Size = New System.Drawing.Size(499, 271)
        Me.MeasurementsPanel.TabIndex = 61
        '
        'SpeciesCodeTextBox
        '
        Me.SpeciesCodeTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.FuelsBindingSource, "SpeciesCode", True))
        Me.SpeciesCodeTextBox.Location = New System.Drawing.Point(116, 19)
        Me.SpeciesCodeTextBox.Name = "SpeciesCodeTextBox"
        Me.SpeciesCodeTextBox.Size = New System.Drawing.Size(104, 20)
        Me.SpeciesCodeTextBox.TabIndex = 58
        '
        'FuelsBindingSource
        '
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKButton.Location = New System.Drawing.Point(253, 3)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OKButton.Size = New System.Drawing.Size(73, 23)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "&OK"
        Me.OKButton.UseVisualStyleBackColor = False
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
        Me.picButtons.Location = New System.Drawing.Point(0, 322)
        Me.picButtons.Name = "picButtons"
        Me.picButtons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picButtons.Size = New System.Drawing.Size(513, 30)
        Me.picButtons.TabIndex = 62
        Me.picButtons.TabStop = True
        '
        'CancelEntryButton
        '
        Me.CancelEntryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelEntryButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancelEntryButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelEntryButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelEntryButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelEntryButton.Location = New System.Drawing.Point(332, 3)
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
        Me.ApplyButton.Location = New System.Drawing.Point(411, 3)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ApplyButton.Size = New System.Drawing.Size(73, 23)
        Me.ApplyButton.TabIndex = 2
        Me.ApplyButton.Text = "&Apply"
        Me.ApplyButton.UseVisualStyleBackColor = False
        '
        'SpeciesNameLabel1
        '
        Me.SpeciesNameLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpeciesNameLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.FuelsBindingSource, "SpeciesName", True))
        Me.SpeciesNameLabel1.Location = New System.Drawing.Point(226, 19)
        Me.SpeciesNameLabel1.Name = "SpeciesNameLabel1"
        Me.SpeciesNameLabel1.Size = New System.Drawing.Size(262, 20)
        Me.SpeciesNameLabel1.TabIndex = 63
        Me.SpeciesNameLabel1.Text = "Label1"
        Me.SpeciesNameLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TreeNumberTextBox
        '
        Me.TreeNumberTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.FuelsBindingSource, "TreeNumber", True))
        Me.TreeNumberTextBox.Location = New System.Drawing.Point(6, 19)
        Me.TreeNumberTextBox.Name = "TreeNumberTextBox"
        Me.TreeNumberTextBox.Size = New System.Drawing.Size(104, 20)
        Me.TreeNumberTextBox.TabIndex = 57
        '
        'FuelsEditView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MeasurementsPanel)
        Me.Controls.Add(SpeciesCodeLabel)
        Me.Controls.Add(Me.SpeciesCodeTextBox)
        Me.Controls.Add(Me.picButtons)
        Me.Controls.Add(TreeNumberLabel)
        Me.Controls.Add(Me.SpeciesNameLabel1)
        Me.Controls.Add(Me.TreeNumberTextBox)
        Me.Name = "FuelsEditView"
        Me.Size = New System.Drawing.Size(513, 352)
        CType(Me.FuelsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MeasurementsPanel As Panel
    Friend WithEvents SpeciesCodeTextBox As TextBox
    Friend WithEvents FuelsBindingSource As BindingSource
    Public WithEvents OKButton As Button
    Public WithEvents picButtons As Panel
    Public WithEvents CancelEntryButton As Button
    Public WithEvents ApplyButton As Button
    Friend WithEvents SpeciesNameLabel1 As Label
    Friend WithEvents TreeNumberTextBox As TextBox
End Class
