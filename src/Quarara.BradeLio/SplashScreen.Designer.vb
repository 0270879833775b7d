<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreen
    Inherits System.Windows.Forms.Form 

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplashScreen))
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.AppSubtitleLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ApplicationTitleLabel = New System.Windows.Forms.Label()
        Me.CopyrightLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CloseTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(316, 123)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(169, 169)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Picture1.TabIndex = 10
        Me.Picture1.TabStop = False
        '
        'VersionLabel
        '
        Me.VersionLabel.BackColor = System.Drawing.Color.Transparent
        Me.VersionLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.VersionLabel.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersionLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VersionLabel.Location = New System.Drawing.Point(11, 275)
        Me.VersionLabel.Name = "VersionLabel"
        Me.VersionLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VersionLabel.Size = New System.Drawing.Size(118, 17)
        Me.VersionLabel.TabIndex = 15
        Me.VersionLabel.Text = "Version {0}.{1}.{2}.{3}"
        Me.VersionLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'AppSubtitleLabel
        '
        Me.AppSubtitleLabel.BackColor = System.Drawing.Color.Transparent
        Me.AppSubtitleLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.AppSubtitleLabel.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AppSubtitleLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AppSubtitleLabel.Location = New System.Drawing.Point(12, 95)
        Me.AppSubtitleLabel.Name = "AppSubtitleLabel"
        Me.AppSubtitleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AppSubtitleLabel.Size = New System.Drawing.Size(472, 25)
        Me.AppSubtitleLabel.TabIndex = 12
        Me.AppSubtitleLabel.Text = "Sub Title"
        Me.AppSubtitleLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Times New Roman", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(11, 198)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(298, 15)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Contoso Land Agency"
        '
        'ApplicationTitleLabel
        '
        Me.ApplicationTitleLabel.BackColor = System.Drawing.Color.Transparent
        Me.ApplicationTitleLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ApplicationTitleLabel.Font = New System.Drawing.Font("Times New Roman", 48.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplicationTitleLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ApplicationTitleLabel.Location = New System.Drawing.Point(12, 9)
        Me.ApplicationTitleLabel.Name = "ApplicationTitleLabel"
        Me.ApplicationTitleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ApplicationTitleLabel.Size = New System.Drawing.Size(472, 86)
        Me.ApplicationTitleLabel.TabIndex = 9
        Me.ApplicationTitleLabel.Text = "APP TITLE"
        Me.ApplicationTitleLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CopyrightLabel
        '
        Me.CopyrightLabel.BackColor = System.Drawing.Color.Transparent
        Me.CopyrightLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CopyrightLabel.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CopyrightLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CopyrightLabel.Location = New System.Drawing.Point(135, 275)
        Me.CopyrightLabel.Name = "CopyrightLabel"
        Me.CopyrightLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CopyrightLabel.Size = New System.Drawing.Size(175, 17)
        Me.CopyrightLabel.TabIndex = 16
        Me.CopyrightLabel.Text = "Copyright"
        Me.CopyrightLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Times New Roman", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(21, 217)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(287, 16)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Contoso Natural Lands Department Contoso Woodland Planning Unit"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Times New Roman", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(21, 235)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(287, 16)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Contoso Woodland Planning Unit"
        '
        'SplashScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkSeaGreen
        Me.ClientSize = New System.Drawing.Size(496, 303)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CopyrightLabel)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.VersionLabel)
        Me.Controls.Add(Me.AppSubtitleLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ApplicationTitleLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplashScreen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SplashScreen"
        Me.TopMost = True
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseTimer As System.Windows.Forms.Timer
    Private WithEvents AppSubtitleLabel As System.Windows.Forms.Label
    Private WithEvents Picture1 As System.Windows.Forms.PictureBox
    Private WithEvents VersionLabel As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents ApplicationTitleLabel As System.Windows.Forms.Label
    Private WithEvents CopyrightLabel As System.Windows.Forms.Label
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
End Class
