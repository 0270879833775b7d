Option Strict On
Option Explicit On
Option Infer Off

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CFIMainView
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
        Me.CFIProjectTabControl = New System.Windows.Forms.TabControl()
        Me.TabImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.CFIMainBannerLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CFIProjectTabControl
        '
        Me.CFIProjectTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CFIProjectTabControl.ImageList = Me.TabImageList
        Me.CFIProjectTabControl.Location = New System.Drawing.Point(0, 20)
        Me.CFIProjectTabControl.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CFIProjectTabControl.Name = "CFIProjectTabControl"
        Me.CFIProjectTabControl.SelectedIndex = 0
        Me.CFIProjectTabControl.Size = New System.Drawing.Size(150, 130)
        Me.CFIProjectTabControl.TabIndex = 0
        '
        'TabImageList
        '
        Me.TabImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.TabImageList.ImageSize = New System.Drawing.Size(24, 24)
        Me.TabImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'CFIMainBannerLabel
        '
        Me.CFIMainBannerLabel.AutoEllipsis = True
        Me.CFIMainBannerLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CFIMainBannerLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CFIMainBannerLabel.Location = New System.Drawing.Point(0, 0)
        Me.CFIMainBannerLabel.Name = "CFIMainBannerLabel"
        Me.CFIMainBannerLabel.Size = New System.Drawing.Size(150, 20)
        Me.CFIMainBannerLabel.TabIndex = 1
        Me.CFIMainBannerLabel.Text = "Main Banner"
        '
        'CFIMainView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CFIProjectTabControl)
        Me.Controls.Add(Me.CFIMainBannerLabel)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "CFIMainView"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents CFIProjectTabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabImageList As System.Windows.Forms.ImageList
    Friend WithEvents CFIMainBannerLabel As System.Windows.Forms.Label

End Class
