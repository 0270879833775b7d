''' <summary>
''' Main form presenter that receives commands selected in its view.
''' </summary>
Public Interface IMainFormPresenter
    ReadOnly Property AppController As IApplicationController
    ReadOnly Property View As IMainForm

    Sub OnViewCommandSelected(command As ICommand)

End Interface
