<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListComparatorTypeView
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
        Me.ListSelectorPanel1 = New Quarara.Controls.ListSelector.ListSelectorPanel()
        Me.SuspendLayout()
        '
        'ListSelectorPanel1
        '
        Me.ListSelectorPanel1.DisplayMember = ""
        Me.ListSelectorPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListSelectorPanel1.Location = New System.Drawing.Point(0, 0)
        Me.ListSelectorPanel1.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.ListSelectorPanel1.MinimumSize = New System.Drawing.Size(267, 185)
        Me.ListSelectorPanel1.MoveAllLeftButtonImage = Nothing
        Me.ListSelectorPanel1.MoveAllRightButtonImage = Nothing
        Me.ListSelectorPanel1.MoveSelectedLeftButtonImage = Nothing
        Me.ListSelectorPanel1.MoveSelectedRightButtonImage = Nothing
        Me.ListSelectorPanel1.Name = "ListSelectorPanel1"
        Me.ListSelectorPanel1.RestoreButtonImage = Nothing
        Me.ListSelectorPanel1.SelectedLabelText = "Selected List"
        Me.ListSelectorPanel1.Size = New System.Drawing.Size(500, 199)
        Me.ListSelectorPanel1.SourceLabelText = "Source List"
        Me.ListSelectorPanel1.SourceListDataSource = Nothing
        Me.ListSelectorPanel1.TabIndex = 0
        Me.ListSelectorPanel1.UseAutoComplete = False
        Me.ListSelectorPanel1.ValueMember = ""
        '
        'ListComparatorTypeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListSelectorPanel1)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "ListComparatorTypeView"
        Me.Size = New System.Drawing.Size(500, 199)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListSelectorPanel1 As Controls.ListSelector.ListSelectorPanel

End Class
