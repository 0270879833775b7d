' Presenter for the task panel view; it takes its identity from the view's title and reacts to
' close and principal-change notices coming from that view.
Imports System.Windows.Forms
Imports Quarara.Core.UI
Public Class TaskPanelPresenter
    Inherits PresenterBase

    Private WithEvents _View As TaskPanelView = Nothing

    Public Overrides Function GetIdValue() As Object
        Return _View.ViewTitle
    End Function

    Sub OnClosePanel()

    End Sub

    Public Sub New(ByVal controller As IModuleController, ByVal view As TaskPanelView)
        MyBase.New(controller)
        _View = view
    End Sub

    Public Overrides Function ToString() As String
        Return GetIdValue.ToString
    End Function

    Friend Sub OnCurrentPrincipalChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' CloseView on the view raises this event, so closing the panel reaches OnClosePanel here.
    ''' </summary>
    Private Sub _View_ViewClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _View.ViewClosed
        Me.OnClosePanel()
    End Sub
End Class
