Namespace StatusLogging
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StatusLogViewer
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
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StatusLogViewer))
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.StatusLogTreeView = New System.Windows.Forms.TreeView
    Me.StatusLogImageList = New System.Windows.Forms.ImageList(Me.components)
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Panel1
    '
    Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Panel1.Controls.Add(Me.StatusLogTreeView)
    Me.Panel1.Location = New System.Drawing.Point(12, 12)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(560, 311)
    Me.Panel1.TabIndex = 0
    '
    'StatusLogTreeView
    '
    Me.StatusLogTreeView.Dock = System.Windows.Forms.DockStyle.Fill
    Me.StatusLogTreeView.ImageIndex = 0
    Me.StatusLogTreeView.ImageList = Me.StatusLogImageList
    Me.StatusLogTreeView.Location = New System.Drawing.Point(0, 0)
    Me.StatusLogTreeView.Name = "StatusLogTreeView"
    Me.StatusLogTreeView.SelectedImageIndex = 0
    Me.StatusLogTreeView.Size = New System.Drawing.Size(560, 311)
    Me.StatusLogTreeView.TabIndex = 0
    '
    'StatusLogImageList
    '
    Me.StatusLogImageList.ImageStream = CType(resources.GetObject("StatusLogImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.StatusLogImageList.TransparentColor = System.Drawing.Color.Transparent
    Me.StatusLogImageList.Images.SetKeyName(0, "Invalid")
    Me.StatusLogImageList.Images.SetKeyName(1, "Valid")
    '
    'StatusLogViewer
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(584, 364)
    Me.Controls.Add(Me.Panel1)
    Me.Name = "StatusLogViewer"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "StatusLogViewer"
    Me.Panel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents StatusLogTreeView As System.Windows.Forms.TreeView
  Friend WithEvents StatusLogImageList As System.Windows.Forms.ImageList
End Class
End Namespace
