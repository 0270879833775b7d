<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValueComparatorTypeView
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
        Me.ValueToCompareLabel = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.IAnalysisRunSpecificationBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.IAnalysisRunSpecificationBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ValueToCompareLabel
        '
        Me.ValueToCompareLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValueToCompareLabel.AutoSize = True
        Me.ValueToCompareLabel.Location = New System.Drawing.Point(2, 68)
        Me.ValueToCompareLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ValueToCompareLabel.Name = "ValueToCompareLabel"
        Me.ValueToCompareLabel.Size = New System.Drawing.Size(94, 13)
        Me.ValueToCompareLabel.TabIndex = 0
        Me.ValueToCompareLabel.Text = "Value to Compare:"
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IAnalysisRunSpecificationBindingSource, "ValueSet", True))
        Me.TextBox1.Location = New System.Drawing.Point(98, 66)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(349, 20)
        Me.TextBox1.TabIndex = 1
        '
        'IAnalysisRunSpecificationBindingSource
        '
        Me.IAnalysisRunSpecificationBindingSource.DataSource = GetType(Quarara.Business.Valsavik.Analysis.IAnalysisRunSpecification)
        '
        'ValueComparatorTypeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.ValueToCompareLabel)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "ValueComparatorTypeView"
        Me.Size = New System.Drawing.Size(448, 162)
        CType(Me.IAnalysisRunSpecificationBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ValueToCompareLabel As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents IAnalysisRunSpecificationBindingSource As BindingSource
End Class
