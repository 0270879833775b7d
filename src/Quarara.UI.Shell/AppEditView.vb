' Options panel that edits one ModuleCatalogItem. Its presenter is created after
' InitializeComponent, so the controls the presenter touches already exist.
Imports Quarara.Controls.OptionsWindow
Imports Quarara.UI.Core


Public Class AppEditView
    Inherits Quarara.Controls.OptionsWindow.OptionsPanel

    Private _presenter As AppEditPresenter = Nothing

    Sub New(controller As IApplicationController, appModule As ModuleCatalogItem)
        InitializeComponent()
        _presenter = New AppEditPresenter(controller, Me, appModule)
    End Sub

    Public Sub EnableOkayButton()
        OkayButton.Enabled = True
    End Sub
End Class
