''' <summary>
''' A panel view for editing a regen inventory item that hands all logic to a RegenItemEditPresenter
''' it creates in its constructor. Its title is fixed, while its id, edited item and edited flag are
''' read from that presenter. Button clicks, the value panel's move and principal changes are
''' forwarded to matching presenter handlers, and closing only raises the view-closed notification.
''' </summary>
Public Class RegenItemEditView
    Private Const _PanelLabel As String = "Regen Item Edit Panel"
    Private _Presenter As RegenItemEditPresenter = Nothing

    Public Overrides ReadOnly Property ViewTitle As String
        Get
            Return _PanelLabel
        End Get
    End Property

    Protected Overrides Function GetIdValue() As Object
        ' This and the two properties below read _Presenter, which is assigned only at the end of
        ' the constructor.
        Return _Presenter.GetIdValue
    End Function

    Public ReadOnly Property EditedRegen As Quarara.Business.Valsavik.Inventory.IRegen
        Get
            Return _Presenter.EditedRegen
        End Get
    End Property

    Public ReadOnly Property Edited As Boolean
        Get
            Return _Presenter.Edited
        End Get
    End Property

    Public Sub New(ByVal controller As Quarara.Core.UI.IModuleController, ByVal regenitem As Quarara.Business.Valsavik.Inventory.IRegen)
        MyBase.New()
        InitializeComponent()
        ' Created after InitializeComponent so the controls exist when the presenter receives this
        ' view.
        _Presenter = New RegenItemEditPresenter(controller, Me, regenitem)
    End Sub

    Private Sub RegenItemEditView_CurrentPrincipalChanged(sender As Object, e As EventArgs) Handles MyBase.CurrentPrincipalChanged
        _Presenter.OnCurrentPrincipalChanged(sender, e)
    End Sub

    Public Overrides Sub CloseView()
        ' Nothing is saved here.
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

#Region " Control Event Wireups "
    Private Sub ElementValueContainerPanel_Move(sender As Object, e As EventArgs) Handles ElementValueContainerPanel.Move
        _Presenter.OnUpdateElementItemNameContainerPanelView()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        _Presenter.OnOKClicked(sender, e)
    End Sub
    Private Sub CancelEntryButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelEntryButton.Click
        _Presenter.OnCancelEntryClicked(sender, e)
    End Sub
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        _Presenter.OnApplyClicked(sender, e)
    End Sub
#End Region

End Class
