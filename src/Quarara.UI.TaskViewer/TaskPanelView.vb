' Windows Forms view that shows an HTML task page in an embedded browser and creates its own
' TaskPanelPresenter. Identity queries go to the presenter, which reads back this view's fixed
' title, so both report the same label.
Imports System.Windows.Forms
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms
Public Class TaskPanelView
    Inherits ViewBase
    Private Const ViewLabel = "Task Panel Viewer Panel"

    Dim ViewPresenter As TaskPanelPresenter = Nothing

    ''' <summary>
    ''' Needs the presenter, which the constructor creates.
    ''' </summary>
    Protected Overrides Function GetIdValue() As Object
        Return ViewPresenter.GetIdValue()
    End Function

    Public Sub New(ByVal controller As IModuleController)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ViewPresenter = New TaskPanelPresenter(controller, Me)
        ' The page is resolved beside the executable, e.g. an app in folder X loads
        ' X\TaskPanelPages\testpanel.htm as a file URI.
        Dim executeFile As New IO.FileInfo(Application.ExecutablePath)
        Dim strPathName As String = executeFile.DirectoryName
        Dim taskPagePath As String = IO.Path.Combine("TaskPanelPages", "testpanel.htm")
        Dim TaskPageLocation As String = IO.Path.Combine(strPathName, taskPagePath)
        TaskPanelWebBrowser.Url = New Uri(TaskPageLocation)
    End Sub

    Private Sub TaskPanelView_CurrentPrincipalChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.CurrentPrincipalChanged
        ViewPresenter.OnCurrentPrincipalChanged(sender, e)
    End Sub

    Public Overrides ReadOnly Property ViewTitle() As String
        Get
            Return ViewLabel
        End Get
    End Property

    Public Overrides Sub CloseView()
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

    Sub SetTaskPage()

    End Sub

End Class
