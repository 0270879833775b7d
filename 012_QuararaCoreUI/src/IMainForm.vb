Public Interface IMainForm
    Property AppController As IApplicationController
    Property Presenter As IMainFormPresenter

    ''' <summary>
    ''' Initialize takes the application controller the form works with.
    ''' </summary>
    Sub Initialize(ByVal controller As IApplicationController)

End Interface
