' Module controller for the task panel: it reports a fixed module ID and a start-up life cycle.
' When asked for its views, it places a TaskPanelView, built with itself as controller, into the
' workspace named MainTaskWorkSpace. Run defers to the base controller.
Imports System.Windows.Forms
Imports Quarara.Core.UI.Constants
Imports Quarara.Core.UI

Public Class TaskViewerController
    Inherits ModuleControllerBase

    ''' <summary>
    ''' Kept constant so the module presents the same identity on every run.
    ''' </summary>
    Private ControllerModuleID As Guid = New Guid("{6E0B7C1A-3F52-4D8E-9B27-5C1A0E4F7D93}")
    Public Overrides ReadOnly Property ModuleID As System.Guid
        Get
            Return ControllerModuleID
        End Get
    End Property

    ''' <summary>
    ''' The task panel shows from the start.
    ''' </summary>
    Public Overrides ReadOnly Property LifeCycle As ModuleLifeCycle
        Get
            Return ModuleLifeCycle.Start
        End Get
    End Property

    Public Sub New(ByVal appController As IApplicationController)
        MyBase.New(appController)
    End Sub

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
        Dim view As TaskPanelView = New TaskPanelView(Me)

        ' A view not yet in the workspace is added docked to fill it; otherwise the workspace is
        ' asked to show it.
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
