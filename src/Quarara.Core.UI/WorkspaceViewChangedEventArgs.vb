''' <summary>
''' Carries the view that changed. View is Nothing when the constructor received Nothing.
''' </summary>
Public Class WorkspaceViewChangedEventArgs
    Inherits EventArgs

    Private ChangedView As IView = Nothing
    Public ReadOnly Property View As IView
        Get
            Return Me.ChangedView
        End Get
    End Property

    'Add public read only properties here to make additional
    'parameters available when handling the ViewChangedEvent
    'event.

    Public Sub New(eventView As IView)

        Me.ChangedView = eventView

    End Sub
End Class
