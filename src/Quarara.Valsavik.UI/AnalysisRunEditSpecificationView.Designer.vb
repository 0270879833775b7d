<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnalysisRunEditSpecificationView
    Inherits Quarara.Core.UI.WinForms.ViewBase

    'View overrides dispose to clean up the component list.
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
        Me.MeasurementPeriodLabel = New System.Windows.Forms.Label()
        Me.FieldNameLabel = New System.Windows.Forms.Label()
        Me.ComparatorTypeLabel = New System.Windows.Forms.Label()
        Me.MeasurementPeriodComboBox = New System.Windows.Forms.ComboBox()
        Me.ComparatorTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ComparatorPanel = New System.Windows.Forms.Panel()
        Me.FieldNameLabel2 = New System.Windows.Forms.Label()
        Me.IAnalysisRunSpecificationBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.SpecificationTreeView = New System.Windows.Forms.TreeView()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkayButton = New System.Windows.Forms.Button()
        CType(Me.IAnalysisRunSpecificationBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MeasurementPeriodLabel
        '
        Me.MeasurementPeriodLabel.AutoSize = True
        Me.MeasurementPeriodLabel.Location = New System.Drawing.Point(264, 52)
        Me.MeasurementPeriodLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.MeasurementPeriodLabel.Name = "MeasurementPeriodLabel"
        Me.MeasurementPeriodLabel.Size = New System.Drawing.Size(143, 17)
        Me.MeasurementPeriodLabel.TabIndex = 0
        Me.MeasurementPeriodLabel.Text = "Measurement Period:"
        '
        'FieldNameLabel
        '
        Me.FieldNameLabel.AutoSize = True
        Me.FieldNameLabel.Location = New System.Drawing.Point(264, 12)
        Me.FieldNameLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FieldNameLabel.Name = "FieldNameLabel"
        Me.FieldNameLabel.Size = New System.Drawing.Size(83, 17)
        Me.FieldNameLabel.TabIndex = 1
        Me.FieldNameLabel.Text = "Field Name:"
        '
        'ComparatorTypeLabel
        '
        Me.ComparatorTypeLabel.AutoSize = True
        Me.ComparatorTypeLabel.Location = New System.Drawing.Point(513, 52)
        Me.ComparatorTypeLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ComparatorTypeLabel.Name = "ComparatorTypeLabel"
        Me.ComparatorTypeLabel.Size = New System.Drawing.Size(122, 17)
        Me.ComparatorTypeLabel.TabIndex = 2
        Me.ComparatorTypeLabel.Text = "Comparator Type:"
        '
        'MeasurementPeriodComboBox
        '
        Me.MeasurementPeriodComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MeasurementPeriodComboBox.Enabled = False
        Me.MeasurementPeriodComboBox.FormattingEnabled = True
        Me.MeasurementPeriodComboBox.Location = New System.Drawing.Point(415, 48)
        Me.MeasurementPeriodComboBox.Margin = New System.Windows.Forms.Padding(4)
        Me.MeasurementPeriodComboBox.Name = "MeasurementPeriodComboBox"
        Me.MeasurementPeriodComboBox.Size = New System.Drawing.Size(89, 24)
        Me.MeasurementPeriodComboBox.TabIndex = 3
        '
        'ComparatorTypeComboBox
        '
        Me.ComparatorTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComparatorTypeComboBox.Enabled = False
        Me.ComparatorTypeComboBox.FormattingEnabled = True
        Me.ComparatorTypeComboBox.Location = New System.Drawing.Point(643, 48)
        Me.ComparatorTypeComboBox.Margin = New System.Windows.Forms.Padding(4)
        Me.ComparatorTypeComboBox.Name = "ComparatorTypeComboBox"
        Me.ComparatorTypeComboBox.Size = New System.Drawing.Size(192, 24)
        Me.ComparatorTypeComboBox.TabIndex = 4
        '
        'ComparatorPanel
        '
        Me.ComparatorPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComparatorPanel.Enabled = False
        Me.ComparatorPanel.Location = New System.Drawing.Point(268, 96)
        Me.ComparatorPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.ComparatorPanel.Name = "ComparatorPanel"
        Me.ComparatorPanel.Size = New System.Drawing.Size(569, 262)
        Me.ComparatorPanel.TabIndex = 5
        '
        'FieldNameLabel2
        '
        Me.FieldNameLabel2.AutoSize = True
        Me.FieldNameLabel2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IAnalysisRunSpecificationBindingSource, "FieldName", True))
        Me.FieldNameLabel2.Location = New System.Drawing.Point(356, 12)
        Me.FieldNameLabel2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FieldNameLabel2.Name = "FieldNameLabel2"
        Me.FieldNameLabel2.Size = New System.Drawing.Size(0, 17)
        Me.FieldNameLabel2.TabIndex = 6
        '
        'IAnalysisRunSpecificationBindingSource
        '
        Me.IAnalysisRunSpecificationBindingSource.DataSource = GetType(Quarara.Business.Valsavik.Analysis.IAnalysisRunSpecification)
        '
        'SpecificationTreeView
        '
        Me.SpecificationTreeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SpecificationTreeView.Location = New System.Drawing.Point(4, 12)
        Me.SpecificationTreeView.Margin = New System.Windows.Forms.Padding(4)
        Me.SpecificationTreeView.Name = "SpecificationTreeView"
        Me.SpecificationTreeView.Size = New System.Drawing.Size(255, 345)
        Me.SpecificationTreeView.TabIndex = 7
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(737, 365)
        Me.CancelButton.Margin = New System.Windows.Forms.Padding(4)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(100, 28)
        Me.CancelButton.TabIndex = 8
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkayButton
        '
        Me.OkayButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkayButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkayButton.Enabled = False
        Me.OkayButton.Location = New System.Drawing.Point(629, 365)
        Me.OkayButton.Margin = New System.Windows.Forms.Padding(4)
        Me.OkayButton.Name = "OkayButton"
        Me.OkayButton.Size = New System.Drawing.Size(100, 28)
        Me.OkayButton.TabIndex = 9
        Me.OkayButton.Text = "&Okay"
        Me.OkayButton.UseVisualStyleBackColor = True
        '
        'AnalysisRunEditSpecificationView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.OkayButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SpecificationTreeView)
        Me.Controls.Add(Me.FieldNameLabel2)
        Me.Controls.Add(Me.ComparatorPanel)
        Me.Controls.Add(Me.ComparatorTypeComboBox)
        Me.Controls.Add(Me.MeasurementPeriodComboBox)
        Me.Controls.Add(Me.ComparatorTypeLabel)
        Me.Controls.Add(Me.FieldNameLabel)
        Me.Controls.Add(Me.MeasurementPeriodLabel)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(850, 400)
        Me.Name = "AnalysisRunEditSpecificationView"
        Me.Size = New System.Drawing.Size(850, 400)
        CType(Me.IAnalysisRunSpecificationBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MeasurementPeriodLabel As Label
    Friend WithEvents FieldNameLabel As Label
    Friend WithEvents ComparatorTypeLabel As Label
    Friend WithEvents MeasurementPeriodComboBox As ComboBox
    Friend WithEvents ComparatorTypeComboBox As ComboBox
    Friend WithEvents ComparatorPanel As Panel
    Friend WithEvents FieldNameLabel2 As Label
    Friend WithEvents SpecificationTreeView As TreeView
    Friend WithEvents CancelButton As Button
    Friend WithEvents OkayButton As Button
    Friend WithEvents IAnalysisRunSpecificationBindingSource As BindingSource
End Class
