<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListSelectorPanel
    Inherits System.Windows.Forms.UserControl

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
        Me.ListSelectorTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.SourceListListBox = New System.Windows.Forms.ListBox()
        Me.SingleAddTextBox = New System.Windows.Forms.TextBox()
        Me.SourceListLabel = New System.Windows.Forms.Label()
        Me.SelectedListPanel = New System.Windows.Forms.Panel()
        Me.SelectedListListBox = New System.Windows.Forms.ListBox()
        Me.SingleRemoveTextBox = New System.Windows.Forms.TextBox()
        Me.SelectedListLabel = New System.Windows.Forms.Label()
        Me.SelectionButtonsTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.SelectionButtonsPanel = New System.Windows.Forms.Panel()
        Me.RestoreButton = New System.Windows.Forms.Button()
        Me.MoveAllLeftButton = New System.Windows.Forms.Button()
        Me.MoveSelectedLeftButton = New System.Windows.Forms.Button()
        Me.MoveSelectedRightButton = New System.Windows.Forms.Button()
        Me.MoveAllRightButton = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ListSelectorTableLayoutPanel.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        Me.SelectedListPanel.SuspendLayout()
        Me.SelectionButtonsTableLayoutPanel.SuspendLayout()
        Me.SelectionButtonsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListSelectorTableLayoutPanel
        '
        Me.ListSelectorTableLayoutPanel.ColumnCount = 3
        Me.ListSelectorTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ListSelectorTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.ListSelectorTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ListSelectorTableLayoutPanel.Controls.Add(Me.SourcePanel, 0, 0)
        Me.ListSelectorTableLayoutPanel.Controls.Add(Me.SelectedListPanel, 2, 0)
        Me.ListSelectorTableLayoutPanel.Controls.Add(Me.SelectionButtonsTableLayoutPanel, 1, 0)
        Me.ListSelectorTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListSelectorTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.ListSelectorTableLayoutPanel.Name = "ListSelectorTableLayoutPanel"
        Me.ListSelectorTableLayoutPanel.RowCount = 1
        Me.ListSelectorTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ListSelectorTableLayoutPanel.Size = New System.Drawing.Size(200, 160)
        Me.ListSelectorTableLayoutPanel.TabIndex = 0
        '
        'SourcePanel
        '
        Me.SourcePanel.Controls.Add(Me.SourceListListBox)
        Me.SourcePanel.Controls.Add(Me.SingleAddTextBox)
        Me.SourcePanel.Controls.Add(Me.SourceListLabel)
        Me.SourcePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourcePanel.Location = New System.Drawing.Point(3, 3)
        Me.SourcePanel.Name = "SourcePanel"
        Me.SourcePanel.Size = New System.Drawing.Size(70, 154)
        Me.SourcePanel.TabIndex = 0
        '
        'SourceListListBox
        '
        Me.SourceListListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceListListBox.FormattingEnabled = True
        Me.SourceListListBox.Location = New System.Drawing.Point(0, 33)
        Me.SourceListListBox.Name = "SourceListListBox"
        Me.SourceListListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.SourceListListBox.Size = New System.Drawing.Size(70, 121)
        Me.SourceListListBox.TabIndex = 2
        '
        'SingleAddTextBox
        '
        Me.SingleAddTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SingleAddTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.SingleAddTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SingleAddTextBox.Location = New System.Drawing.Point(0, 13)
        Me.SingleAddTextBox.Name = "SingleAddTextBox"
        Me.SingleAddTextBox.Size = New System.Drawing.Size(70, 20)
        Me.SingleAddTextBox.TabIndex = 1
        '
        'SourceListLabel
        '
        Me.SourceListLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceListLabel.Location = New System.Drawing.Point(0, 0)
        Me.SourceListLabel.Name = "SourceListLabel"
        Me.SourceListLabel.Size = New System.Drawing.Size(70, 13)
        Me.SourceListLabel.TabIndex = 0
        Me.SourceListLabel.Text = "Source List"
        '
        'SelectedListPanel
        '
        Me.SelectedListPanel.Controls.Add(Me.SelectedListListBox)
        Me.SelectedListPanel.Controls.Add(Me.SingleRemoveTextBox)
        Me.SelectedListPanel.Controls.Add(Me.SelectedListLabel)
        Me.SelectedListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectedListPanel.Location = New System.Drawing.Point(127, 3)
        Me.SelectedListPanel.Name = "SelectedListPanel"
        Me.SelectedListPanel.Size = New System.Drawing.Size(70, 154)
        Me.SelectedListPanel.TabIndex = 1
        '
        'SelectedListListBox
        '
        Me.SelectedListListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectedListListBox.FormattingEnabled = True
        Me.SelectedListListBox.Location = New System.Drawing.Point(0, 33)
        Me.SelectedListListBox.Name = "SelectedListListBox"
        Me.SelectedListListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.SelectedListListBox.Size = New System.Drawing.Size(70, 121)
        Me.SelectedListListBox.TabIndex = 2
        '
        'SingleRemoveTextBox
        '
        Me.SingleRemoveTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SingleRemoveTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.SingleRemoveTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SingleRemoveTextBox.Location = New System.Drawing.Point(0, 13)
        Me.SingleRemoveTextBox.Name = "SingleRemoveTextBox"
        Me.SingleRemoveTextBox.Size = New System.Drawing.Size(70, 20)
        Me.SingleRemoveTextBox.TabIndex = 1
        '
        'SelectedListLabel
        '
        Me.SelectedListLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SelectedListLabel.Location = New System.Drawing.Point(0, 0)
        Me.SelectedListLabel.Name = "SelectedListLabel"
        Me.SelectedListLabel.Size = New System.Drawing.Size(70, 13)
        Me.SelectedListLabel.TabIndex = 0
        Me.SelectedListLabel.Text = "Selected List"
        '
        'SelectionButtonsTableLayoutPanel
        '
        Me.SelectionButtonsTableLayoutPanel.ColumnCount = 1
        Me.SelectionButtonsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SelectionButtonsTableLayoutPanel.Controls.Add(Me.SelectionButtonsPanel, 0, 1)
        Me.SelectionButtonsTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectionButtonsTableLayoutPanel.Location = New System.Drawing.Point(79, 3)
        Me.SelectionButtonsTableLayoutPanel.Name = "SelectionButtonsTableLayoutPanel"
        Me.SelectionButtonsTableLayoutPanel.RowCount = 3
        Me.SelectionButtonsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SelectionButtonsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 156.0!))
        Me.SelectionButtonsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SelectionButtonsTableLayoutPanel.Size = New System.Drawing.Size(42, 154)
        Me.SelectionButtonsTableLayoutPanel.TabIndex = 0
        '
        'SelectionButtonsPanel
        '
        Me.SelectionButtonsPanel.Controls.Add(Me.RestoreButton)
        Me.SelectionButtonsPanel.Controls.Add(Me.MoveAllLeftButton)
        Me.SelectionButtonsPanel.Controls.Add(Me.MoveSelectedLeftButton)
        Me.SelectionButtonsPanel.Controls.Add(Me.MoveSelectedRightButton)
        Me.SelectionButtonsPanel.Controls.Add(Me.MoveAllRightButton)
        Me.SelectionButtonsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectionButtonsPanel.Location = New System.Drawing.Point(3, 2)
        Me.SelectionButtonsPanel.Name = "SelectionButtonsPanel"
        Me.SelectionButtonsPanel.Size = New System.Drawing.Size(36, 150)
        Me.SelectionButtonsPanel.TabIndex = 0
        '
        'RestoreButton
        '
        Me.RestoreButton.Location = New System.Drawing.Point(3, 124)
        Me.RestoreButton.Name = "RestoreButton"
        Me.RestoreButton.Size = New System.Drawing.Size(30, 23)
        Me.RestoreButton.TabIndex = 4
        Me.RestoreButton.Text = "˄"
        Me.ToolTip1.SetToolTip(Me.RestoreButton, "Restore original list")
        Me.RestoreButton.UseVisualStyleBackColor = True
        '
        'MoveAllLeftButton
        '
        Me.MoveAllLeftButton.Location = New System.Drawing.Point(3, 90)
        Me.MoveAllLeftButton.Name = "MoveAllLeftButton"
        Me.MoveAllLeftButton.Size = New System.Drawing.Size(30, 23)
        Me.MoveAllLeftButton.TabIndex = 3
        Me.MoveAllLeftButton.Text = "<<"
        Me.ToolTip1.SetToolTip(Me.MoveAllLeftButton, "Move all items to the left list")
        Me.MoveAllLeftButton.UseVisualStyleBackColor = True
        '
        'MoveSelectedLeftButton
        '
        Me.MoveSelectedLeftButton.Location = New System.Drawing.Point(3, 61)
        Me.MoveSelectedLeftButton.Name = "MoveSelectedLeftButton"
        Me.MoveSelectedLeftButton.Size = New System.Drawing.Size(30, 23)
        Me.MoveSelectedLeftButton.TabIndex = 2
        Me.MoveSelectedLeftButton.Text = "<"
        Me.ToolTip1.SetToolTip(Me.MoveSelectedLeftButton, "Move selected or entered item to the left list")
        Me.MoveSelectedLeftButton.UseVisualStyleBackColor = True
        '
        'MoveSelectedRightButton
        '
        Me.MoveSelectedRightButton.Location = New System.Drawing.Point(3, 32)
        Me.MoveSelectedRightButton.Name = "MoveSelectedRightButton"
        Me.MoveSelectedRightButton.Size = New System.Drawing.Size(30, 23)
        Me.MoveSelectedRightButton.TabIndex = 1
        Me.MoveSelectedRightButton.Text = ">"
        Me.ToolTip1.SetToolTip(Me.MoveSelectedRightButton, "Move selected or entered item to the right list")
        Me.MoveSelectedRightButton.UseVisualStyleBackColor = True
        '
        'MoveAllRightButton
        '
        Me.MoveAllRightButton.Location = New System.Drawing.Point(3, 3)
        Me.MoveAllRightButton.Name = "MoveAllRightButton"
        Me.MoveAllRightButton.Size = New System.Drawing.Size(30, 23)
        Me.MoveAllRightButton.TabIndex = 0
        Me.MoveAllRightButton.Text = ">>"
        Me.ToolTip1.SetToolTip(Me.MoveAllRightButton, "Move all items to the right list")
        Me.MoveAllRightButton.UseVisualStyleBackColor = True
        '
        'ListSelectorPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListSelectorTableLayoutPanel)
        Me.MinimumSize = New System.Drawing.Size(200, 150)
        Me.Name = "ListSelectorPanel"
        Me.Size = New System.Drawing.Size(200, 160)
        Me.ListSelectorTableLayoutPanel.ResumeLayout(False)
        Me.SourcePanel.ResumeLayout(False)
        Me.SourcePanel.PerformLayout()
        Me.SelectedListPanel.ResumeLayout(False)
        Me.SelectedListPanel.PerformLayout()
        Me.SelectionButtonsTableLayoutPanel.ResumeLayout(False)
        Me.SelectionButtonsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents ListSelectorTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Private WithEvents SourcePanel As System.Windows.Forms.Panel
    Private WithEvents SourceListLabel As System.Windows.Forms.Label
    Private WithEvents SelectedListPanel As System.Windows.Forms.Panel
    Private WithEvents SelectedListLabel As System.Windows.Forms.Label
    Private WithEvents SelectionButtonsTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Private WithEvents SelectionButtonsPanel As System.Windows.Forms.Panel
    Private WithEvents MoveAllLeftButton As System.Windows.Forms.Button
    Private WithEvents MoveSelectedLeftButton As System.Windows.Forms.Button
    Private WithEvents MoveSelectedRightButton As System.Windows.Forms.Button
    Private WithEvents MoveAllRightButton As System.Windows.Forms.Button
    Private WithEvents SingleAddTextBox As System.Windows.Forms.TextBox
    Private WithEvents SourceListListBox As System.Windows.Forms.ListBox
    Private WithEvents SelectedListListBox As System.Windows.Forms.ListBox
    Private WithEvents SingleRemoveTextBox As System.Windows.Forms.TextBox
    Private WithEvents RestoreButton As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
