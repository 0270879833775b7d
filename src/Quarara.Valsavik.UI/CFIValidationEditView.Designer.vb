<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CFIValidationEditView
    Inherits Core.UI.WinForms.ViewBase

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
        Me.EditTabControl = New System.Windows.Forms.TabControl()
        Me.PropertiesTabPage = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.CustomValidationMessageTextBox = New System.Windows.Forms.TextBox()
        Me.IValidationBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.APeriodCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CategoryComboBox = New System.Windows.Forms.ComboBox()
        Me.FieldNameComboBox = New System.Windows.Forms.ComboBox()
        Me.CheckTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CheckValueTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.EnableCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ChildTabPage = New System.Windows.Forms.TabPage()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.EditButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.ConditionCollectionTreeView = New System.Windows.Forms.TreeView()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkayButton = New System.Windows.Forms.Button()
        Me.EditTabControl.SuspendLayout()
        Me.PropertiesTabPage.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.IValidationBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChildTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'EditTabControl
        '
        Me.EditTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditTabControl.Controls.Add(Me.PropertiesTabPage)
        Me.EditTabControl.Controls.Add(Me.ChildTabPage)
        Me.EditTabControl.Location = New System.Drawing.Point(0, 0)
        Me.EditTabControl.Name = "EditTabControl"
        Me.EditTabControl.SelectedIndex = 0
        Me.EditTabControl.Size = New System.Drawing.Size(550, 467)
        Me.EditTabControl.TabIndex = 0
        '
        'PropertiesTabPage
        '
        Me.PropertiesTabPage.Controls.Add(Me.TableLayoutPanel1)
        Me.PropertiesTabPage.Controls.Add(Me.EnableCheckBox)
        Me.PropertiesTabPage.Controls.Add(Me.Label6)
        Me.PropertiesTabPage.Location = New System.Drawing.Point(4, 22)
        Me.PropertiesTabPage.Name = "PropertiesTabPage"
        Me.PropertiesTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.PropertiesTabPage.Size = New System.Drawing.Size(542, 441)
        Me.PropertiesTabPage.TabIndex = 0
        Me.PropertiesTabPage.Text = "Properties"
        Me.PropertiesTabPage.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 57.23684!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.76316!))
        Me.TableLayoutPanel1.Controls.Add(Me.CustomValidationMessageTextBox, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.APeriodCheckedListBox, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CategoryComboBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FieldNameComboBox, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckTypeComboBox, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.DescriptionTextBox, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckValueTextBox, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBox1, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBox2, 3, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label10, 0, 9)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 6)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 10
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 14.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(530, 317)
        Me.TableLayoutPanel1.TabIndex = 17
        '
        'CustomValidationMessageTextBox
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.CustomValidationMessageTextBox, 3)
        Me.CustomValidationMessageTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IValidationBindingSource, "CustomValidationMessage", True))
        Me.CustomValidationMessageTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.CustomValidationMessageTextBox.Location = New System.Drawing.Point(83, 265)
        Me.CustomValidationMessageTextBox.Name = "CustomValidationMessageTextBox"
        Me.CustomValidationMessageTextBox.Size = New System.Drawing.Size(444, 20)
        Me.CustomValidationMessageTextBox.TabIndex = 6
        '
        'IValidationBindingSource
        '
        Me.IValidationBindingSource.DataSource = GetType(Quarara.Business.Validation.Core.IValidation)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 30)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Category:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'APeriodCheckedListBox
        '
        Me.APeriodCheckedListBox.CheckOnClick = True
        Me.APeriodCheckedListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.APeriodCheckedListBox.Enabled = False
        Me.APeriodCheckedListBox.FormattingEnabled = True
        Me.APeriodCheckedListBox.IntegralHeight = False
        Me.APeriodCheckedListBox.Location = New System.Drawing.Point(374, 3)
        Me.APeriodCheckedListBox.Name = "APeriodCheckedListBox"
        Me.TableLayoutPanel1.SetRowSpan(Me.APeriodCheckedListBox, 3)
        Me.APeriodCheckedListBox.Size = New System.Drawing.Size(153, 84)
        Me.APeriodCheckedListBox.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Location = New System.Drawing.Point(3, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 30)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Field Name:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Location = New System.Drawing.Point(3, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 30)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Check Type:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CategoryComboBox
        '
        Me.CategoryComboBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IValidationBindingSource, "Category", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CategoryComboBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.CategoryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CategoryComboBox.FormattingEnabled = True
        Me.CategoryComboBox.Location = New System.Drawing.Point(83, 3)
        Me.CategoryComboBox.Name = "CategoryComboBox"
        Me.CategoryComboBox.Size = New System.Drawing.Size(205, 21)
        Me.CategoryComboBox.TabIndex = 0
        '
        'FieldNameComboBox
        '
        Me.FieldNameComboBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IValidationBindingSource, "ColumnName", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.FieldNameComboBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.FieldNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldNameComboBox.Enabled = False
        Me.FieldNameComboBox.FormattingEnabled = True
        Me.FieldNameComboBox.Location = New System.Drawing.Point(83, 33)
        Me.FieldNameComboBox.Name = "FieldNameComboBox"
        Me.FieldNameComboBox.Size = New System.Drawing.Size(205, 21)
        Me.FieldNameComboBox.TabIndex = 1
        '
        'CheckTypeComboBox
        '
        Me.CheckTypeComboBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IValidationBindingSource, "TypeID", True))
        Me.CheckTypeComboBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.CheckTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CheckTypeComboBox.Enabled = False
        Me.CheckTypeComboBox.FormattingEnabled = True
        Me.CheckTypeComboBox.Location = New System.Drawing.Point(83, 63)
        Me.CheckTypeComboBox.Name = "CheckTypeComboBox"
        Me.CheckTypeComboBox.Size = New System.Drawing.Size(205, 21)
        Me.CheckTypeComboBox.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Location = New System.Drawing.Point(294, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 30)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Applicable Periods:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 210)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(63, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Description:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DescriptionTextBox
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.DescriptionTextBox, 3)
        Me.DescriptionTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IValidationBindingSource, "ValidationDescription", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.DescriptionTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionTextBox.Enabled = False
        Me.DescriptionTextBox.Location = New System.Drawing.Point(83, 213)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(444, 20)
        Me.DescriptionTextBox.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(3, 90)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 30)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Check Value:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckValueTextBox
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.CheckValueTextBox, 3)
        Me.CheckValueTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IValidationBindingSource, "CheckValue", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckValueTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.IValidationBindingSource, "CheckValue", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.CheckValueTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.CheckValueTextBox.Enabled = False
        Me.CheckValueTextBox.Location = New System.Drawing.Point(83, 93)
        Me.CheckValueTextBox.Name = "CheckValueTextBox"
        Me.CheckValueTextBox.Size = New System.Drawing.Size(444, 20)
        Me.CheckValueTextBox.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label8.Location = New System.Drawing.Point(2, 150)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(76, 30)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Validation Number:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.Location = New System.Drawing.Point(293, 150)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 30)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Sequence Number:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox1
        '
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IValidationBindingSource, "ValidationNumber", True))
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBox1.Location = New System.Drawing.Point(82, 152)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(207, 20)
        Me.TextBox1.TabIndex = 11
        '
        'TextBox2
        '
        Me.TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IValidationBindingSource, "ValidationSequenceNumber", True))
        Me.TextBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBox2.Location = New System.Drawing.Point(373, 152)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(155, 20)
        Me.TextBox2.TabIndex = 12
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 262)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 39)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Custom Validation Message:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EnableCheckBox
        '
        Me.EnableCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EnableCheckBox.AutoSize = True
        Me.EnableCheckBox.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.IValidationBindingSource, "Enabled", True))
        Me.EnableCheckBox.Enabled = False
        Me.EnableCheckBox.Location = New System.Drawing.Point(514, 341)
        Me.EnableCheckBox.Name = "EnableCheckBox"
        Me.EnableCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.EnableCheckBox.TabIndex = 7
        Me.EnableCheckBox.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(465, 342)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(43, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Enable:"
        '
        'ChildTabPage
        '
        Me.ChildTabPage.Controls.Add(Me.RemoveButton)
        Me.ChildTabPage.Controls.Add(Me.EditButton)
        Me.ChildTabPage.Controls.Add(Me.AddButton)
        Me.ChildTabPage.Controls.Add(Me.ConditionCollectionTreeView)
        Me.ChildTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ChildTabPage.Name = "ChildTabPage"
        Me.ChildTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ChildTabPage.Size = New System.Drawing.Size(542, 441)
        Me.ChildTabPage.TabIndex = 1
        Me.ChildTabPage.Text = "Child Conditions"
        Me.ChildTabPage.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        Me.RemoveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveButton.Location = New System.Drawing.Point(461, 412)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveButton.TabIndex = 3
        Me.RemoveButton.Text = "&Remove"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'EditButton
        '
        Me.EditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditButton.Location = New System.Drawing.Point(380, 412)
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(75, 23)
        Me.EditButton.TabIndex = 2
        Me.EditButton.Text = "&Edit"
        Me.EditButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddButton.Location = New System.Drawing.Point(299, 412)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 1
        Me.AddButton.Text = "&Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'ConditionCollectionTreeView
        '
        Me.ConditionCollectionTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConditionCollectionTreeView.Location = New System.Drawing.Point(6, 6)
        Me.ConditionCollectionTreeView.Name = "ConditionCollectionTreeView"
        Me.ConditionCollectionTreeView.Size = New System.Drawing.Size(530, 400)
        Me.ConditionCollectionTreeView.TabIndex = 0
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(472, 473)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkayButton
        '
        Me.OkayButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkayButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkayButton.Enabled = False
        Me.OkayButton.Location = New System.Drawing.Point(391, 473)
        Me.OkayButton.Name = "OkayButton"
        Me.OkayButton.Size = New System.Drawing.Size(75, 23)
        Me.OkayButton.TabIndex = 1
        Me.OkayButton.Text = "&Okay"
        Me.OkayButton.UseVisualStyleBackColor = True
        '
        'CFIValidationEditView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.EditTabControl)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkayButton)
        Me.Name = "CFIValidationEditView"
        Me.Size = New System.Drawing.Size(550, 499)
        Me.EditTabControl.ResumeLayout(False)
        Me.PropertiesTabPage.ResumeLayout(False)
        Me.PropertiesTabPage.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.IValidationBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChildTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditTabControl As System.Windows.Forms.TabControl
    Friend WithEvents PropertiesTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ChildTabPage As System.Windows.Forms.TabPage
    Friend WithEvents APeriodCheckedListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents EnableCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CheckValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CheckTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FieldNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CategoryComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkayButton As System.Windows.Forms.Button
    Friend WithEvents ConditionCollectionTreeView As System.Windows.Forms.TreeView
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents IValidationBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents CustomValidationMessageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
