Imports System.Windows.Forms

Public Class AppEditView

    Private _presenter As AppEditPresenter = Nothing

    Public Sub New(controller As Core.UI.IApplicationController, appModule As Core.UI.ModuleCatalogItem)
        ' This call is required by the designer.
        InitializeComponent()
        ' The presenter binds to the designer's binding source, so it must be created after
        ' InitializeComponent.
        _presenter = New AppEditPresenter(controller, Me, appModule)

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Okay starts disabled in the designer; the presenter calls this on the first property change.
    ''' </summary>
    Public Sub EnableOkayButton()
        OkayButton.Enabled = True
    End Sub

End Class
