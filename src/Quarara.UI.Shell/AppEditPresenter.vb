' Binds one ModuleCatalogItem to the AppEditView's binding source. Whenever that item raises
' PropertyChanged, the presenter tells the view to enable its OK button.
Imports System.ComponentModel
Imports Quarara.UI.Core

Public Class AppEditPresenter

    Private _view As AppEditView
    Private WithEvents _appModule As ModuleCatalogItem
    Private PanelAppEditController As IApplicationController

    ReadOnly Property Controller As IApplicationController
        Get
            Return PanelAppEditController
        End Get
    End Property

    Sub New(controller As IApplicationController, view As AppEditView, appModule As ModuleCatalogItem)
        PanelAppEditController = controller
        _view = view
        _appModule = appModule
        SetupForm()
    End Sub

    Private Sub SetupForm()
        _view.ModuleCatalogItemBindingSource.DataSource = _appModule
    End Sub

    ''' <summary>
    ''' WithEvents on _appModule wires this handler. A change to any property of the item enables
    ''' OK, and nothing here disables it again.
    ''' </summary>
    Private Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _appModule.PropertyChanged
        _view.EnableOkayButton()
    End Sub
End Class
