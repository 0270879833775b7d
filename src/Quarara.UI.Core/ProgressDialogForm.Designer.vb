<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressDialogForm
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
    Me.GroupBox2 = New System.Windows.Forms.GroupBox
    Me.PrimaryProgressBar = New System.Windows.Forms.ProgressBar
    Me.SecondaryProgressBar = New System.Windows.Forms.ProgressBar
    Me.PrimaryLabel = New System.Windows.Forms.Label
    Me.SecondaryLabel = New System.Windows.Forms.Label
    Me.CancelProcessButton = New System.Windows.Forms.Button
    Me.GroupBox2.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.PrimaryProgressBar)
    Me.GroupBox2.Controls.Add(Me.SecondaryProgressBar)
    Me.GroupBox2.Controls.Add(Me.PrimaryLabel)
    Me.GroupBox2.Controls.Add(Me.SecondaryLabel)
    Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(337, 101)
    Me.GroupBox2.TabIndex = 41
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Processing Status"
    '
    'PrimaryProgressBar
    '
    Me.PrimaryProgressBar.Location = New System.Drawing.Point(6, 42)
    Me.PrimaryProgressBar.Name = "PrimaryProgressBar"
    Me.PrimaryProgressBar.Size = New System.Drawing.Size(325, 15)
    Me.PrimaryProgressBar.TabIndex = 32
    '
    'SecondaryProgressBar
    '
    Me.SecondaryProgressBar.Location = New System.Drawing.Point(6, 77)
    Me.SecondaryProgressBar.Name = "SecondaryProgressBar"
    Me.SecondaryProgressBar.Size = New System.Drawing.Size(325, 15)
    Me.SecondaryProgressBar.TabIndex = 33
    '
    'PrimaryLabel
    '
    Me.PrimaryLabel.AutoSize = True
    Me.PrimaryLabel.BackColor = System.Drawing.SystemColors.Control
    Me.PrimaryLabel.Cursor = System.Windows.Forms.Cursors.Default
    Me.PrimaryLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.PrimaryLabel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.PrimaryLabel.Location = New System.Drawing.Point(6, 25)
    Me.PrimaryLabel.Name = "PrimaryLabel"
    Me.PrimaryLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.PrimaryLabel.Size = New System.Drawing.Size(68, 14)
    Me.PrimaryLabel.TabIndex = 35
    Me.PrimaryLabel.Text = "Primary Data"
    '
    'SecondaryLabel
    '
    Me.SecondaryLabel.AutoSize = True
    Me.SecondaryLabel.BackColor = System.Drawing.SystemColors.Control
    Me.SecondaryLabel.Cursor = System.Windows.Forms.Cursors.Default
    Me.SecondaryLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.SecondaryLabel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.SecondaryLabel.Location = New System.Drawing.Point(6, 60)
    Me.SecondaryLabel.Name = "SecondaryLabel"
    Me.SecondaryLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.SecondaryLabel.Size = New System.Drawing.Size(85, 14)
    Me.SecondaryLabel.TabIndex = 34
    Me.SecondaryLabel.Text = "Secondary Data"
    '
    'CancelProcessButton
    '
    Me.CancelProcessButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.CancelProcessButton.Location = New System.Drawing.Point(274, 119)
    Me.CancelProcessButton.Name = "CancelProcessButton"
    Me.CancelProcessButton.Size = New System.Drawing.Size(75, 23)
    Me.CancelProcessButton.TabIndex = 42
    Me.CancelProcessButton.Text = "Cancel"
    Me.CancelProcessButton.UseVisualStyleBackColor = True
    '
    'ProgressDialogForm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(361, 153)
    Me.Controls.Add(Me.CancelProcessButton)
    Me.Controls.Add(Me.GroupBox2)
    Me.Name = "ProgressDialogForm"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Progress Dialog"
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Public WithEvents PrimaryProgressBar As System.Windows.Forms.ProgressBar
  Public WithEvents SecondaryProgressBar As System.Windows.Forms.ProgressBar
  Public WithEvents PrimaryLabel As System.Windows.Forms.Label
  Public WithEvents SecondaryLabel As System.Windows.Forms.Label
  Friend WithEvents CancelProcessButton As System.Windows.Forms.Button
End Class
