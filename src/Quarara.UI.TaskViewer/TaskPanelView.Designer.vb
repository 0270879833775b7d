<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskPanelView
    Inherits Quarara.Core.UI.WinForms.ViewBase

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TaskPanelWebBrowser = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'TaskPanelWebBrowser
        '
        Me.TaskPanelWebBrowser.AllowWebBrowserDrop = False
        Me.TaskPanelWebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskPanelWebBrowser.Location = New System.Drawing.Point(0, 0)
        Me.TaskPanelWebBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.TaskPanelWebBrowser.Name = "TaskPanelWebBrowser"
        Me.TaskPanelWebBrowser.Size = New System.Drawing.Size(200, 250)
        Me.TaskPanelWebBrowser.TabIndex = 0
        '
        'TaskPanelView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TaskPanelWebBrowser)
        Me.Name = "TaskPanelView"
        Me.Size = New System.Drawing.Size(200, 250)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents TaskPanelWebBrowser As System.Windows.Forms.WebBrowser

End Class
