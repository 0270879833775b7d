<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotEditView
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
        Dim PlotTypeLabel As System.Windows.Forms.Label
        Dim PlotNumberLabel As System.Windows.Forms.Label
        Dim PerAcreExpansionLabel As System.Windows.Forms.Label
        Dim LandformLabel As System.Windows.Forms.Label
        Dim HabitatTypeLabel As System.Windows.Forms.Label
        Dim SoilCodeLabel As System.Windows.Forms.Label
        Dim SlopePositionLabel As System.Windows.Forms.Label
        Dim SlopePercentLabel As System.Windows.Forms.Label
        Dim AspectLabel As System.Windows.Forms.Label
        Dim ElevationLabel As System.Windows.Forms.Label
        Dim QuadSheetLabel As System.Windows.Forms.Label
        Dim UTMZoneLabel As System.Windows.Forms.Label
        Dim UTMNorthingCoordinateLabel As System.Windows.Forms.Label
        Dim UTMEastingCoordinateLabel As System.Windows.Forms.Label
        Dim CompartmentLabel As System.Windows.Forms.Label
        Dim ManagementUnitLabel As System.Windows.Forms.Label
        Dim CountyCodeLabel As System.Windows.Forms.Label
        Dim StateCodeLabel As System.Windows.Forms.Label
        Me.HeaderTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.UpdateInfoFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CreatedDateLabel = New System.Windows.Forms.Label()
        Me.PlotBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UpdatedDateLabel = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.UpdateByLabel = New System.Windows.Forms.Label()
        Me.HeaderDataPanel = New System.Windows.Forms.Panel()
        Me.PlotTypeValueLabel = New System.Windows.Forms.Label()
        Me.PlotTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.PlotNumberTextBox = New System.Windows.Forms.TextBox()
        Me.PlotDataTabControl = New System.Windows.Forms.TabControl()
        Me.PlotDetailsTabPage = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.PlotSiteInfoGroupBox = New System.Windows.Forms.GroupBox()
        Me.PerAcreExpansionTextBox = New System.Windows.Forms.TextBox()
        Me.LandformTextBox = New System.Windows.Forms.TextBox()
        Me.HabitatTypeTextBox = New System.Windows.Forms.TextBox()
        Me.SoilCodeTextBox = New System.Windows.Forms.TextBox()
        Me.SlopePositionTextBox = New System.Windows.Forms.TextBox()
        Me.SlopePercentTextBox = New System.Windows.Forms.TextBox()
        Me.AspectTextBox = New System.Windows.Forms.TextBox()
        Me.ElevationTextBox = New System.Windows.Forms.TextBox()
        Me.PlotLocationGroupBox = New System.Windows.Forms.GroupBox()
        Me.QuadSheetTextBox = New System.Windows.Forms.TextBox()
        Me.UTMZoneTextBox = New System.Windows.Forms.TextBox()
        Me.UTMNorthingCoordinateTextBox = New System.Windows.Forms.TextBox()
        Me.UTMEastingCoordinateTextBox = New System.Windows.Forms.TextBox()
        Me.CompartmentTextBox = New System.Windows.Forms.TextBox()
        Me.ManagementUnitTextBox = New System.Windows.Forms.TextBox()
        Me.CountyCodeTextBox = New System.Windows.Forms.TextBox()
        Me.StateCodeTextBox = New System.Windows.Forms.TextBox()
        Me.PlotMeasurementsTabPage = New System.Windows.Forms.TabPage()
        Me.PlotTreesTabPage = New System.Windows.Forms.TabPage()
        Me.TreeGroupBox = New System.Windows.Forms.GroupBox()
        Me.TreeDataGroupBox = New System.Windows.Forms.GroupBox()
        Me.TreeDataPanel = New System.Windows.Forms.Panel()
        Me.TreeListView = New System.Windows.Forms.ListView()
        Me.TreeDescriptionColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TreeAddButton = New System.Windows.Forms.Button()
        Me.TreeEditButton = New System.Windows.Forms.Button()
        Me.PlotRegenTabPage = New System.Windows.Forms.TabPage()
        Me.RegenGroupBox = New System.Windows.Forms.GroupBox()
        Me.RegenDeleteButton = New System.Windows.Forms.Button()
        Me.RegenDataGroupBox = New System.Windows.Forms.GroupBox()
        Me.RegenDataPanel = New System.Windows.Forms.Panel()
        Me.RegenListView = New System.Windows.Forms.ListView()
        Me.RegenDescriptionColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RegenAddButton = New System.Windows.Forms.Button()
        Me.RegenEditButton = New System.Windows.Forms.Button()
        Me.MainButtonsPanel = New System.Windows.Forms.Panel()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelEntryButton = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.PlotTreesBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        PlotTypeLabel = New System.Windows.Forms.Label()
        PlotNumberLabel = New System.Windows.Forms.Label()
        PerAcreExpansionLabel = New System.Windows.Forms.Label()
        LandformLabel = New System.Windows.Forms.Label()
        HabitatTypeLabel = New System.Windows.Forms.Label()
        SoilCodeLabel = New System.Windows.Forms.Label()
        SlopePositionLabel = New System.Windows.Forms.Label()
        SlopePercentLabel = New System.Windows.Forms.Label()
        AspectLabel = New System.Windows.Forms.Label()
        ElevationLabel = New System.Windows.Forms.Label()
        QuadSheetLabel = New System.Windows.Forms.Label()
        UTMZoneLabel = New System.Windows.Forms.Label()
        UTMNorthingCoordinateLabel = New System.Windows.Forms.Label()
        UTMEastingCoordinateLabel = New System.Windows.Forms.Label()
        CompartmentLabel = New System.Windows.Forms.Label()
        ManagementUnitLabel = New System.Windows.Forms.Label()
        CountyCodeLabel = New System.Windows.Forms.Label()
        StateCodeLabel = New System.Windows.Forms.Label()
        Me.HeaderTableLayoutPanel.SuspendLayout()
        Me.UpdateInfoFlowLayoutPanel.SuspendLayout()
        CType(Me.PlotBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HeaderDataPanel.SuspendLayout()
        Me.PlotDataTabControl.SuspendLayout()
        Me.PlotDetailsTabPage.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PlotSiteInfoGroupBox.SuspendLayout()
        Me.PlotLocationGroupBox.SuspendLayout()
        Me.PlotTreesTabPage.SuspendLayout()
        Me.TreeGroupBox.SuspendLayout()
        Me.TreeDataGroupBox.SuspendLayout()
        Me.PlotRegenTabPage.SuspendLayout()
        Me.RegenGroupBox.SuspendLayout()
        Me.RegenDataGroupBox.SuspendLayout()
        Me.MainButtonsPanel.SuspendLayout()
        CType(Me.PlotTreesBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PlotTypeLabel
        '
        PlotTypeLabel.AutoSize = True
        PlotTypeLabel.Location = New System.Drawing.Point(16, 32)
        PlotTypeLabel.Name = "PlotTypeLabel"
        PlotTypeLabel.Size = New System.Drawing.Size(52, 13)
        PlotTypeLabel.TabIndex = 8
        PlotTypeLabel.Text = "Plot Type"
        '
        'PlotNumberLabel
        '
        PlotNumberLabel.AutoSize = True
        PlotNumberLabel.Location = New System.Drawing.Point(6, 6)
        PlotNumberLabel.Name = "PlotNumberLabel"
        PlotNumberLabel.Size = New System.Drawing.Size(65, 13)
        PlotNumberLabel.TabIndex = 6
        PlotNumberLabel.Text = "Plot Number"
        '
        'PerAcreExpansionLabel
        '
        PerAcreExpansionLabel.AutoSize = True
        PerAcreExpansionLabel.Location = New System.Drawing.Point(6, 204)
        PerAcreExpansionLabel.Name = "PerAcreExpansionLabel"
        PerAcreExpansionLabel.Size = New System.Drawing.Size(100, 13)
        PerAcreExpansionLabel.TabIndex = 14
        PerAcreExpansionLabel.Text = "Per Acre Expansion"
        '
        'LandformLabel
        '
        LandformLabel.AutoSize = True
        LandformLabel.Location = New System.Drawing.Point(6, 178)
        LandformLabel.Name = "LandformLabel"
        LandformLabel.Size = New System.Drawing.Size(51, 13)
        LandformLabel.TabIndex = 12
        LandformLabel.Text = "Landform"
        '
        'HabitatTypeLabel
        '
        HabitatTypeLabel.AutoSize = True
        HabitatTypeLabel.Location = New System.Drawing.Point(6, 152)
        HabitatTypeLabel.Name = "HabitatTypeLabel"
        HabitatTypeLabel.Size = New System.Drawing.Size(68, 13)
        HabitatTypeLabel.TabIndex = 10
        HabitatTypeLabel.Text = "Habitat Type"
        '
        'SoilCodeLabel
        '
        SoilCodeLabel.AutoSize = True
        SoilCodeLabel.Location = New System.Drawing.Point(6, 126)
        SoilCodeLabel.Name = "SoilCodeLabel"
        SoilCodeLabel.Size = New System.Drawing.Size(52, 13)
        SoilCodeLabel.TabIndex = 8
        SoilCodeLabel.Text = "Soil Code"
        '
        'SlopePositionLabel
        '
        SlopePositionLabel.AutoSize = True
        SlopePositionLabel.Location = New System.Drawing.Point(6, 100)
        SlopePositionLabel.Name = "SlopePositionLabel"
        SlopePositionLabel.Size = New System.Drawing.Size(74, 13)
        SlopePositionLabel.TabIndex = 6
        SlopePositionLabel.Text = "Slope Position"
        '
        'SlopePercentLabel
        '
        SlopePercentLabel.AutoSize = True
        SlopePercentLabel.Location = New System.Drawing.Point(6, 74)
        SlopePercentLabel.Name = "SlopePercentLabel"
        SlopePercentLabel.Size = New System.Drawing.Size(74, 13)
        SlopePercentLabel.TabIndex = 4
        SlopePercentLabel.Text = "Slope Percent"
        '
        'AspectLabel
        '
        AspectLabel.AutoSize = True
        AspectLabel.Location = New System.Drawing.Point(6, 48)
        AspectLabel.Name = "AspectLabel"
        AspectLabel.Size = New System.Drawing.Size(40, 13)
        AspectLabel.TabIndex = 2
        AspectLabel.Text = "Aspect"
        '
        'ElevationLabel
        '
        ElevationLabel.AutoSize = True
        ElevationLabel.Location = New System.Drawing.Point(6, 22)
        ElevationLabel.Name = "ElevationLabel"
        ElevationLabel.Size = New System.Drawing.Size(51, 13)
        ElevationLabel.TabIndex = 0
        ElevationLabel.Text = "Elevation"
        '
        'QuadSheetLabel
        '
        QuadSheetLabel.AutoSize = True
        QuadSheetLabel.Location = New System.Drawing.Point(6, 204)
        QuadSheetLabel.Name = "QuadSheetLabel"
        QuadSheetLabel.Size = New System.Drawing.Size(64, 13)
        QuadSheetLabel.TabIndex = 14
        QuadSheetLabel.Text = "Quad Sheet"
        '
        'UTMZoneLabel
        '
        UTMZoneLabel.AutoSize = True
        UTMZoneLabel.Location = New System.Drawing.Point(6, 178)
        UTMZoneLabel.Name = "UTMZoneLabel"
        UTMZoneLabel.Size = New System.Drawing.Size(59, 13)
        UTMZoneLabel.TabIndex = 13
        UTMZoneLabel.Text = "UTM Zone"
        '
        'UTMNorthingCoordinateLabel
        '
        UTMNorthingCoordinateLabel.AutoSize = True
        UTMNorthingCoordinateLabel.Location = New System.Drawing.Point(6, 152)
        UTMNorthingCoordinateLabel.Name = "UTMNorthingCoordinateLabel"
        UTMNorthingCoordinateLabel.Size = New System.Drawing.Size(128, 13)
        UTMNorthingCoordinateLabel.TabIndex = 12
        UTMNorthingCoordinateLabel.Text = "UTM Northing Coordinate"
        '
        'UTMEastingCoordinateLabel
        '
        UTMEastingCoordinateLabel.AutoSize = True
        UTMEastingCoordinateLabel.Location = New System.Drawing.Point(6, 126)
        UTMEastingCoordinateLabel.Name = "UTMEastingCoordinateLabel"
        UTMEastingCoordinateLabel.Size = New System.Drawing.Size(123, 13)
        UTMEastingCoordinateLabel.TabIndex = 11
        UTMEastingCoordinateLabel.Text = "UTM Easting Coordinate"
        '
        'CompartmentLabel
        '
        CompartmentLabel.AutoSize = True
        CompartmentLabel.Location = New System.Drawing.Point(6, 100)
        CompartmentLabel.Name = "CompartmentLabel"
        CompartmentLabel.Size = New System.Drawing.Size(69, 13)
        CompartmentLabel.TabIndex = 8
        CompartmentLabel.Text = "Compartment"
        '
        'ManagementUnitLabel
        '
        ManagementUnitLabel.AutoSize = True
        ManagementUnitLabel.Location = New System.Drawing.Point(6, 74)
        ManagementUnitLabel.Name = "ManagementUnitLabel"
        ManagementUnitLabel.Size = New System.Drawing.Size(91, 13)
        ManagementUnitLabel.TabIndex = 0
        ManagementUnitLabel.Text = "Management Unit"
        '
        'CountyCodeLabel
        '
        CountyCodeLabel.AutoSize = True
        CountyCodeLabel.Location = New System.Drawing.Point(6, 48)
        CountyCodeLabel.Name = "CountyCodeLabel"
        CountyCodeLabel.Size = New System.Drawing.Size(68, 13)
        CountyCodeLabel.TabIndex = 6
        CountyCodeLabel.Text = "County Code"
        '
        'StateCodeLabel
        '
        StateCodeLabel.AutoSize = True
        StateCodeLabel.Location = New System.Drawing.Point(6, 22)
        StateCodeLabel.Name = "StateCodeLabel"
        StateCodeLabel.Size = New System.Drawing.Size(60, 13)
        StateCodeLabel.TabIndex = 0
        StateCodeLabel.Text = "State Code"
        '
        'HeaderTableLayoutPanel
        '
        Me.HeaderTableLayoutPanel.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.OutsetDouble
        Me.HeaderTableLayoutPanel.ColumnCount = 2
        Me.HeaderTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HeaderTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 258.0!))
        Me.HeaderTableLayoutPanel.Controls.Add(Me.UpdateInfoFlowLayoutPanel, 1, 0)
        Me.HeaderTableLayoutPanel.Controls.Add(Me.HeaderDataPanel, 0, 0)
        Me.HeaderTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderTableLayoutPanel.Name = "HeaderTableLayoutPanel"
        Me.HeaderTableLayoutPanel.RowCount = 1
        Me.HeaderTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HeaderTableLayoutPanel.Size = New System.Drawing.Size(500, 100)
        Me.HeaderTableLayoutPanel.TabIndex = 39
        '
        'UpdateInfoFlowLayoutPanel
        '
        Me.UpdateInfoFlowLayoutPanel.Controls.Add(Me.Label1)
        Me.UpdateInfoFlowLayoutPanel.Controls.Add(Me.CreatedDateLabel)
        Me.UpdateInfoFlowLayoutPanel.Controls.Add(Me.Label2)
        Me.UpdateInfoFlowLayoutPanel.Controls.Add(Me.UpdatedDateLabel)
        Me.UpdateInfoFlowLayoutPanel.Controls.Add(Me.Label3)
        Me.UpdateInfoFlowLayoutPanel.Controls.Add(Me.UpdateByLabel)
        Me.UpdateInfoFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UpdateInfoFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.UpdateInfoFlowLayoutPanel.Location = New System.Drawing.Point(242, 6)
        Me.UpdateInfoFlowLayoutPanel.Name = "UpdateInfoFlowLayoutPanel"
        Me.UpdateInfoFlowLayoutPanel.Size = New System.Drawing.Size(252, 88)
        Me.UpdateInfoFlowLayoutPanel.TabIndex = 38
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "Created:"
        '
        'CreatedDateLabel
        '
        Me.CreatedDateLabel.AutoSize = True
        Me.CreatedDateLabel.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "CreatedDate", True))
        Me.CreatedDateLabel.Location = New System.Drawing.Point(18, 13)
        Me.CreatedDateLabel.Margin = New System.Windows.Forms.Padding(18, 0, 3, 0)
        Me.CreatedDateLabel.Name = "CreatedDateLabel"
        Me.CreatedDateLabel.Size = New System.Drawing.Size(44, 13)
        Me.CreatedDateLabel.TabIndex = 37
        Me.CreatedDateLabel.Text = "Created"
        '
        'PlotBindingSource
        '
        Me.PlotBindingSource.DataSource = GetType(Quarara.Business.Valsavik.Inventory.IPlot)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Updated:"
        '
        'UpdatedDateLabel
        '
        Me.UpdatedDateLabel.AutoSize = True
        Me.UpdatedDateLabel.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "UpdatedDate", True))
        Me.UpdatedDateLabel.Location = New System.Drawing.Point(18, 39)
        Me.UpdatedDateLabel.Margin = New System.Windows.Forms.Padding(18, 0, 3, 0)
        Me.UpdatedDateLabel.Name = "UpdatedDateLabel"
        Me.UpdatedDateLabel.Size = New System.Drawing.Size(48, 13)
        Me.UpdatedDateLabel.TabIndex = 40
        Me.UpdatedDateLabel.Text = "Updated"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(22, 13)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "By:"
        '
        'UpdateByLabel
        '
        Me.UpdateByLabel.AutoSize = True
        Me.UpdateByLabel.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "LastUpdateUser", True))
        Me.UpdateByLabel.Location = New System.Drawing.Point(18, 65)
        Me.UpdateByLabel.Margin = New System.Windows.Forms.Padding(18, 0, 3, 0)
        Me.UpdateByLabel.Name = "UpdateByLabel"
        Me.UpdateByLabel.Size = New System.Drawing.Size(49, 13)
        Me.UpdateByLabel.TabIndex = 42
        Me.UpdateByLabel.Text = "UpdUser"
        '
        'HeaderDataPanel
        '
        Me.HeaderDataPanel.Controls.Add(Me.PlotTypeValueLabel)
        Me.HeaderDataPanel.Controls.Add(Me.PlotTypeComboBox)
        Me.HeaderDataPanel.Controls.Add(PlotTypeLabel)
        Me.HeaderDataPanel.Controls.Add(PlotNumberLabel)
        Me.HeaderDataPanel.Controls.Add(Me.PlotNumberTextBox)
        Me.HeaderDataPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderDataPanel.Location = New System.Drawing.Point(6, 6)
        Me.HeaderDataPanel.Name = "HeaderDataPanel"
        Me.HeaderDataPanel.Size = New System.Drawing.Size(227, 88)
        Me.HeaderDataPanel.TabIndex = 39
        '
        'PlotTypeValueLabel
        '
        Me.PlotTypeValueLabel.AutoSize = True
        Me.PlotTypeValueLabel.Location = New System.Drawing.Point(182, 32)
        Me.PlotTypeValueLabel.Name = "PlotTypeValueLabel"
        Me.PlotTypeValueLabel.Size = New System.Drawing.Size(102, 13)
        Me.PlotTypeValueLabel.TabIndex = 11
        Me.PlotTypeValueLabel.Text = "PlotTypeValueLabel"
        '
        'PlotTypeComboBox
        '
        Me.PlotTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlotTypeComboBox.FormattingEnabled = True
        Me.PlotTypeComboBox.Location = New System.Drawing.Point(76, 29)
        Me.PlotTypeComboBox.Name = "PlotTypeComboBox"
        Me.PlotTypeComboBox.Size = New System.Drawing.Size(100, 21)
        Me.PlotTypeComboBox.TabIndex = 10
        '
        'PlotNumberTextBox
        '
        Me.PlotNumberTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "PlotNumber", True))
        Me.PlotNumberTextBox.Location = New System.Drawing.Point(76, 3)
        Me.PlotNumberTextBox.Name = "PlotNumberTextBox"
        Me.PlotNumberTextBox.Size = New System.Drawing.Size(100, 20)
        Me.PlotNumberTextBox.TabIndex = 7
        '
        'PlotDataTabControl
        '
        Me.PlotDataTabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PlotDataTabControl.Controls.Add(Me.PlotDetailsTabPage)
        Me.PlotDataTabControl.Controls.Add(Me.PlotMeasurementsTabPage)
        Me.PlotDataTabControl.Controls.Add(Me.PlotTreesTabPage)
        Me.PlotDataTabControl.Controls.Add(Me.PlotRegenTabPage)
        Me.PlotDataTabControl.Location = New System.Drawing.Point(3, 106)
        Me.PlotDataTabControl.Name = "PlotDataTabControl"
        Me.PlotDataTabControl.SelectedIndex = 0
        Me.PlotDataTabControl.Size = New System.Drawing.Size(494, 268)
        Me.PlotDataTabControl.TabIndex = 40
        '
        'PlotDetailsTabPage
        '
        Me.PlotDetailsTabPage.AutoScroll = True
        Me.PlotDetailsTabPage.Controls.Add(Me.TableLayoutPanel1)
        Me.PlotDetailsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.PlotDetailsTabPage.Name = "PlotDetailsTabPage"
        Me.PlotDetailsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.PlotDetailsTabPage.Size = New System.Drawing.Size(486, 242)
        Me.PlotDetailsTabPage.TabIndex = 3
        Me.PlotDetailsTabPage.Text = "Plot"
        Me.PlotDetailsTabPage.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PlotSiteInfoGroupBox, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PlotLocationGroupBox, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(480, 236)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'PlotSiteInfoGroupBox
        '
        Me.PlotSiteInfoGroupBox.Controls.Add(PerAcreExpansionLabel)
        Me.PlotSiteInfoGroupBox.Controls.Add(Me.PerAcreExpansionTextBox)
        Me.PlotSiteInfoGroupBox.Controls.Add(LandformLabel)
        Me.PlotSiteInfoGroupBox.Controls.Add(Me.LandformTextBox)
        Me.PlotSiteInfoGroupBox.Controls.Add(HabitatTypeLabel)
        Me.PlotSiteInfoGroupBox.Controls.Add(Me.HabitatTypeTextBox)
        Me.PlotSiteInfoGroupBox.Controls.Add(SoilCodeLabel)
        Me.PlotSiteInfoGroupBox.Controls.Add(Me.SoilCodeTextBox)
        Me.PlotSiteInfoGroupBox.Controls.Add(SlopePositionLabel)
        Me.PlotSiteInfoGroupBox.Controls.Add(Me.SlopePositionTextBox)
        Me.PlotSiteInfoGroupBox.Controls.Add(SlopePercentLabel)
        Me.PlotSiteInfoGroupBox.Controls.Add(Me.SlopePercentTextBox)
        Me.PlotSiteInfoGroupBox.Controls.Add(AspectLabel)
        Me.PlotSiteInfoGroupBox.Controls.Add(Me.AspectTextBox)
        Me.PlotSiteInfoGroupBox.Controls.Add(ElevationLabel)
        Me.PlotSiteInfoGroupBox.Controls.Add(Me.ElevationTextBox)
        Me.PlotSiteInfoGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlotSiteInfoGroupBox.Location = New System.Drawing.Point(243, 3)
        Me.PlotSiteInfoGroupBox.Name = "PlotSiteInfoGroupBox"
        Me.PlotSiteInfoGroupBox.Size = New System.Drawing.Size(234, 230)
        Me.PlotSiteInfoGroupBox.TabIndex = 7
        Me.PlotSiteInfoGroupBox.TabStop = False
        Me.PlotSiteInfoGroupBox.Text = "Site Information"
        '
        'PerAcreExpansionTextBox
        '
        Me.PerAcreExpansionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PerAcreExpansionTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "PerAcreExpansion", True))
        Me.PerAcreExpansionTextBox.Location = New System.Drawing.Point(115, 201)
        Me.PerAcreExpansionTextBox.Name = "PerAcreExpansionTextBox"
        Me.PerAcreExpansionTextBox.Size = New System.Drawing.Size(112, 20)
        Me.PerAcreExpansionTextBox.TabIndex = 15
        '
        'LandformTextBox
        '
        Me.LandformTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LandformTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "Landform", True))
        Me.LandformTextBox.Location = New System.Drawing.Point(115, 175)
        Me.LandformTextBox.Name = "LandformTextBox"
        Me.LandformTextBox.Size = New System.Drawing.Size(112, 20)
        Me.LandformTextBox.TabIndex = 13
        '
        'HabitatTypeTextBox
        '
        Me.HabitatTypeTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HabitatTypeTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "HabitatType", True))
        Me.HabitatTypeTextBox.Location = New System.Drawing.Point(115, 149)
        Me.HabitatTypeTextBox.Name = "HabitatTypeTextBox"
        Me.HabitatTypeTextBox.Size = New System.Drawing.Size(112, 20)
        Me.HabitatTypeTextBox.TabIndex = 11
        '
        'SoilCodeTextBox
        '
        Me.SoilCodeTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SoilCodeTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "SoilCode", True))
        Me.SoilCodeTextBox.Location = New System.Drawing.Point(115, 123)
        Me.SoilCodeTextBox.Name = "SoilCodeTextBox"
        Me.SoilCodeTextBox.Size = New System.Drawing.Size(112, 20)
        Me.SoilCodeTextBox.TabIndex = 9
        '
        'SlopePositionTextBox
        '
        Me.SlopePositionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SlopePositionTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "SlopePosition", True))
        Me.SlopePositionTextBox.Location = New System.Drawing.Point(115, 97)
        Me.SlopePositionTextBox.Name = "SlopePositionTextBox"
        Me.SlopePositionTextBox.Size = New System.Drawing.Size(112, 20)
        Me.SlopePositionTextBox.TabIndex = 7
        '
        'SlopePercentTextBox
        '
        Me.SlopePercentTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SlopePercentTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "SlopePercent", True))
        Me.SlopePercentTextBox.Location = New System.Drawing.Point(115, 71)
        Me.SlopePercentTextBox.Name = "SlopePercentTextBox"
        Me.SlopePercentTextBox.Size = New System.Drawing.Size(112, 20)
        Me.SlopePercentTextBox.TabIndex = 5
        '
        'AspectTextBox
        '
        Me.AspectTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AspectTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "Aspect", True))
        Me.AspectTextBox.Location = New System.Drawing.Point(115, 45)
        Me.AspectTextBox.Name = "AspectTextBox"
        Me.AspectTextBox.Size = New System.Drawing.Size(112, 20)
        Me.AspectTextBox.TabIndex = 3
        '
        'ElevationTextBox
        '
        Me.ElevationTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ElevationTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "Elevation", True))
        Me.ElevationTextBox.Location = New System.Drawing.Point(115, 19)
        Me.ElevationTextBox.Name = "ElevationTextBox"
        Me.ElevationTextBox.Size = New System.Drawing.Size(112, 20)
        Me.ElevationTextBox.TabIndex = 1
        '
        'PlotLocationGroupBox
        '
        Me.PlotLocationGroupBox.Controls.Add(QuadSheetLabel)
        Me.PlotLocationGroupBox.Controls.Add(Me.QuadSheetTextBox)
        Me.PlotLocationGroupBox.Controls.Add(UTMZoneLabel)
        Me.PlotLocationGroupBox.Controls.Add(Me.UTMZoneTextBox)
        Me.PlotLocationGroupBox.Controls.Add(UTMNorthingCoordinateLabel)
        Me.PlotLocationGroupBox.Controls.Add(Me.UTMNorthingCoordinateTextBox)
        Me.PlotLocationGroupBox.Controls.Add(UTMEastingCoordinateLabel)
        Me.PlotLocationGroupBox.Controls.Add(Me.UTMEastingCoordinateTextBox)
        Me.PlotLocationGroupBox.Controls.Add(CompartmentLabel)
        Me.PlotLocationGroupBox.Controls.Add(Me.CompartmentTextBox)
        Me.PlotLocationGroupBox.Controls.Add(ManagementUnitLabel)
        Me.PlotLocationGroupBox.Controls.Add(Me.ManagementUnitTextBox)
        Me.PlotLocationGroupBox.Controls.Add(CountyCodeLabel)
        Me.PlotLocationGroupBox.Controls.Add(Me.CountyCodeTextBox)
        Me.PlotLocationGroupBox.Controls.Add(StateCodeLabel)
        Me.PlotLocationGroupBox.Controls.Add(Me.StateCodeTextBox)
        Me.PlotLocationGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlotLocationGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.PlotLocationGroupBox.Name = "PlotLocationGroupBox"
        Me.PlotLocationGroupBox.Size = New System.Drawing.Size(234, 230)
        Me.PlotLocationGroupBox.TabIndex = 1
        Me.PlotLocationGroupBox.TabStop = False
        Me.PlotLocationGroupBox.Text = "Location"
        '
        'QuadSheetTextBox
        '
        Me.QuadSheetTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QuadSheetTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "QuadSheet", True))
        Me.QuadSheetTextBox.Location = New System.Drawing.Point(138, 201)
        Me.QuadSheetTextBox.Name = "QuadSheetTextBox"
        Me.QuadSheetTextBox.Size = New System.Drawing.Size(90, 20)
        Me.QuadSheetTextBox.TabIndex = 7
        '
        'UTMZoneTextBox
        '
        Me.UTMZoneTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UTMZoneTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "UTMZone", True))
        Me.UTMZoneTextBox.Location = New System.Drawing.Point(138, 175)
        Me.UTMZoneTextBox.Name = "UTMZoneTextBox"
        Me.UTMZoneTextBox.Size = New System.Drawing.Size(90, 20)
        Me.UTMZoneTextBox.TabIndex = 6
        '
        'UTMNorthingCoordinateTextBox
        '
        Me.UTMNorthingCoordinateTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UTMNorthingCoordinateTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "UTMNorthingCoordinate", True))
        Me.UTMNorthingCoordinateTextBox.Location = New System.Drawing.Point(138, 149)
        Me.UTMNorthingCoordinateTextBox.Name = "UTMNorthingCoordinateTextBox"
        Me.UTMNorthingCoordinateTextBox.Size = New System.Drawing.Size(90, 20)
        Me.UTMNorthingCoordinateTextBox.TabIndex = 5
        '
        'UTMEastingCoordinateTextBox
        '
        Me.UTMEastingCoordinateTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UTMEastingCoordinateTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "UTMEastingCoordinate", True))
        Me.UTMEastingCoordinateTextBox.Location = New System.Drawing.Point(138, 123)
        Me.UTMEastingCoordinateTextBox.Name = "UTMEastingCoordinateTextBox"
        Me.UTMEastingCoordinateTextBox.Size = New System.Drawing.Size(90, 20)
        Me.UTMEastingCoordinateTextBox.TabIndex = 4
        '
        'CompartmentTextBox
        '
        Me.CompartmentTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CompartmentTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "Compartment", True))
        Me.CompartmentTextBox.Location = New System.Drawing.Point(138, 97)
        Me.CompartmentTextBox.Name = "CompartmentTextBox"
        Me.CompartmentTextBox.Size = New System.Drawing.Size(90, 20)
        Me.CompartmentTextBox.TabIndex = 3
        '
        'ManagementUnitTextBox
        '
        Me.ManagementUnitTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManagementUnitTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "ManagementUnit", True))
        Me.ManagementUnitTextBox.Location = New System.Drawing.Point(138, 71)
        Me.ManagementUnitTextBox.Name = "ManagementUnitTextBox"
        Me.ManagementUnitTextBox.Size = New System.Drawing.Size(90, 20)
        Me.ManagementUnitTextBox.TabIndex = 2
        '
        'CountyCodeTextBox
        '
        Me.CountyCodeTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CountyCodeTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "CountyCode", True))
        Me.CountyCodeTextBox.Location = New System.Drawing.Point(138, 45)
        Me.CountyCodeTextBox.Name = "CountyCodeTextBox"
        Me.CountyCodeTextBox.Size = New System.Drawing.Size(90, 20)
        Me.CountyCodeTextBox.TabIndex = 1
        '
        'StateCodeTextBox
        '
        Me.StateCodeTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StateCodeTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.PlotBindingSource, "StateCode", True))
        Me.StateCodeTextBox.Location = New System.Drawing.Point(138, 19)
        Me.StateCodeTextBox.Name = "StateCodeTextBox"
        Me.StateCodeTextBox.Size = New System.Drawing.Size(90, 20)
        Me.StateCodeTextBox.TabIndex = 0
        '
        'PlotMeasurementsTabPage
        '
        Me.PlotMeasurementsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.PlotMeasurementsTabPage.Name = "PlotMeasurementsTabPage"
        Me.PlotMeasurementsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.PlotMeasurementsTabPage.Size = New System.Drawing.Size(486, 242)
        Me.PlotMeasurementsTabPage.TabIndex = 0
        Me.PlotMeasurementsTabPage.Text = "Plot Measurements"
        Me.PlotMeasurementsTabPage.UseVisualStyleBackColor = True
        '
        'PlotTreesTabPage
        '
        Me.PlotTreesTabPage.Controls.Add(Me.TreeGroupBox)
        Me.PlotTreesTabPage.Location = New System.Drawing.Point(4, 22)
        Me.PlotTreesTabPage.Name = "PlotTreesTabPage"
        Me.PlotTreesTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.PlotTreesTabPage.Size = New System.Drawing.Size(486, 242)
        Me.PlotTreesTabPage.TabIndex = 1
        Me.PlotTreesTabPage.Text = "Tree Data"
        Me.PlotTreesTabPage.UseVisualStyleBackColor = True
        '
        'TreeGroupBox
        '
        Me.TreeGroupBox.Controls.Add(Me.TreeDataGroupBox)
        Me.TreeGroupBox.Controls.Add(Me.TreeListView)
        Me.TreeGroupBox.Controls.Add(Me.TreeAddButton)
        Me.TreeGroupBox.Controls.Add(Me.TreeEditButton)
        Me.TreeGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.TreeGroupBox.Name = "TreeGroupBox"
        Me.TreeGroupBox.Size = New System.Drawing.Size(480, 236)
        Me.TreeGroupBox.TabIndex = 0
        Me.TreeGroupBox.TabStop = False
        '
        'TreeDataGroupBox
        '
        Me.TreeDataGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeDataGroupBox.Controls.Add(Me.TreeDataPanel)
        Me.TreeDataGroupBox.Location = New System.Drawing.Point(212, 19)
        Me.TreeDataGroupBox.Name = "TreeDataGroupBox"
        Me.TreeDataGroupBox.Size = New System.Drawing.Size(262, 212)
        Me.TreeDataGroupBox.TabIndex = 5
        Me.TreeDataGroupBox.TabStop = False
        '
        'TreeDataPanel
        '
        Me.TreeDataPanel.AutoScroll = True
        Me.TreeDataPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeDataPanel.Location = New System.Drawing.Point(3, 16)
        Me.TreeDataPanel.Name = "TreeDataPanel"
        Me.TreeDataPanel.Size = New System.Drawing.Size(256, 193)
        Me.TreeDataPanel.TabIndex = 5
        '
        'TreeListView
        '
        Me.TreeListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TreeListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.TreeDescriptionColumnHeader})
        Me.TreeListView.FullRowSelect = True
        Me.TreeListView.HideSelection = False
        Me.TreeListView.Location = New System.Drawing.Point(6, 19)
        Me.TreeListView.MultiSelect = False
        Me.TreeListView.Name = "TreeListView"
        Me.TreeListView.Size = New System.Drawing.Size(200, 182)
        Me.TreeListView.TabIndex = 3
        Me.TreeListView.UseCompatibleStateImageBehavior = False
        Me.TreeListView.View = System.Windows.Forms.View.Details
        '
        'TreeDescriptionColumnHeader
        '
        Me.TreeDescriptionColumnHeader.Text = "Tree Description"
        Me.TreeDescriptionColumnHeader.Width = 423
        '
        'TreeAddButton
        '
        Me.TreeAddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TreeAddButton.Location = New System.Drawing.Point(156, 208)
        Me.TreeAddButton.Name = "TreeAddButton"
        Me.TreeAddButton.Size = New System.Drawing.Size(50, 23)
        Me.TreeAddButton.TabIndex = 2
        Me.TreeAddButton.Text = "Add"
        Me.TreeAddButton.UseVisualStyleBackColor = True
        '
        'TreeEditButton
        '
        Me.TreeEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TreeEditButton.Location = New System.Drawing.Point(100, 208)
        Me.TreeEditButton.Name = "TreeEditButton"
        Me.TreeEditButton.Size = New System.Drawing.Size(50, 23)
        Me.TreeEditButton.TabIndex = 1
        Me.TreeEditButton.Text = "Edit"
        Me.TreeEditButton.UseVisualStyleBackColor = True
        '
        'PlotRegenTabPage
        '
        Me.PlotRegenTabPage.Controls.Add(Me.RegenGroupBox)
        Me.PlotRegenTabPage.Location = New System.Drawing.Point(4, 22)
        Me.PlotRegenTabPage.Name = "PlotRegenTabPage"
        Me.PlotRegenTabPage.Size = New System.Drawing.Size(486, 242)
        Me.PlotRegenTabPage.TabIndex = 2
        Me.PlotRegenTabPage.Text = "Regen Data"
        Me.PlotRegenTabPage.UseVisualStyleBackColor = True
        '
        'RegenGroupBox
        '
        Me.RegenGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RegenGroupBox.Controls.Add(Me.RegenDeleteButton)
        Me.RegenGroupBox.Controls.Add(Me.RegenDataGroupBox)
        Me.RegenGroupBox.Controls.Add(Me.RegenListView)
        Me.RegenGroupBox.Controls.Add(Me.RegenAddButton)
        Me.RegenGroupBox.Controls.Add(Me.RegenEditButton)
        Me.RegenGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.RegenGroupBox.Name = "RegenGroupBox"
        Me.RegenGroupBox.Size = New System.Drawing.Size(478, 236)
        Me.RegenGroupBox.TabIndex = 4
        Me.RegenGroupBox.TabStop = False
        '
        'RegenDeleteButton
        '
        Me.RegenDeleteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RegenDeleteButton.Location = New System.Drawing.Point(44, 207)
        Me.RegenDeleteButton.Name = "RegenDeleteButton"
        Me.RegenDeleteButton.Size = New System.Drawing.Size(50, 23)
        Me.RegenDeleteButton.TabIndex = 1
        Me.RegenDeleteButton.Text = "Delete"
        Me.RegenDeleteButton.UseVisualStyleBackColor = True
        '
        'RegenDataGroupBox
        '
        Me.RegenDataGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RegenDataGroupBox.Controls.Add(Me.RegenDataPanel)
        Me.RegenDataGroupBox.Location = New System.Drawing.Point(212, 19)
        Me.RegenDataGroupBox.Name = "RegenDataGroupBox"
        Me.RegenDataGroupBox.Size = New System.Drawing.Size(260, 211)
        Me.RegenDataGroupBox.TabIndex = 4
        Me.RegenDataGroupBox.TabStop = False
        '
        'RegenDataPanel
        '
        Me.RegenDataPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RegenDataPanel.Location = New System.Drawing.Point(3, 16)
        Me.RegenDataPanel.Name = "RegenDataPanel"
        Me.RegenDataPanel.Size = New System.Drawing.Size(254, 192)
        Me.RegenDataPanel.TabIndex = 6
        '
        'RegenListView
        '
        Me.RegenListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RegenListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.RegenDescriptionColumnHeader})
        Me.RegenListView.FullRowSelect = True
        Me.RegenListView.Location = New System.Drawing.Point(6, 19)
        Me.RegenListView.MultiSelect = False
        Me.RegenListView.Name = "RegenListView"
        Me.RegenListView.Size = New System.Drawing.Size(200, 182)
        Me.RegenListView.TabIndex = 0
        Me.RegenListView.UseCompatibleStateImageBehavior = False
        Me.RegenListView.View = System.Windows.Forms.View.Details
        '
        'RegenDescriptionColumnHeader
        '
        Me.RegenDescriptionColumnHeader.Text = "Regeneration Description"
        Me.RegenDescriptionColumnHeader.Width = 420
        '
        'RegenAddButton
        '
        Me.RegenAddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RegenAddButton.Location = New System.Drawing.Point(156, 207)
        Me.RegenAddButton.Name = "RegenAddButton"
        Me.RegenAddButton.Size = New System.Drawing.Size(50, 23)
        Me.RegenAddButton.TabIndex = 3
        Me.RegenAddButton.Text = "Add"
        Me.RegenAddButton.UseVisualStyleBackColor = True
        '
        'RegenEditButton
        '
        Me.RegenEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RegenEditButton.Location = New System.Drawing.Point(100, 207)
        Me.RegenEditButton.Name = "RegenEditButton"
        Me.RegenEditButton.Size = New System.Drawing.Size(50, 23)
        Me.RegenEditButton.TabIndex = 2
        Me.RegenEditButton.Text = "Edit"
        Me.RegenEditButton.UseVisualStyleBackColor = True
        '
        'MainButtonsPanel
        '
        Me.MainButtonsPanel.BackColor = System.Drawing.SystemColors.Control
        Me.MainButtonsPanel.Controls.Add(Me.OKButton)
        Me.MainButtonsPanel.Controls.Add(Me.CancelEntryButton)
        Me.MainButtonsPanel.Controls.Add(Me.ApplyButton)
        Me.MainButtonsPanel.Cursor = System.Windows.Forms.Cursors.Default
        Me.MainButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MainButtonsPanel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainButtonsPanel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MainButtonsPanel.Location = New System.Drawing.Point(0, 370)
        Me.MainButtonsPanel.Name = "MainButtonsPanel"
        Me.MainButtonsPanel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MainButtonsPanel.Size = New System.Drawing.Size(500, 30)
        Me.MainButtonsPanel.TabIndex = 41
        Me.MainButtonsPanel.TabStop = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKButton.Location = New System.Drawing.Point(257, 3)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OKButton.Size = New System.Drawing.Size(73, 23)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "&OK"
        Me.OKButton.UseVisualStyleBackColor = False
        '
        'CancelEntryButton
        '
        Me.CancelEntryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelEntryButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancelEntryButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelEntryButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelEntryButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelEntryButton.Location = New System.Drawing.Point(336, 3)
        Me.CancelEntryButton.Name = "CancelEntryButton"
        Me.CancelEntryButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelEntryButton.Size = New System.Drawing.Size(73, 23)
        Me.CancelEntryButton.TabIndex = 1
        Me.CancelEntryButton.Text = "&Cancel"
        Me.CancelEntryButton.UseVisualStyleBackColor = False
        '
        'ApplyButton
        '
        Me.ApplyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplyButton.BackColor = System.Drawing.SystemColors.Control
        Me.ApplyButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ApplyButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplyButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ApplyButton.Location = New System.Drawing.Point(415, 3)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ApplyButton.Size = New System.Drawing.Size(73, 23)
        Me.ApplyButton.TabIndex = 2
        Me.ApplyButton.Text = "&Apply"
        Me.ApplyButton.UseVisualStyleBackColor = False
        '
        'PlotTreesBindingSource
        '
        Me.PlotTreesBindingSource.DataMember = "PlotTrees"
        Me.PlotTreesBindingSource.DataSource = Me.PlotBindingSource
        '
        'PlotEditView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainButtonsPanel)
        Me.Controls.Add(Me.PlotDataTabControl)
        Me.Controls.Add(Me.HeaderTableLayoutPanel)
        Me.Name = "PlotEditView"
        Me.Size = New System.Drawing.Size(500, 400)
        Me.HeaderTableLayoutPanel.ResumeLayout(False)
        Me.UpdateInfoFlowLayoutPanel.ResumeLayout(False)
        Me.UpdateInfoFlowLayoutPanel.PerformLayout()
        CType(Me.PlotBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HeaderDataPanel.ResumeLayout(False)
        Me.HeaderDataPanel.PerformLayout()
        Me.PlotDataTabControl.ResumeLayout(False)
        Me.PlotDetailsTabPage.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PlotSiteInfoGroupBox.ResumeLayout(False)
        Me.PlotSiteInfoGroupBox.PerformLayout()
        Me.PlotLocationGroupBox.ResumeLayout(False)
        Me.PlotLocationGroupBox.PerformLayout()
        Me.PlotTreesTabPage.ResumeLayout(False)
        Me.TreeGroupBox.ResumeLayout(False)
        Me.TreeDataGroupBox.ResumeLayout(False)
        Me.PlotRegenTabPage.ResumeLayout(False)
        Me.RegenGroupBox.ResumeLayout(False)
        Me.RegenDataGroupBox.ResumeLayout(False)
        Me.MainButtonsPanel.ResumeLayout(False)
        CType(Me.PlotTreesBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents HeaderTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents UpdateInfoFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CreatedDateLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents UpdatedDateLabel As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents UpdateByLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderDataPanel As System.Windows.Forms.Panel
    Friend WithEvents PlotNumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PlotDataTabControl As System.Windows.Forms.TabControl
    Friend WithEvents PlotDetailsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PlotSiteInfoGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PerAcreExpansionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LandformTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HabitatTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SoilCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SlopePositionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SlopePercentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AspectTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ElevationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PlotLocationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents QuadSheetTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UTMZoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UTMNorthingCoordinateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UTMEastingCoordinateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompartmentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ManagementUnitTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CountyCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StateCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PlotMeasurementsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents PlotTreesTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TreeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TreeDataGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TreeDataPanel As System.Windows.Forms.Panel
    Friend WithEvents TreeListView As System.Windows.Forms.ListView
    Friend WithEvents TreeDescriptionColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents TreeAddButton As System.Windows.Forms.Button
    Friend WithEvents TreeEditButton As System.Windows.Forms.Button
    Friend WithEvents PlotRegenTabPage As System.Windows.Forms.TabPage
    Friend WithEvents RegenGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RegenDeleteButton As System.Windows.Forms.Button
    Friend WithEvents RegenDataGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RegenDataPanel As System.Windows.Forms.Panel
    Friend WithEvents RegenListView As System.Windows.Forms.ListView
    Friend WithEvents RegenDescriptionColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents RegenAddButton As System.Windows.Forms.Button
    Friend WithEvents RegenEditButton As System.Windows.Forms.Button
    Public WithEvents MainButtonsPanel As System.Windows.Forms.Panel
    Public WithEvents OKButton As System.Windows.Forms.Button
    Public WithEvents CancelEntryButton As System.Windows.Forms.Button
    Public WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents PlotBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents PlotTreesBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents PlotTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PlotTypeValueLabel As System.Windows.Forms.Label

End Class
