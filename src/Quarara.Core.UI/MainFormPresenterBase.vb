Imports System.ComponentModel

Public Class ViewClosingEventArgs
    Inherits CancelEventArgs

    'Add additional properties to this class to make information
    'available for handling the ViewClosingEvent event. The Cancel
    'property is inherited from the CancelEventArgs class and is 
    'used to set a value specifying whether to cancel the event.

End Class

''' <summary>
''' Keeps the application controller and main form given at construction and runs the commands
''' the view selects.
''' </summary>
Public Class MainFormPresenterBase
    Implements IMainFormPresenter

    Private _AppController As IApplicationController
    Private WithEvents _View As IMainForm = Nothing

    Protected Sub New(controller As IApplicationController, view As IMainForm)
        Me._AppController = controller
        Me._View = view
    End Sub

    Public Overridable ReadOnly Property AppController As IApplicationController Implements IMainFormPresenter.AppController
        Get
            Return Me._AppController
        End Get
    End Property

    Public Overridable ReadOnly Property View As IMainForm Implements IMainFormPresenter.View
        Get
            Return Me._View
        End Get
    End Property

    ''' <summary>
    ''' The command runs directly on the caller's thread. Its exceptions reach the view, and a
    ''' Nothing command throws NullReferenceException.
    ''' </summary>
    Public Overridable Sub OnViewCommandSelected(command As ICommand) Implements IMainFormPresenter.OnViewCommandSelected
        command.Execute()
    End Sub

End Class
