''' <summary>
''' Shows the CFI summary panel, titled "Summary". Its constructor builds the designer controls and
''' then creates a CFISummaryPresenter with this view. GetIdValue returns the presenter's fixed
''' Guid, so it depends on that constructor having run. CloseView only raises the closed
''' notification through OnViewClosed.
''' </summary>
Public Class CFISummaryView
    Inherits Core.UI.WinForms.ViewBase

#Region " Member Variables "

    Private Const _PanelLabel As String = "Summary"

    Dim _Presenter As CFISummaryPresenter = Nothing

#End Region

#Region " Public Properties "

    Public Overrides ReadOnly Property ViewTitle() As String
        Get
            ViewTitle = _PanelLabel
        End Get
    End Property

#End Region

#Region " Public Methods "


    Protected Overrides Function GetIdValue() As Object
        GetIdValue = _Presenter.GetIdValue()
    End Function

#End Region

#Region " Constructors "

    Public Sub New(ByVal controller As Core.UI.IModuleController)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _Presenter = New CFISummaryPresenter(controller, Me)
    End Sub

#End Region

#Region " Public Methods "

    Public Overrides Sub CloseView()
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

#End Region

End Class
