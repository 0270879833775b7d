' Hosts the CFI module's main screen as a tab control with a banner label, and owns the presenter
' that fills it. The constructor loads the tab icons and then creates the presenter, which sets
' the banner text and calls AddTab once for each content view. Each tab page keeps its content
' view in Tag, and the tab control's Selected and Deselected events pass that view back to the
' presenter.
Option Strict On
Option Explicit On
Option Infer Off

Imports Quarara.Core.UI

Public Class CFIMainView : Inherits WinForms.ViewBase

    Private Const _PanelLabel As String = "CFI Main View"

    Private _Presenter As CFIMainPresenter = Nothing

    Public Overrides ReadOnly Property ViewTitle() As String
        Get
            Return _PanelLabel
        End Get
    End Property

    Public ReadOnly Property CFIProjectTabSpace() As TabControl
        Get
            Return CFIProjectTabControl
        End Get
    End Property

    Public Property MainBannerTitle() As String
        Get
            Return CFIMainBannerLabel.Text
        End Get
        Set(ByVal value As String)
            CFIMainBannerLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Delegates to the presenter, so this view's id is the module id.
    ''' </summary>
    Protected Overrides Function GetIdValue() As Object
        Return _Presenter.GetIdValue()
    End Function

    Public Sub New(ByVal controller As IModuleController)
        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        ' Create the tab images for the main Module View from the project resources.
        Me.TabImageList.Images.Add("Summary", My.Resources.SummaryTabIcon)
        Me.TabImageList.Images.Add("Planning", My.Resources.PlanningTabIcon)
        Me.TabImageList.Images.Add("Inventory", My.Resources.InventoryTabIcon)
        Me.TabImageList.Images.Add("Processing", My.Resources.ProcessingTabIcon)
        Me.TabImageList.Images.Add("Analysis", My.Resources.AnalysisTabIcon)
        ' The icons are added first, so their keys already exist when the presenter's constructor
        ' builds the tabs.
        _Presenter = New CFIMainPresenter(controller, Me)

    End Sub
    Public Overrides Sub CloseView()
        OnViewClosed(Me, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' ImageKey reuses the content view's title, so a tab shows an icon only when that title
    ''' matches a key loaded in the constructor; for example, a view titled "Planning" would show
    ''' PlanningTabIcon. tabcontent must also be a Control, or the cast throws.
    ''' </summary>
    Public Function AddTab(ByVal tabcontent As IView) As TabPage
        Dim tabpage As New TabPage

        With CFIProjectTabControl
            .TabPages.Add(tabpage)
        End With

        With tabpage
            .Text = tabcontent.ViewTitle
            .ImageKey = tabcontent.ViewTitle
            .Tag = CObj(tabcontent)
            .Controls.Add(CType(tabcontent, Control))
            CType(tabcontent, Control).Dock = DockStyle.Fill
        End With

        Return tabpage
    End Function

    Private Sub CFIProjectTabControl_Deselected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles CFIProjectTabControl.Deselected
        _Presenter.TabDeselected(CType(e.TabPage.Tag, IView))
    End Sub

    Private Sub CFIProjectTabControl_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles CFIProjectTabControl.Selected
        _Presenter.TabSelected(CType(e.TabPage.Tag, IView))
    End Sub

    Public Overrides Sub ActivateView()
        OnViewActivated(Me, New System.EventArgs)
    End Sub

    Public Overrides Sub DeactivateView()
        OnViewDeactivated(Me, New System.EventArgs)
    End Sub

End Class
