<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CFIAnalysisProjectOptionsPanel
    Inherits Quarara.Controls.OptionsWindow.OptionsPanel

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ProjectDescriptionLabel = New System.Windows.Forms.Label()
        Me.TUNFileNameTextBox = New System.Windows.Forms.TextBox()
        Me.TUNSizeTextBox = New System.Windows.Forms.TextBox()
        Me.AnalysisGeneratorsGroupBox = New System.Windows.Forms.GroupBox()
        Me.GeneratorListBox = New System.Windows.Forms.ListBox()
        Me.GeneratorRemoveButton = New System.Windows.Forms.Button()
        Me.GeneratorEditButton = New System.Windows.Forms.Button()
        Me.GeneratorAddButton = New System.Windows.Forms.Button()
        Me.CFIDataLocationGroupBox = New System.Windows.Forms.GroupBox()
        Me.CFIDataPathTextBox = New System.Windows.Forms.TextBox()
        Me.CFIDataBrowseButton = New System.Windows.Forms.Button()
        Me.ProjectLocationGroupBox = New System.Windows.Forms.GroupBox()
        Me.ProjectPathTextBox = New System.Windows.Forms.TextBox()
        Me.ProjectDataBrowseButton = New System.Windows.Forms.Button()
        Me.ProjectFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.TUNREFFileGroupBox = New System.Windows.Forms.GroupBox()
        Me.TUNFileLabel = New System.Windows.Forms.Label()
        Me.TUNFileSizeLabel = New System.Windows.Forms.Label()
        Me.REFFileLabel = New System.Windows.Forms.Label()
        Me.REFFileTextBox = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GeneratorOpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.AnalysisGeneratorsGroupBox.SuspendLayout()
        Me.CFIDataLocationGroupBox.SuspendLayout()
        Me.ProjectLocationGroupBox.SuspendLayout()
        Me.TUNREFFileGroupBox.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProjectDescriptionLabel
        '
        Me.ProjectDescriptionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProjectDescriptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProjectDescriptionLabel.Location = New System.Drawing.Point(3, 0)
        Me.ProjectDescriptionLabel.Name = "ProjectDescriptionLabel"
        Me.ProjectDescriptionLabel.Size = New System.Drawing.Size(394, 13)
        Me.ProjectDescriptionLabel.TabIndex = 0
        Me.ProjectDescriptionLabel.Text = "ProjectDescriptionLabel"
        '
        'TUNFileNameTextBox
        '
        Me.TUNFileNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TUNFileNameTextBox.Location = New System.Drawing.Point(6, 41)
        Me.TUNFileNameTextBox.Name = "TUNFileNameTextBox"
        Me.TUNFileNameTextBox.Size = New System.Drawing.Size(181, 20)
        Me.TUNFileNameTextBox.TabIndex = 1
        '
        'TUNSizeTextBox
        '
        Me.TUNSizeTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TUNSizeTextBox.Location = New System.Drawing.Point(6, 78)
        Me.TUNSizeTextBox.Name = "TUNSizeTextBox"
        Me.TUNSizeTextBox.Size = New System.Drawing.Size(181, 20)
        Me.TUNSizeTextBox.TabIndex = 2
        '
        'AnalysisGeneratorsGroupBox
        '
        Me.AnalysisGeneratorsGroupBox.Controls.Add(Me.GeneratorListBox)
        Me.AnalysisGeneratorsGroupBox.Controls.Add(Me.GeneratorRemoveButton)
        Me.AnalysisGeneratorsGroupBox.Controls.Add(Me.GeneratorEditButton)
        Me.AnalysisGeneratorsGroupBox.Controls.Add(Me.GeneratorAddButton)
        Me.AnalysisGeneratorsGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AnalysisGeneratorsGroupBox.Location = New System.Drawing.Point(203, 3)
        Me.AnalysisGeneratorsGroupBox.Name = "AnalysisGeneratorsGroupBox"
        Me.AnalysisGeneratorsGroupBox.Size = New System.Drawing.Size(194, 260)
        Me.AnalysisGeneratorsGroupBox.TabIndex = 3
        Me.AnalysisGeneratorsGroupBox.TabStop = False
        Me.AnalysisGeneratorsGroupBox.Text = "Analysis Generators"
        '
        'GeneratorListBox
        '
        Me.GeneratorListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GeneratorListBox.FormattingEnabled = True
        Me.GeneratorListBox.IntegralHeight = False
        Me.GeneratorListBox.Location = New System.Drawing.Point(6, 19)
        Me.GeneratorListBox.Name = "GeneratorListBox"
        Me.GeneratorListBox.Size = New System.Drawing.Size(182, 207)
        Me.GeneratorListBox.TabIndex = 0
        '
        'GeneratorRemoveButton
        '
        Me.GeneratorRemoveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GeneratorRemoveButton.Location = New System.Drawing.Point(133, 231)
        Me.GeneratorRemoveButton.Name = "GeneratorRemoveButton"
        Me.GeneratorRemoveButton.Size = New System.Drawing.Size(55, 23)
        Me.GeneratorRemoveButton.TabIndex = 3
        Me.GeneratorRemoveButton.Text = "Remove"
        Me.GeneratorRemoveButton.UseVisualStyleBackColor = True
        '
        'GeneratorEditButton
        '
        Me.GeneratorEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GeneratorEditButton.Location = New System.Drawing.Point(72, 231)
        Me.GeneratorEditButton.Name = "GeneratorEditButton"
        Me.GeneratorEditButton.Size = New System.Drawing.Size(55, 23)
        Me.GeneratorEditButton.TabIndex = 2
        Me.GeneratorEditButton.Text = "Edit"
        Me.GeneratorEditButton.UseVisualStyleBackColor = True
        '
        'GeneratorAddButton
        '
        Me.GeneratorAddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GeneratorAddButton.Location = New System.Drawing.Point(11, 231)
        Me.GeneratorAddButton.Name = "GeneratorAddButton"
        Me.GeneratorAddButton.Size = New System.Drawing.Size(55, 23)
        Me.GeneratorAddButton.TabIndex = 1
        Me.GeneratorAddButton.Text = "Add"
        Me.GeneratorAddButton.UseVisualStyleBackColor = True
        '
        'CFIDataLocationGroupBox
        '
        Me.CFIDataLocationGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CFIDataLocationGroupBox.Controls.Add(Me.CFIDataPathTextBox)
        Me.CFIDataLocationGroupBox.Controls.Add(Me.CFIDataBrowseButton)
        Me.CFIDataLocationGroupBox.Location = New System.Drawing.Point(3, 22)
        Me.CFIDataLocationGroupBox.Name = "CFIDataLocationGroupBox"
        Me.CFIDataLocationGroupBox.Size = New System.Drawing.Size(394, 50)
        Me.CFIDataLocationGroupBox.TabIndex = 4
        Me.CFIDataLocationGroupBox.TabStop = False
        Me.CFIDataLocationGroupBox.Text = "CFI Data Location"
        '
        'CFIDataPathTextBox
        '
        Me.CFIDataPathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CFIDataPathTextBox.Location = New System.Drawing.Point(6, 19)
        Me.CFIDataPathTextBox.Name = "CFIDataPathTextBox"
        Me.CFIDataPathTextBox.Size = New System.Drawing.Size(351, 20)
        Me.CFIDataPathTextBox.TabIndex = 0
        '
        'CFIDataBrowseButton
        '
        Me.CFIDataBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CFIDataBrowseButton.Location = New System.Drawing.Point(363, 17)
        Me.CFIDataBrowseButton.Name = "CFIDataBrowseButton"
        Me.CFIDataBrowseButton.Size = New System.Drawing.Size(25, 23)
        Me.CFIDataBrowseButton.TabIndex = 1
        Me.CFIDataBrowseButton.Text = "..."
        Me.CFIDataBrowseButton.UseVisualStyleBackColor = True
        '
        'ProjectLocationGroupBox
        '
        Me.ProjectLocationGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProjectLocationGroupBox.Controls.Add(Me.ProjectPathTextBox)
        Me.ProjectLocationGroupBox.Controls.Add(Me.ProjectDataBrowseButton)
        Me.ProjectLocationGroupBox.Location = New System.Drawing.Point(3, 78)
        Me.ProjectLocationGroupBox.Name = "ProjectLocationGroupBox"
        Me.ProjectLocationGroupBox.Size = New System.Drawing.Size(394, 50)
        Me.ProjectLocationGroupBox.TabIndex = 5
        Me.ProjectLocationGroupBox.TabStop = False
        Me.ProjectLocationGroupBox.Text = "Project Location"
        '
        'ProjectPathTextBox
        '
        Me.ProjectPathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProjectPathTextBox.Location = New System.Drawing.Point(6, 19)
        Me.ProjectPathTextBox.Name = "ProjectPathTextBox"
        Me.ProjectPathTextBox.Size = New System.Drawing.Size(351, 20)
        Me.ProjectPathTextBox.TabIndex = 0
        '
        'ProjectDataBrowseButton
        '
        Me.ProjectDataBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProjectDataBrowseButton.Location = New System.Drawing.Point(363, 17)
        Me.ProjectDataBrowseButton.Name = "ProjectDataBrowseButton"
        Me.ProjectDataBrowseButton.Size = New System.Drawing.Size(25, 23)
        Me.ProjectDataBrowseButton.TabIndex = 1
        Me.ProjectDataBrowseButton.Text = "..."
        Me.ProjectDataBrowseButton.UseVisualStyleBackColor = True
        '
        'TUNREFFileGroupBox
        '
        Me.TUNREFFileGroupBox.Controls.Add(Me.TUNFileLabel)
        Me.TUNREFFileGroupBox.Controls.Add(Me.TUNFileNameTextBox)
        Me.TUNREFFileGroupBox.Controls.Add(Me.TUNFileSizeLabel)
        Me.TUNREFFileGroupBox.Controls.Add(Me.TUNSizeTextBox)
        Me.TUNREFFileGroupBox.Controls.Add(Me.REFFileLabel)
        Me.TUNREFFileGroupBox.Controls.Add(Me.REFFileTextBox)
        Me.TUNREFFileGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TUNREFFileGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.TUNREFFileGroupBox.Name = "TUNREFFileGroupBox"
        Me.TUNREFFileGroupBox.Size = New System.Drawing.Size(194, 260)
        Me.TUNREFFileGroupBox.TabIndex = 6
        Me.TUNREFFileGroupBox.TabStop = False
        Me.TUNREFFileGroupBox.Text = "TUN and REF File Information"
        '
        'TUNFileLabel
        '
        Me.TUNFileLabel.AutoSize = True
        Me.TUNFileLabel.Location = New System.Drawing.Point(6, 23)
        Me.TUNFileLabel.Name = "TUNFileLabel"
        Me.TUNFileLabel.Size = New System.Drawing.Size(49, 13)
        Me.TUNFileLabel.TabIndex = 2
        Me.TUNFileLabel.Text = "TUN File"
        '
        'TUNFileSizeLabel
        '
        Me.TUNFileSizeLabel.AutoSize = True
        Me.TUNFileSizeLabel.Location = New System.Drawing.Point(6, 62)
        Me.TUNFileSizeLabel.Name = "TUNFileSizeLabel"
        Me.TUNFileSizeLabel.Size = New System.Drawing.Size(72, 13)
        Me.TUNFileSizeLabel.TabIndex = 3
        Me.TUNFileSizeLabel.Text = "TUN File Size"
        '
        'REFFileLabel
        '
        Me.REFFileLabel.AutoSize = True
        Me.REFFileLabel.Location = New System.Drawing.Point(6, 108)
        Me.REFFileLabel.Name = "REFFileLabel"
        Me.REFFileLabel.Size = New System.Drawing.Size(47, 13)
        Me.REFFileLabel.TabIndex = 4
        Me.REFFileLabel.Text = "REF File"
        '
        'REFFileTextBox
        '
        Me.REFFileTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.REFFileTextBox.Location = New System.Drawing.Point(6, 124)
        Me.REFFileTextBox.Name = "REFFileTextBox"
        Me.REFFileTextBox.Size = New System.Drawing.Size(181, 20)
        Me.REFFileTextBox.TabIndex = 5
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.AnalysisGeneratorsGroupBox, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TUNREFFileGroupBox, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 134)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(400, 266)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'CFIAnalysisProjectOptionsPanel
        '
        Me.AccessibleDescription = "CFI data analysis project options."
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CategoryPath = "CFI\Analysis\ProjectPanel"
        Me.Controls.Add(Me.ProjectDescriptionLabel)
        Me.Controls.Add(Me.CFIDataLocationGroupBox)
        Me.Controls.Add(Me.ProjectLocationGroupBox)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DisplayName = "Project"
        Me.Name = "CFIAnalysisProjectOptionsPanel"
        Me.Size = New System.Drawing.Size(400, 400)
        Me.AnalysisGeneratorsGroupBox.ResumeLayout(False)
        Me.CFIDataLocationGroupBox.ResumeLayout(False)
        Me.CFIDataLocationGroupBox.PerformLayout()
        Me.ProjectLocationGroupBox.ResumeLayout(False)
        Me.ProjectLocationGroupBox.PerformLayout()
        Me.TUNREFFileGroupBox.ResumeLayout(False)
        Me.TUNREFFileGroupBox.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProjectDescriptionLabel As Label
    Private WithEvents TUNFileNameTextBox As TextBox
    Friend WithEvents TUNSizeTextBox As TextBox
    Friend WithEvents AnalysisGeneratorsGroupBox As GroupBox
    Friend WithEvents CFIDataLocationGroupBox As GroupBox
    Friend WithEvents CFIDataBrowseButton As Button
    Friend WithEvents CFIDataPathTextBox As TextBox
    Friend WithEvents ProjectLocationGroupBox As GroupBox
    Friend WithEvents ProjectDataBrowseButton As Button
    Friend WithEvents ProjectPathTextBox As TextBox
    Friend WithEvents ProjectFolderBrowserDialog As FolderBrowserDialog
    Friend WithEvents TUNREFFileGroupBox As GroupBox
    Friend WithEvents TUNFileLabel As Label
    Friend WithEvents TUNFileSizeLabel As Label
    Friend WithEvents REFFileTextBox As TextBox
    Friend WithEvents REFFileLabel As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents GeneratorListBox As ListBox
    Friend WithEvents GeneratorRemoveButton As Button
    Friend WithEvents GeneratorEditButton As Button
    Friend WithEvents GeneratorAddButton As Button
    Friend WithEvents GeneratorOpenFileDialog As OpenFileDialog
End Class
