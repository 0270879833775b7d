<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CFIAppColumnsOptionsPanel
    Inherits Quarara.Controls.OptionsWindow.OptionsPanel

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
        Me.AppColumnsTreeView = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'AppColumnsTreeView
        '
        Me.AppColumnsTreeView.CheckBoxes = True
        Me.AppColumnsTreeView.Location = New System.Drawing.Point(3, 3)
        Me.AppColumnsTreeView.Name = "AppColumnsTreeView"
        Me.AppColumnsTreeView.Size = New System.Drawing.Size(428, 349)
        Me.AppColumnsTreeView.TabIndex = 0
        '
        'CFIAppColumnsOptionsPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CategoryPath = "CFI\AppColumns\AppColumnPanel"
        Me.Controls.Add(Me.AppColumnsTreeView)
        Me.DisplayName = "Columns"
        Me.Name = "CFIAppColumnsOptionsPanel"
        Me.Size = New System.Drawing.Size(434, 355)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AppColumnsTreeView As System.Windows.Forms.TreeView
End Class
