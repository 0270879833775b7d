<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeEditView
    Inherits Quarara.Core.UI.WinForms.ViewBase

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
    Friend WithEvents SpeciesNameLabel1 As Label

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
        Me.SpeciesNameLabel1 = New System.Windows.Forms.Label()
        Me.TreeBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.picButtons = New System.Windows.Forms.Panel()
        Me.TreeNumberEditCheckBox = New System.Windows.Forms.CheckBox()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelEntryButton = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.MeasurementsPanel = New System.Windows.Forms.Panel()
        Me.SpeciesCodeTextBox = New System.Windows.Forms.TextBox()
        Me.TreeNumberTextBox = New System.Windows.Forms.TextBox()
        Me.TreeNumberErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.BrokenErrorChecksBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        SpeciesCodeLabel = New System.Windows.Forms.Label()
        TreeNumberLabel = New System.Windows.Forms.Label()
        CType(Me.TreeBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picButtons.SuspendLayout()
        CType(Me.TreeNumberErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BrokenErrorChecksBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SpeciesCodeLabel
        '
        SpeciesCodeLabel.AutoSize = True
        SpeciesCodeLabel.Location = New System.Drawing.Point(135, 5)
        SpeciesCodeLabel.Name = "SpeciesCodeLabel"
        SpeciesCodeLabel.Size = New System.Drawing.Size(73, 13)
        SpeciesCodeLabel.TabIndex = 52
        SpeciesCodeLabel.Text = "Species Code"
        '
        'TreeNumberLabel
        '
        TreeNumberLabel.AutoSize = True
        TreeNumberLabel.Location = New System.Drawing.Point(3, 5)
        TreeNumberLabel.Name = "TreeNumberLabel"
        TreeNumberLabel.Size = New System.Drawing.Size(69, 13)
        TreeNumberLabel.TabIndex = 53
        TreeNumberLabel.Text = "Tree Number"
        '
        'SpeciesNameLabel1
        '
        Me.SpeciesNameLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpeciesNameLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.TreeBindingSource, "SpeciesName", True))
        Me.SpeciesNameLabel1.Location = New System.Drawing.Point(248, 20)
        Me.SpeciesNameLabel1.Name = "SpeciesNameLabel1"
        Me.SpeciesNameLabel1.Size = New System.Drawing.Size(262, 20)
        Me.SpeciesNameLabel1.TabIndex = 56
        Me.SpeciesNameLabel1.Text = "Label1"
        Me.SpeciesNameLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TreeBindingSource
        '
        Me.TreeBindingSource.DataSource = GetType(Quarara.Business.Valsavik.Inventory.ITree)
        '
        'picButtons
        '
        Me.picButtons.BackColor = System.Drawing.Color.Transparent
        Me.picButtons.Controls.Add(Me.TreeNumberEditCheckBox)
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
        Me.picButtons.TabIndex = 55
        Me.picButtons.TabStop = True
        '
        'TreeNumberEditCheckBox
        '
        Me.TreeNumberEditCheckBox.AutoSize = True
        Me.TreeNumberEditCheckBox.Location = New System.Drawing.Point(6, 6)
        Me.TreeNumberEditCheckBox.Name = "TreeNumberEditCheckBox"
        Me.TreeNumberEditCheckBox.Size = New System.Drawing.Size(108, 18)
        Me.TreeNumberEditCheckBox.TabIndex = 57
        Me.TreeNumberEditCheckBox.Text = "Edit Tree Number"
        Me.ToolTip1.SetToolTip(Me.TreeNumberEditCheckBox, "Caution! Use this option to change a historical Tree Number of record...")
        Me.TreeNumberEditCheckBox.UseVisualStyleBackColor = True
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
        'MeasurementsPanel
        '
        Me.MeasurementsPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MeasurementsPanel.Location = New System.Drawing.Point(6, 47)
        Me.MeasurementsPanel.Name = "MeasurementsPanel"
        Me.MeasurementsPanel.Size = New System.Drawing.Size(504, 264)
        Me.MeasurementsPanel.TabIndex = 54
        '
        'SpeciesCodeTextBox
        '
        Me.SpeciesCodeTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.TreeBindingSource, "SpeciesCode", True))
        Me.SpeciesCodeTextBox.Location = New System.Drawing.Point(138, 21)
        Me.SpeciesCodeTextBox.Name = "SpeciesCodeTextBox"
        Me.SpeciesCodeTextBox.Size = New System.Drawing.Size(104, 20)
        Me.SpeciesCodeTextBox.TabIndex = 51
        '
        'TreeNumberTextBox
        '
        Me.TreeNumberTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.TreeBindingSource, "TreeNumber", True))
        Me.TreeNumberTextBox.Location = New System.Drawing.Point(6, 21)
        Me.TreeNumberTextBox.Name = "TreeNumberTextBox"
        Me.TreeNumberTextBox.Size = New System.Drawing.Size(104, 20)
        Me.TreeNumberTextBox.TabIndex = 50
        '
        'TreeNumberErrorProvider
        '
        Me.TreeNumberErrorProvider.ContainerControl = Me
        Me.TreeNumberErrorProvider.DataSource = Me.BrokenErrorChecksBindingSource
        '
        'BrokenErrorChecksBindingSource
        '
        Me.BrokenErrorChecksBindingSource.DataMember = "BrokenErrorChecks"
        Me.BrokenErrorChecksBindingSource.DataSource = Me.TreeBindingSource
        '
        'TreeEditView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SpeciesNameLabel1)
        Me.Controls.Add(Me.picButtons)
        Me.Controls.Add(Me.MeasurementsPanel)
        Me.Controls.Add(SpeciesCodeLabel)
        Me.Controls.Add(Me.SpeciesCodeTextBox)
        Me.Controls.Add(TreeNumberLabel)
        Me.Controls.Add(Me.TreeNumberTextBox)
        Me.Name = "TreeEditView"
        Me.Size = New System.Drawing.Size(513, 352)
        CType(Me.TreeBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picButtons.ResumeLayout(False)
        Me.picButtons.PerformLayout()
        CType(Me.TreeNumberErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BrokenErrorChecksBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents picButtons As System.Windows.Forms.Panel
    Public WithEvents OKButton As System.Windows.Forms.Button
    Public WithEvents CancelEntryButton As System.Windows.Forms.Button
    Public WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents MeasurementsPanel As System.Windows.Forms.Panel
    Friend WithEvents SpeciesCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TreeNumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TreeBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TreeNumberErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents BrokenErrorChecksBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TreeNumberEditCheckBox As CheckBox
    Friend WithEvents ToolTip1 As ToolTip
End Class
