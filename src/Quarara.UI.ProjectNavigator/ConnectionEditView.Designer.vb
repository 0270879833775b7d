<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectionEditView
    Inherits Core.ViewBase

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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DBDataSourceLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DBFileNameTextBox = New System.Windows.Forms.TextBox()
        Me.DBDataSourceChangeButton = New System.Windows.Forms.Button()
        Me.DBFileBrowseButton = New System.Windows.Forms.Button()
        Me.DBLogonGroupBox = New System.Windows.Forms.GroupBox()
        Me.SavePasswordCheckBox = New System.Windows.Forms.CheckBox()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.UsernameTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DBAdvancedButton = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.TestConnectionButton = New System.Windows.Forms.Button()
        Me.DBLogonGroupBox.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(301, 34)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Enter information to connect to the data source or click ""Change"" to choose a diff" & _
            "erent data source and/or provider."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Data source:"
        '
        'DBDataSourceLabel
        '
        Me.DBDataSourceLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBDataSourceLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DBDataSourceLabel.Location = New System.Drawing.Point(15, 77)
        Me.DBDataSourceLabel.Name = "DBDataSourceLabel"
        Me.DBDataSourceLabel.Size = New System.Drawing.Size(195, 20)
        Me.DBDataSourceLabel.TabIndex = 2
        Me.DBDataSourceLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 106)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Database file name:"
        '
        'DBFileNameTextBox
        '
        Me.DBFileNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBFileNameTextBox.Location = New System.Drawing.Point(15, 122)
        Me.DBFileNameTextBox.Name = "DBFileNameTextBox"
        Me.DBFileNameTextBox.Size = New System.Drawing.Size(195, 20)
        Me.DBFileNameTextBox.TabIndex = 4
        '
        'DBDataSourceChangeButton
        '
        Me.DBDataSourceChangeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBDataSourceChangeButton.Location = New System.Drawing.Point(213, 74)
        Me.DBDataSourceChangeButton.Name = "DBDataSourceChangeButton"
        Me.DBDataSourceChangeButton.Size = New System.Drawing.Size(100, 23)
        Me.DBDataSourceChangeButton.TabIndex = 5
        Me.DBDataSourceChangeButton.Text = "Change..."
        Me.DBDataSourceChangeButton.UseVisualStyleBackColor = True
        '
        'DBFileBrowseButton
        '
        Me.DBFileBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBFileBrowseButton.Location = New System.Drawing.Point(213, 119)
        Me.DBFileBrowseButton.Name = "DBFileBrowseButton"
        Me.DBFileBrowseButton.Size = New System.Drawing.Size(100, 23)
        Me.DBFileBrowseButton.TabIndex = 6
        Me.DBFileBrowseButton.Text = "Browse..."
        Me.DBFileBrowseButton.UseVisualStyleBackColor = True
        '
        'DBLogonGroupBox
        '
        Me.DBLogonGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBLogonGroupBox.Controls.Add(Me.SavePasswordCheckBox)
        Me.DBLogonGroupBox.Controls.Add(Me.PasswordTextBox)
        Me.DBLogonGroupBox.Controls.Add(Me.Label6)
        Me.DBLogonGroupBox.Controls.Add(Me.UsernameTextBox)
        Me.DBLogonGroupBox.Controls.Add(Me.Label5)
        Me.DBLogonGroupBox.Location = New System.Drawing.Point(15, 160)
        Me.DBLogonGroupBox.Name = "DBLogonGroupBox"
        Me.DBLogonGroupBox.Size = New System.Drawing.Size(298, 96)
        Me.DBLogonGroupBox.TabIndex = 7
        Me.DBLogonGroupBox.TabStop = False
        Me.DBLogonGroupBox.Text = "Log on to the database"
        '
        'SavePasswordCheckBox
        '
        Me.SavePasswordCheckBox.AutoSize = True
        Me.SavePasswordCheckBox.Location = New System.Drawing.Point(73, 72)
        Me.SavePasswordCheckBox.Name = "SavePasswordCheckBox"
        Me.SavePasswordCheckBox.Size = New System.Drawing.Size(115, 17)
        Me.SavePasswordCheckBox.TabIndex = 4
        Me.SavePasswordCheckBox.Text = "Save my password"
        Me.SavePasswordCheckBox.UseVisualStyleBackColor = True
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PasswordTextBox.Location = New System.Drawing.Point(73, 46)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(215, 20)
        Me.PasswordTextBox.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 49)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Password:"
        '
        'UsernameTextBox
        '
        Me.UsernameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UsernameTextBox.Location = New System.Drawing.Point(73, 22)
        Me.UsernameTextBox.Name = "UsernameTextBox"
        Me.UsernameTextBox.Size = New System.Drawing.Size(215, 20)
        Me.UsernameTextBox.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 25)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "User name:"
        '
        'DBAdvancedButton
        '
        Me.DBAdvancedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBAdvancedButton.Location = New System.Drawing.Point(213, 262)
        Me.DBAdvancedButton.Name = "DBAdvancedButton"
        Me.DBAdvancedButton.Size = New System.Drawing.Size(100, 23)
        Me.DBAdvancedButton.TabIndex = 8
        Me.DBAdvancedButton.Text = "Advanced..."
        Me.DBAdvancedButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CancelButton)
        Me.Panel1.Controls.Add(Me.OKButton)
        Me.Panel1.Controls.Add(Me.TestConnectionButton)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 290)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(325, 45)
        Me.Panel1.TabIndex = 9
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(238, 12)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(157, 12)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'TestConnectionButton
        '
        Me.TestConnectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TestConnectionButton.Location = New System.Drawing.Point(13, 12)
        Me.TestConnectionButton.Name = "TestConnectionButton"
        Me.TestConnectionButton.Size = New System.Drawing.Size(98, 23)
        Me.TestConnectionButton.TabIndex = 0
        Me.TestConnectionButton.Text = "Test Connection"
        Me.TestConnectionButton.UseVisualStyleBackColor = True
        '
        'ConnectionEditView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DBAdvancedButton)
        Me.Controls.Add(Me.DBLogonGroupBox)
        Me.Controls.Add(Me.DBFileBrowseButton)
        Me.Controls.Add(Me.DBDataSourceChangeButton)
        Me.Controls.Add(Me.DBFileNameTextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.DBDataSourceLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.MinimumSize = New System.Drawing.Size(325, 335)
        Me.Name = "ConnectionEditView"
        Me.Size = New System.Drawing.Size(325, 335)
        Me.DBLogonGroupBox.ResumeLayout(False)
        Me.DBLogonGroupBox.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents DBDataSourceLabel As System.Windows.Forms.Label
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents DBFileNameTextBox As System.Windows.Forms.TextBox
    Private WithEvents DBDataSourceChangeButton As System.Windows.Forms.Button
    Private WithEvents DBFileBrowseButton As System.Windows.Forms.Button
    Private WithEvents DBLogonGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents SavePasswordCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents UsernameTextBox As System.Windows.Forms.TextBox
    Private WithEvents DBAdvancedButton As System.Windows.Forms.Button
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents CancelButton As System.Windows.Forms.Button
    Private WithEvents OKButton As System.Windows.Forms.Button
    Private WithEvents TestConnectionButton As System.Windows.Forms.Button
End Class
