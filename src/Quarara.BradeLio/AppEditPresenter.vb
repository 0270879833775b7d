' Binds one module catalogue entry to an AppEditView's binding source and enables the view's OK
' button whenever that entry raises PropertyChanged. The constructor does this wiring at once, and
' the subscription lasts until the view is disposed.
Imports System.Windows.Forms

Public Class AppEditPresenter

    Private PresenterView As AppEditView

    Private WithEvents PresenterAppModule As Core.UI.ModuleCatalogItem
    Private PanelAppEditController As Core.UI.IApplicationController

    Public ReadOnly Property Controller() As Core.UI.IApplicationController
        Get
            Return PanelAppEditController
        End Get
    End Property

    Public Sub New(controller As Core.UI.IApplicationController, view As AppEditView, appModule As Core.UI.ModuleCatalogItem)
        PanelAppEditController = controller
        PresenterView = view
        PresenterAppModule = appModule
        SetupForm()
    End Sub

    Private Sub SetupForm()
        PresenterView.ModuleCatalogItemBindingSource.DataSource = PresenterAppModule
        AddHandler PresenterView.Disposed, AddressOf OnViewDisposed
    End Sub

    Private Sub OnViewDisposed(sender As Object, e As System.EventArgs)
        ' Clearing the WithEvents field detaches OnPropertyChanged from the module.
        PresenterAppModule = Nothing
    End Sub

    Private Sub OnPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles PresenterAppModule.PropertyChanged
        ' Nothing in this presenter turns the button off again, so it stays enabled after the
        ' first change.
        PresenterView.EnableOkayButton()
    End Sub
End Class
