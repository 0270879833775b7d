Imports System.Windows.Forms
Imports Quarara.UI.Core.Constants
Imports Quarara.UI.Core

Public Class TaskViewerController
    Inherits ModuleControllerBase

    Private ControllerModuleID As Guid
    Public Overrides ReadOnly Property ModuleID As System.Guid
        Get
            Return ControllerModuleID
        End Get
    End Property

    Public Overrides Sub Run()
        MyBase.Run()
    End Sub

    Protected Overrides Sub OnActivated()

    End Sub

    Protected Overrides Sub OnDeactivated()

    End Sub

    Protected Overrides Sub AddCommands()

    End Sub

    Protected Overrides Sub AddViews()
        ' Each call builds a new view, so its constructor starts loading the page even when
        ' the view is only shown.
        Dim view As TaskPanelView = New TaskPanelView(Me)

        ' A missing view is added so that it fills the workspace. Otherwise it is brought to
        ' the front.
        If (Not AppController.GetWorkspaceByName("MainTaskWorkSpace").ContainsView(view)) Then
            AppController.GetWorkspaceByName("MainTaskWorkSpace").AddView(view, DockStyle.Fill)
        Else
            AppController.GetWorkspaceByName("MainTaskWorkSpace").ShowView(view)
        End If

    End Sub

    Protected Overrides Sub ExtendMenu()

    End Sub

    Protected Overrides Sub ExtendToolStrip()

    End Sub

End Class
