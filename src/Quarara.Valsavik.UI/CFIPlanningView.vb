' Provides the planning view, titled "Planning", and creates its presenter only after
' InitializeComponent has built the designer controls.
Option Strict On
Option Explicit On
Option Infer Off

Imports Quarara.Core.UI

Public Class CFIPlanningView : Inherits WinForms.ViewBase


    Private Const _PanelLabel As String = "Planning"

    Private _Presenter As CFIPlanningPresenter = Nothing

    Public Overrides ReadOnly Property ViewTitle() As String
        Get
            Return _PanelLabel
        End Get
    End Property

    ''' <summary>
    ''' Works only once the constructor has created the presenter, and returns that presenter's
    ''' fixed Guid.
    ''' </summary>
    Protected Overrides Function GetIdValue() As Object
        Return _Presenter.GetIdValue()
    End Function

    Public Sub New(ByVal controller As IModuleController)
        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        _Presenter = New CFIPlanningPresenter(controller, Me)

    End Sub
    Public Overrides Sub CloseView()
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

End Class
