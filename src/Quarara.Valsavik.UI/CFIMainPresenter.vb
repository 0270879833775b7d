' Builds the CFI module's main screen: the constructor sets the banner text from the controller's
' project data, then fills the view with the inventory, processing and analysis tabs, each built
' on the same module controller. Tab switches and activation of the main view come back here, and
' each is passed to the affected tab's view, so only that tab activates or deactivates.
Option Strict On
Option Explicit On
Option Infer Off

Imports Quarara.Core.UI
Imports Quarara.Business.Valsavik

Public Class CFIMainPresenter : Inherits PresenterBase
    Private WithEvents _View As CFIMainView = Nothing

    Public Overrides Function GetIdValue() As Object
        Return ModuleController.ModuleID
    End Function

    Public Sub New(ByVal controller As IModuleController, ByVal view As CFIMainView)
        MyBase.New(controller)
        _View = view
        Call SetBannerTitle()
        Call BuildTabViews()
    End Sub

    Private Sub SetBannerTitle()
        ' Both casts require the controller to be a VALSAVIKController; any other controller throws
        ' InvalidCastException here.
        _View.MainBannerTitle = String.Format("{0} - {1}", CType(ModuleController, VALSAVIKController).ProjectReservationName, CType(ModuleController, VALSAVIKController).CFIProject.Description)

    End Sub

    ''' <summary>
    ''' Tabs are added in this order.
    ''' </summary>
    Private Sub BuildTabViews()
        _View.AddTab(New CFIInventoryView(ModuleController))
        _View.AddTab(New CFIProcessingView(ModuleController))
        _View.AddTab(New CFIAnalysisView(ModuleController))
    End Sub

    Public Sub TabSelected(ByVal selectedTabView As IView)
        selectedTabView.ActivateView()
    End Sub

    Public Sub TabDeselected(ByVal deselectedTabView As IView)
        deselectedTabView.DeactivateView()
    End Sub

    ''' <summary>
    ''' Activating the main view activates only the selected tab, so SelectedTab must be set and its
    ''' Tag must hold the IView that AddTab stored.
    ''' </summary>
    Private Sub ViewActivated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _View.ViewActivated
        Call TabSelected(CType(CType(sender, CFIMainView).CFIProjectTabSpace.SelectedTab.Tag, IView))
    End Sub

    Private Sub ViewDeactivated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _View.ViewDeactivated
        Call TabDeselected(CType(CType(sender, CFIMainView).CFIProjectTabSpace.SelectedTab.Tag, IView))
    End Sub

End Class
