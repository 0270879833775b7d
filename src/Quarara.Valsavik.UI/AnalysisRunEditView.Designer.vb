<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnalysisRunEditView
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
        Me.MainOKCancelApplyButtonPanel = New Quarara.Core.UI.WinForms.OkCancelApplyButtonPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TitleTextBox = New System.Windows.Forms.TextBox()
        Me.IAnalysisRunBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.FVSGroupingCheckBox = New System.Windows.Forms.CheckBox()
        Me.BySpeciesCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GrossButton = New System.Windows.Forms.RadioButton()
        Me.NetButton = New System.Windows.Forms.RadioButton()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.PlotBasisGroupBox = New System.Windows.Forms.GroupBox()
        Me.ExclusiveRadioButton = New System.Windows.Forms.RadioButton()
        Me.InclusiveRadioButton = New System.Windows.Forms.RadioButton()
        Me.AllRadioButton = New System.Windows.Forms.RadioButton()
        Me.PlotListSelectorPanel = New Quarara.Controls.ListSelector.ListSelectorPanel()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SpecificationCount = New System.Windows.Forms.Label()
        Me.SpecificationAddButton = New System.Windows.Forms.Button()
        Me.SpecificationEditButton = New System.Windows.Forms.Button()
        Me.SpecificationRemoveButton = New System.Windows.Forms.Button()
        Me.SpecificationsListView = New System.Windows.Forms.ListView()
        Me.MeasurementPeriodHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FieldColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ComparatorColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ValueSetColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        CType(Me.IAnalysisRunBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.PlotBasisGroupBox.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainOKCancelApplyButtonPanel
        '
        Me.MainOKCancelApplyButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MainOKCancelApplyButtonPanel.Location = New System.Drawing.Point(0, 484)
        Me.MainOKCancelApplyButtonPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MainOKCancelApplyButtonPanel.Name = "MainOKCancelApplyButtonPanel"
        Me.MainOKCancelApplyButtonPanel.Size = New System.Drawing.Size(570, 29)
        Me.MainOKCancelApplyButtonPanel.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(27, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Title"
        '
        'TitleTextBox
        '
        Me.TitleTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TitleTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IAnalysisRunBindingSource, "Title", True))
        Me.TitleTextBox.Location = New System.Drawing.Point(82, 19)
        Me.TitleTextBox.Name = "TitleTextBox"
        Me.TitleTextBox.Size = New System.Drawing.Size(485, 20)
        Me.TitleTextBox.TabIndex = 1
        '
        'IAnalysisRunBindingSource
        '
        Me.IAnalysisRunBindingSource.DataSource = GetType(Quarara.Business.Valsavik.Analysis.IAnalysisRun)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Description"
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IAnalysisRunBindingSource, "Description", True))
        Me.DescriptionTextBox.Location = New System.Drawing.Point(82, 58)
        Me.DescriptionTextBox.MaxLength = 255
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DescriptionTextBox.Size = New System.Drawing.Size(485, 36)
        Me.DescriptionTextBox.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Footnote One"
        '
        'TextBox3
        '
        Me.TextBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IAnalysisRunBindingSource, "FootNoteOne", True))
        Me.TextBox3.Location = New System.Drawing.Point(83, 19)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(452, 20)
        Me.TextBox3.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 46)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(73, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Footnote Two"
        '
        'TextBox4
        '
        Me.TextBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox4.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IAnalysisRunBindingSource, "FootNoteTwo", True))
        Me.TextBox4.Location = New System.Drawing.Point(83, 43)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(452, 20)
        Me.TextBox4.TabIndex = 3
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(5, 120)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(561, 357)
        Me.TabControl1.TabIndex = 4
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3, 3, 3, 3)
        Me.TabPage3.Size = New System.Drawing.Size(553, 331)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Run Details"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.FVSGroupingCheckBox)
        Me.GroupBox4.Controls.Add(Me.BySpeciesCheckBox)
        Me.GroupBox4.Location = New System.Drawing.Point(285, 154)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox4.Size = New System.Drawing.Size(265, 60)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Run Options"
        '
        'FVSGroupingCheckBox
        '
        Me.FVSGroupingCheckBox.AutoSize = True
        Me.FVSGroupingCheckBox.Enabled = False
        Me.FVSGroupingCheckBox.Location = New System.Drawing.Point(4, 39)
        Me.FVSGroupingCheckBox.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.FVSGroupingCheckBox.Name = "FVSGroupingCheckBox"
        Me.FVSGroupingCheckBox.Size = New System.Drawing.Size(129, 17)
        Me.FVSGroupingCheckBox.TabIndex = 1
        Me.FVSGroupingCheckBox.Text = "Use As FVS Grouping"
        Me.FVSGroupingCheckBox.UseVisualStyleBackColor = True
        '
        'BySpeciesCheckBox
        '
        Me.BySpeciesCheckBox.AutoSize = True
        Me.BySpeciesCheckBox.Enabled = False
        Me.BySpeciesCheckBox.Location = New System.Drawing.Point(4, 17)
        Me.BySpeciesCheckBox.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.BySpeciesCheckBox.Name = "BySpeciesCheckBox"
        Me.BySpeciesCheckBox.Size = New System.Drawing.Size(111, 17)
        Me.BySpeciesCheckBox.TabIndex = 0
        Me.BySpeciesCheckBox.Text = "Group By Species"
        Me.BySpeciesCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.TextBox7)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.TextBox6)
        Me.GroupBox3.Controls.Add(Me.TextBox5)
        Me.GroupBox3.Controls.Add(Me.TextBox2)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(543, 141)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "DBH Class Limit"
        '
        'TextBox7
        '
        Me.TextBox7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox7.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IAnalysisRunBindingSource, "LargeSawMaxDBH", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TextBox7.Location = New System.Drawing.Point(130, 116)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(408, 20)
        Me.TextBox7.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 119)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(107, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Large Saw Max DBH"
        '
        'TextBox6
        '
        Me.TextBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox6.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IAnalysisRunBindingSource, "SmallSawMaxDBH", True))
        Me.TextBox6.Location = New System.Drawing.Point(130, 92)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(408, 20)
        Me.TextBox6.TabIndex = 7
        '
        'TextBox5
        '
        Me.TextBox5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox5.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IAnalysisRunBindingSource, "PoleTimberMaxDBH", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TextBox5.Location = New System.Drawing.Point(130, 67)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(408, 20)
        Me.TextBox5.TabIndex = 5
        '
        'TextBox2
        '
        Me.TextBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IAnalysisRunBindingSource, "SaplingMaxDBH", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TextBox2.Location = New System.Drawing.Point(130, 43)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(408, 20)
        Me.TextBox2.TabIndex = 3
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.IAnalysisRunBindingSource, "SeedlingMaxDBH", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TextBox1.Location = New System.Drawing.Point(130, 19)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(408, 20)
        Me.TextBox1.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 94)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(105, 13)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Small Saw Max DBH"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 70)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Pole Timber Max DBH"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Sapling Max DBH"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Seedling Max DBH"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.TextBox3)
        Me.GroupBox2.Controls.Add(Me.TextBox4)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 227)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(541, 68)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Foot Notes"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GrossButton)
        Me.GroupBox1.Controls.Add(Me.NetButton)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 154)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(274, 59)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Volume Selection"
        '
        'GrossButton
        '
        Me.GrossButton.AutoSize = True
        Me.GrossButton.Location = New System.Drawing.Point(5, 17)
        Me.GrossButton.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GrossButton.Name = "GrossButton"
        Me.GrossButton.Size = New System.Drawing.Size(52, 17)
        Me.GrossButton.TabIndex = 0
        Me.GrossButton.TabStop = True
        Me.GrossButton.Text = "Gross"
        Me.GrossButton.UseVisualStyleBackColor = True
        '
        'NetButton
        '
        Me.NetButton.AutoSize = True
        Me.NetButton.Location = New System.Drawing.Point(5, 37)
        Me.NetButton.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.NetButton.Name = "NetButton"
        Me.NetButton.Size = New System.Drawing.Size(42, 17)
        Me.NetButton.TabIndex = 1
        Me.NetButton.TabStop = True
        Me.NetButton.Text = "Net"
        Me.NetButton.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PlotBasisGroupBox)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3, 3, 3, 3)
        Me.TabPage1.Size = New System.Drawing.Size(553, 331)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Plot Basis"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'PlotBasisGroupBox
        '
        Me.PlotBasisGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PlotBasisGroupBox.Controls.Add(Me.ExclusiveRadioButton)
        Me.PlotBasisGroupBox.Controls.Add(Me.InclusiveRadioButton)
        Me.PlotBasisGroupBox.Controls.Add(Me.AllRadioButton)
        Me.PlotBasisGroupBox.Controls.Add(Me.PlotListSelectorPanel)
        Me.PlotBasisGroupBox.Location = New System.Drawing.Point(6, 6)
        Me.PlotBasisGroupBox.Name = "PlotBasisGroupBox"
        Me.PlotBasisGroupBox.Size = New System.Drawing.Size(212, 321)
        Me.PlotBasisGroupBox.TabIndex = 0
        Me.PlotBasisGroupBox.TabStop = False
        Me.PlotBasisGroupBox.Text = "Plot Basis"
        '
        'ExclusiveRadioButton
        '
        Me.ExclusiveRadioButton.AutoSize = True
        Me.ExclusiveRadioButton.Location = New System.Drawing.Point(136, 19)
        Me.ExclusiveRadioButton.Name = "ExclusiveRadioButton"
        Me.ExclusiveRadioButton.Size = New System.Drawing.Size(70, 17)
        Me.ExclusiveRadioButton.TabIndex = 2
        Me.ExclusiveRadioButton.TabStop = True
        Me.ExclusiveRadioButton.Text = "Exclusive"
        Me.ExclusiveRadioButton.UseVisualStyleBackColor = True
        '
        'InclusiveRadioButton
        '
        Me.InclusiveRadioButton.AutoSize = True
        Me.InclusiveRadioButton.Location = New System.Drawing.Point(63, 19)
        Me.InclusiveRadioButton.Name = "InclusiveRadioButton"
        Me.InclusiveRadioButton.Size = New System.Drawing.Size(67, 17)
        Me.InclusiveRadioButton.TabIndex = 1
        Me.InclusiveRadioButton.TabStop = True
        Me.InclusiveRadioButton.Text = "Inclusive"
        Me.InclusiveRadioButton.UseVisualStyleBackColor = True
        '
        'AllRadioButton
        '
        Me.AllRadioButton.AutoSize = True
        Me.AllRadioButton.Location = New System.Drawing.Point(6, 19)
        Me.AllRadioButton.Name = "AllRadioButton"
        Me.AllRadioButton.Size = New System.Drawing.Size(36, 17)
        Me.AllRadioButton.TabIndex = 0
        Me.AllRadioButton.TabStop = True
        Me.AllRadioButton.Text = "All"
        Me.AllRadioButton.UseVisualStyleBackColor = True
        '
        'PlotListSelectorPanel
        '
        Me.PlotListSelectorPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlotListSelectorPanel.DisplayMember = ""
        Me.PlotListSelectorPanel.Location = New System.Drawing.Point(6, 42)
        Me.PlotListSelectorPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PlotListSelectorPanel.MinimumSize = New System.Drawing.Size(200, 150)
        Me.PlotListSelectorPanel.MoveAllLeftButtonImage = Nothing
        Me.PlotListSelectorPanel.MoveAllRightButtonImage = Nothing
        Me.PlotListSelectorPanel.MoveSelectedLeftButtonImage = Nothing
        Me.PlotListSelectorPanel.MoveSelectedRightButtonImage = Nothing
        Me.PlotListSelectorPanel.Name = "PlotListSelectorPanel"
        Me.PlotListSelectorPanel.RestoreButtonImage = Nothing
        Me.PlotListSelectorPanel.SelectedLabelText = "Selected"
        Me.PlotListSelectorPanel.Size = New System.Drawing.Size(200, 278)
        Me.PlotListSelectorPanel.SourceLabelText = "Available"
        Me.PlotListSelectorPanel.SourceListDataSource = Nothing
        Me.PlotListSelectorPanel.TabIndex = 3
        Me.PlotListSelectorPanel.UseAutoComplete = False
        Me.PlotListSelectorPanel.ValueMember = ""
        '
        'TabPage2
        '
        Me.TabPage2.AutoScroll = True
        Me.TabPage2.Controls.Add(Me.SpecificationCount)
        Me.TabPage2.Controls.Add(Me.SpecificationAddButton)
        Me.TabPage2.Controls.Add(Me.SpecificationEditButton)
        Me.TabPage2.Controls.Add(Me.SpecificationRemoveButton)
        Me.TabPage2.Controls.Add(Me.SpecificationsListView)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3, 3, 3, 3)
        Me.TabPage2.Size = New System.Drawing.Size(553, 331)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Plot Filters"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'SpecificationCount
        '
        Me.SpecificationCount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpecificationCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SpecificationCount.Location = New System.Drawing.Point(6, 280)
        Me.SpecificationCount.Name = "SpecificationCount"
        Me.SpecificationCount.Size = New System.Drawing.Size(543, 20)
        Me.SpecificationCount.TabIndex = 5
        '
        'SpecificationAddButton
        '
        Me.SpecificationAddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpecificationAddButton.Location = New System.Drawing.Point(312, 304)
        Me.SpecificationAddButton.Name = "SpecificationAddButton"
        Me.SpecificationAddButton.Size = New System.Drawing.Size(75, 23)
        Me.SpecificationAddButton.TabIndex = 4
        Me.SpecificationAddButton.Text = "Add"
        Me.SpecificationAddButton.UseVisualStyleBackColor = True
        '
        'SpecificationEditButton
        '
        Me.SpecificationEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpecificationEditButton.Location = New System.Drawing.Point(393, 304)
        Me.SpecificationEditButton.Name = "SpecificationEditButton"
        Me.SpecificationEditButton.Size = New System.Drawing.Size(75, 23)
        Me.SpecificationEditButton.TabIndex = 3
        Me.SpecificationEditButton.Text = "Edit"
        Me.SpecificationEditButton.UseVisualStyleBackColor = True
        '
        'SpecificationRemoveButton
        '
        Me.SpecificationRemoveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpecificationRemoveButton.Location = New System.Drawing.Point(474, 304)
        Me.SpecificationRemoveButton.Name = "SpecificationRemoveButton"
        Me.SpecificationRemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.SpecificationRemoveButton.TabIndex = 2
        Me.SpecificationRemoveButton.Text = "Remove"
        Me.SpecificationRemoveButton.UseVisualStyleBackColor = True
        '
        'SpecificationsListView
        '
        Me.SpecificationsListView.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.SpecificationsListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpecificationsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.MeasurementPeriodHeader, Me.FieldColumnHeader, Me.ComparatorColumnHeader, Me.ValueSetColumnHeader})
        Me.SpecificationsListView.FullRowSelect = True
        Me.SpecificationsListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.SpecificationsListView.HideSelection = False
        Me.SpecificationsListView.Location = New System.Drawing.Point(6, 6)
        Me.SpecificationsListView.MultiSelect = False
        Me.SpecificationsListView.Name = "SpecificationsListView"
        Me.SpecificationsListView.Size = New System.Drawing.Size(544, 271)
        Me.SpecificationsListView.TabIndex = 1
        Me.SpecificationsListView.UseCompatibleStateImageBehavior = False
        Me.SpecificationsListView.View = System.Windows.Forms.View.Details
        '
        'MeasurementPeriodHeader
        '
        Me.MeasurementPeriodHeader.Text = "Year"
        Me.MeasurementPeriodHeader.Width = 47
        '
        'FieldColumnHeader
        '
        Me.FieldColumnHeader.Text = "Field"
        Me.FieldColumnHeader.Width = 229
        '
        'ComparatorColumnHeader
        '
        Me.ComparatorColumnHeader.Text = "Comparator"
        Me.ComparatorColumnHeader.Width = 86
        '
        'ValueSetColumnHeader
        '
        Me.ValueSetColumnHeader.Text = "ValueSet"
        Me.ValueSetColumnHeader.Width = 174
        '
        'AnalysisRunEditView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TitleTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MainOKCancelApplyButtonPanel)
        Me.Name = "AnalysisRunEditView"
        Me.Size = New System.Drawing.Size(570, 513)
        CType(Me.IAnalysisRunBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.PlotBasisGroupBox.ResumeLayout(False)
        Me.PlotBasisGroupBox.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents MainOKCancelApplyButtonPanel As Quarara.Core.UI.WinForms.OkCancelApplyButtonPanel
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents TitleTextBox As System.Windows.Forms.TextBox
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Private WithEvents PlotBasisGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents ExclusiveRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents InclusiveRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents AllRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents PlotListSelectorPanel As Quarara.Controls.ListSelector.ListSelectorPanel
    Private WithEvents TabControl1 As System.Windows.Forms.TabControl
    Private WithEvents TabPage1 As System.Windows.Forms.TabPage
    Private WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents SpecificationsListView As System.Windows.Forms.ListView
    Friend WithEvents SpecificationAddButton As System.Windows.Forms.Button
    Friend WithEvents SpecificationEditButton As System.Windows.Forms.Button
    Friend WithEvents SpecificationRemoveButton As System.Windows.Forms.Button
    Friend WithEvents SpecificationCount As System.Windows.Forms.Label
    Friend WithEvents FieldColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ComparatorColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ValueSetColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents MeasurementPeriodHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents GrossButton As System.Windows.Forms.RadioButton
    Friend WithEvents NetButton As System.Windows.Forms.RadioButton
    Friend WithEvents IAnalysisRunBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents FVSGroupingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BySpeciesCheckBox As System.Windows.Forms.CheckBox

End Class
