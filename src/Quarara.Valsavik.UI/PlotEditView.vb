' Provides the Windows Forms screen for editing a plot: the constructor builds a PlotEditPresenter
' around this view and the plot, and from then on every button click, list double-click, principal
' change, the record ID and the measurement record are handed to that presenter. The only logic
' kept here turns the plot type combo's selected code into readable text on a label. This runs
' once at construction and again on each selection change.
Imports Quarara.Core.Extensions
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms
Imports Quarara.Business.Valsavik

Public Class PlotEditView
    Inherits ViewBase

    Const _PanelLabel As String = "Plot Edit Panel"

    ''' <summary>
    ''' Set only in the constructor, so GetIdValue, MeasurementRecord and every handler rely on
    ''' construction having finished before they run.
    ''' </summary>
    Private _Presenter As PlotEditPresenter = Nothing


    Public Overrides ReadOnly Property ViewTitle As String
        Get
            Return _PanelLabel
        End Get
    End Property

    Protected Overrides Function GetIdValue() As Object
        Return _Presenter.GetIdValue()
    End Function

    Public ReadOnly Property MeasurementRecord As IMeasurementRecord
        Get
            Return _Presenter.MeasurementRecord
        End Get
    End Property

    Public Sub New(controller As IModuleController, aplot As IPlot)
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _Presenter = New PlotEditPresenter(controller, Me, aplot)

        ' Runs once here so the label matches the combo's selection at construction, not only
        ' after a later change.
        InterpretPlotTypeCodes()

    End Sub

    Private Sub PlotEditView_CurrentPrincipalChanged(sender As Object, e As EventArgs) Handles MyBase.CurrentPrincipalChanged
        _Presenter.OnCurrentPrincipalChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Closing raises only the base ViewClosed notification with this view as sender; the presenter
    ''' is not called here.
    ''' </summary>
    Public Overrides Sub CloseView()
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        _Presenter.OnOKClicked(sender, e)
    End Sub

    Private Sub CancelEntryButton_Click(sender As Object, e As EventArgs) Handles CancelEntryButton.Click
        _Presenter.OnCancelEntryClicked(sender, e)
    End Sub

    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
        _Presenter.OnApplyClicked(sender, e)
    End Sub


    'Tree Data
    Private Sub TreeEditButton_Click(sender As Object, e As EventArgs) Handles TreeEditButton.Click
        _Presenter.OnTreeEditClicked(sender, e)
    End Sub
    Private Sub TreeAddButton_Click(sender As Object, e As EventArgs) Handles TreeAddButton.Click
        _Presenter.OnTreeAddClicked(sender, e)
    End Sub
    Private Sub TreeListView_DoubleClick(sender As Object, e As EventArgs) Handles TreeListView.DoubleClick
        _Presenter.OnTreeListDoubleClicked(sender, e)
    End Sub

    'Regen Data
    Private Sub RegenEditButton_Click(sender As Object, e As EventArgs) Handles RegenEditButton.Click
        _Presenter.OnRegenEditClicked(sender, e)
    End Sub
    Private Sub RegenDeleteButton_Click(sender As Object, e As EventArgs) Handles RegenDeleteButton.Click
        _Presenter.OnRegenDeleteClicked(sender, e)
    End Sub
    Private Sub RegenAddButton_Click(sender As Object, e As EventArgs) Handles RegenAddButton.Click
        _Presenter.OnRegenAddClicked(sender, e)

    End Sub
    Private Sub RegenListView_DoubleClick(sender As Object, e As EventArgs) Handles RegenListView.DoubleClick
        _Presenter.OnRegenListDoubleClicked(sender, e)

    End Sub

    Private Sub PlotTypeComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PlotTypeComboBox.SelectedIndexChanged
        InterpretPlotTypeCodes()
    End Sub


    Private Sub InterpretPlotTypeCodes()
        ' The selected value is compared as text, so a value of 2 becomes "2" and shows "Variable
        ' Radius"; any code other than "1" or "2" shows "Unknown".
        Select Case PlotTypeComboBox.SelectedValue.ToString()
            Case "1" ' fixed plot
                PlotTypeValueLabel.Text = "Fixed Plot"
            Case "2" ' variable radius
                PlotTypeValueLabel.Text = "Variable Radius"
            Case Else ' unknown
                PlotTypeValueLabel.Text = "Unknown"
        End Select
    End Sub

End Class
