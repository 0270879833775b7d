' Provides a form for editing one tree's fuel data, with every event handed to a presenter that
' holds the edit state. The presenter binds the tree to the form's binding source and docks a
' measurement record view into the measurements panel. It enables OK and Apply only while the tree
' reports it is dirty. OK and Apply save the tree. OK, Cancel and any close raise ViewClosed,
' which the presenter answers by offering to save a dirty tree. Callers can read Edited and
' EditedTree after the form closes.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms
Imports System.Windows.Forms

Public Class FuelsEditView
    Inherits ViewBase

    Public Overrides ReadOnly Property ViewTitle As String
        Get
            Return _PanelLabel
        End Get
    End Property

    Protected Overrides Function GetIdValue() As Object
        Return _Presenter.GetIdValue
    End Function

    Public ReadOnly Property EditedTree As Quarara.Business.Valsavik.Inventory.ITree
        Get
            Return _Presenter.EditedTree
        End Get
    End Property

    Public ReadOnly Property Edited As Boolean
        Get
            Return _Presenter.Edited
        End Get
    End Property

    Private Const _PanelLabel As String = "Fuels Edit Panel"
    Private _Presenter As FuelsEditViewPresenter = Nothing

    Public Sub New(controller As IModuleController, atree As ITree)
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _Presenter = New FuelsEditViewPresenter(controller, Me, atree)
    End Sub

    Private Sub FuelsEditView_CurrentPrincipalChanged(sender As Object, e As EventArgs) Handles Me.CurrentPrincipalChanged
        _Presenter.OnCurrentPrincipalChanged(sender, e)
    End Sub

    ''' <summary>
    ''' CloseView only raises ViewClosed. The presenter handles that event through WithEvents, so
    ''' the unsaved-data check runs on every close path, including OK and Cancel.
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

    Private Sub FuelsEditView_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class

Public Class FuelsEditViewPresenter
    Inherits Quarara.Core.UI.PresenterBase

    Private WithEvents _View As FuelsEditView = Nothing
    Private WithEvents _Tree As Quarara.Business.Valsavik.Inventory.ITree = Nothing
    Private _BusObjectService As Quarara.Business.Valsavik.IValsavikBusinessFacade = Nothing
    Private _ViewIsLoading As Boolean = False
    Private _Edited As Boolean = False

    Public Overrides Function GetIdValue() As Object
        Return _Tree.TreeID
    End Function

    Friend ReadOnly Property EditedTree As Quarara.Business.Valsavik.Inventory.ITree
        Get
            Return _Tree
        End Get
    End Property

    Friend ReadOnly Property Edited As Boolean
        Get
            Return _Edited
        End Get
    End Property

    ''' <summary>
    ''' Provides a list of checks to perform when closing this view
    ''' </summary>
    Public Sub OnClosePanel() Handles _View.ViewClosed
        ' Closing with a clean tree needs no prompt.
        If _Tree.isDirty Then
            UnsavedDataWarning()
        End If
    End Sub

    Private Sub OnTreeDataChanged() Handles _Tree.DataChanged
        ' Edited and the button state follow isDirty on each DataChanged, so both drop back to
        ' false whenever the tree reports clean again.
        _Edited = _Tree.isDirty
        EnableOKApplyButtons(_Tree.isDirty)
    End Sub

    Public Sub New(ByVal controller As IModuleController, ByVal view As FuelsEditView, ByVal atree As ITree)
        MyBase.New(controller)
        _View = view
        _Tree = atree
        ' The controller must be a VALSAVIKController. Any other controller makes this CType throw
        ' an InvalidCastException.
        _BusObjectService = CType(ModuleController, VALSAVIKController).BusinessFacade

        ' _ViewIsLoading is true only while the binding and the measurement section are being set
        ' up.
        _ViewIsLoading = True

        _View.FuelsBindingSource.DataSource = _Tree
        CreateMeasurementSection()

        _ViewIsLoading = False

        ' A tree that arrives clean starts with OK and Apply disabled. One passed in already dirty
        ' starts with them enabled.
        EnableOKApplyButtons(_Tree.isDirty)
    End Sub

    Friend Sub OnCurrentPrincipalChanged(ByVal sender As Object, e As EventArgs)
    End Sub

    Friend Sub OnOKClicked(ByVal sender As Object, e As EventArgs)
        ' Saving happens before the close, so OnClosePanel checks isDirty after the save.
        _Tree.Save()
        _View.CloseView()
    End Sub

    Friend Sub OnCancelEntryClicked(sender As Object, e As EventArgs)
        ' Cancel clears Edited; if the close prompt then saves the tree, UnsavedDataWarning sets it again.
        _Edited = False
        _View.CloseView()
    End Sub

    Friend Sub OnApplyClicked(sender As Object, e As EventArgs)
        _Tree.Save()
        ' Apply leaves the form open and sets the buttons from the tree's state after the save.
        EnableOKApplyButtons(_Tree.isDirty)
    End Sub

    Private Sub EnableOKApplyButtons(ByVal enable As Boolean)
        _View.OKButton.Enabled = enable
        _View.ApplyButton.Enabled = enable
    End Sub

    Private Sub CreateMeasurementSection()
        ' The measurement view receives the same tree reference that the form's binding source
        ' uses.
        Dim measurementView = New MeasurementRecordView(ModuleController, _Tree)
        _View.MeasurementsPanel.Controls.Add(measurementView)
        ' Docking after the control is added makes it fill the measurements panel.
        measurementView.Dock = DockStyle.Fill
    End Sub

    Private Sub UnsavedDataWarning()
        Dim saveCondition = MessageBox.Show(String.Format("Data for Tree {0} changed but not saved. Do you want to save?", _Tree.TreeNumber), String.Format("Save Tree {0} Changes", _Tree.TreeNumber), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        ' Answering No leaves the tree unsaved and leaves Edited as it was.
        If saveCondition = DialogResult.Yes Then
            _Tree.Save()
            _Edited = True
        End If
    End Sub
End Class
