Imports Quarara.Core.UI

''' <summary>
''' Presenter of the main window: the commands of its menus and tool bar call these methods by
''' name.
''' </summary>
Public Class MainAppFormPresenter
    Inherits MainFormPresenterBase

    Public Sub New(controller As IApplicationController, view As IMainForm)
        MyBase.New(controller, view)
    End Sub

    Private ReadOnly Property MainForm As MainAppForm
        Get
            Return DirectCast(View, MainAppForm)
        End Get
    End Property

    ''' <summary>
    ''' Ends the application; the main form's closing runs OnFormClosing first.
    ''' </summary>
    Public Sub CloseApplication()
        MainForm.Close()
    End Sub

    Public Sub HideSummary()
        MainForm.ToggleSummaryPanel()
    End Sub

    Public Sub HideTaskInfo()
        MainForm.ToggleTaskPanel()
    End Sub

    ''' <summary>
    ''' True lets the main form close.
    ''' </summary>
    Public Function OnFormClosing() As Boolean
        Return True
    End Function

End Class
