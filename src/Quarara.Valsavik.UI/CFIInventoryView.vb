' A WinForms view lists the plots of an inventory project and hands every user action to a
' CFIInventoryPresenter that it creates for itself. The presenter fills the view through
' FillPlotList, SetupCommands and the two status-text setters. The view reports back through
' OnListItemSelected and OnInventoryCommandChosen. The toolbar buttons and list rows carry their
' command or plot in Tag, so the event handlers need no lookup.
Imports System.ComponentModel.Composition
Imports System.ComponentModel.Composition.Hosting
Imports Quarara.Business.Valsavik
Imports Quarara.Core.UI
Imports Quarara.Business.Valsavik.ProjectManagement

Public Class CFIInventoryView
    Inherits Quarara.Core.UI.WinForms.ViewBase

    Private Const _PanelLabel As String = "Inventory"
    ''' <summary>
    ''' Created in the constructor, so GetIdValue and both event handlers rely on it being set.
    ''' </summary>
    Private _Presenter As CFIInventoryPresenter = Nothing

    Public Overrides ReadOnly Property ViewTitle As String
        Get
            Return _PanelLabel
        End Get
    End Property

    Public ReadOnly Property InventoryPlotList() As ListView
        Get
            Return InventoryPlotListView
        End Get
    End Property

    Public ReadOnly Property InventoryToolbar() As ToolStrip
        Get
            Return InventoryToolStrip
        End Get
    End Property

    Protected Overrides Function GetIdValue() As Object
        ' The view's identity is the presenter's, reached through the IPresenter interface.
        Return CType(_Presenter, IPresenter).GetIdValue
    End Function

    ''' <summary>
    ''' The presenter is built after InitializeComponent so it receives a view whose controls
    ''' already exist; the detail panel starts collapsed.
    ''' </summary>
    Public Sub New(ByVal controller As Quarara.Core.UI.IModuleController)
        MyBase.New()
        ' NOTE: this call is required by the Windows Form Designer.  
        'Do not remove or move it.
        Me.InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _Presenter = New CFIInventoryPresenter(controller, Me)

        'hide the additional info tabs by default...
        Me.InventorySplitContainer.Panel2Collapsed = True
    End Sub

    Public Overrides Sub CloseView()
        ' Raises the closed notification only; nothing is disposed here.
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' All seven keys must be present, since the Dictionary indexer throws KeyNotFoundException for
    ''' a missing one. Each command goes into a button's Tag, which the shared click handler reads
    ''' back.
    ''' </summary>
    Public Sub SetupCommands(ByVal commandList As Dictionary(Of String, Quarara.Core.UI.ICommand))
        Dim cmd As Quarara.Core.UI.ICommand = Nothing
        cmd = commandList("GeneratePlotListing")
        PlotListingToolStripButton.Tag = cmd
        cmd = commandList("GeneratePlotErrorListing")
        PlotErrorCheckToolStripButton.Tag = cmd
        cmd = commandList("GeneratePlotTally")
        PlotTallyToolStripButton.Tag = cmd
        cmd = commandList("GenerateBlankTallySheet")
        BlankTallyToolStripButton.Tag = cmd
        cmd = commandList("ExecuteFDRUpload")
        PlotFDRUploadToolStripButton.Tag = cmd
        cmd = commandList("ExecuteFDRDownload")
        PlotFDRDownloadToolStripButton.Tag = cmd
        cmd = commandList("GenerateFDRParameterFile")
        PlotFDRParameterToolStripButton.Tag = cmd
    End Sub

    ''' <summary>
    ''' Rows are appended without clearing existing items, so a second call adds duplicates. Column
    ''' one is the plot number and column two the type description.
    ''' </summary>
    Public Sub FillPlotList(plotlist As IProjectPlots)
        Dim plot As IProjectPlot
        Dim lvItem As ListViewItem

        For Each plot In plotlist
            lvItem = New ListViewItem(plot.PlotNumber.ToString())
            lvItem.SubItems.Add(plot.PlotTypeDescription)
            lvItem.Tag = plot
            InventoryPlotListView.Items.Add(lvItem)
        Next
    End Sub

    Public Sub SetStatisticsText(info As String)
        StatisticsToolStripStatusLabel.Text = info
    End Sub

    Public Sub SetDatabaseText(info As String)
        DatabaseToolStripStatusLabel.Text = info
    End Sub

    Private Sub PlotListView_DoubleClick(sender As Object, e As EventArgs) Handles InventoryPlotListView.DoubleClick
        ' Tag holds the IProjectPlot stored by FillPlotList. Only the first selected row is
        ' passed; an empty selection does nothing.
        If CType(sender, System.Windows.Forms.ListView).SelectedItems.Count > 0 Then
            _Presenter.OnListItemSelected(CType(CType(sender, System.Windows.Forms.ListView).SelectedItems.Item(0).Tag, IProjectPlot))
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all seven buttons; a button whose Tag was never set by SetupCommands
    ''' passes Nothing.
    ''' </summary>
    Private Sub InventoryToolStrip_ButtonClick(sender As Object, e As EventArgs) Handles PlotTallyToolStripButton.Click, BlankTallyToolStripButton.Click, PlotListingToolStripButton.Click, PlotErrorCheckToolStripButton.Click, PlotFDRParameterToolStripButton.Click, PlotFDRUploadToolStripButton.Click, PlotFDRDownloadToolStripButton.Click
        _Presenter.OnInventoryCommandChosen(CType(CType(sender, System.Windows.Forms.ToolStripButton).Tag, Quarara.Core.UI.ICommand))
    End Sub
End Class
