''' <summary>
''' Builds a library: its controller and facade. Initialize builds both, hands the controller to
''' the facade and runs the controller.
''' </summary>
Public MustInherit Class LibraryInitializerBase

    Public MustOverride ReadOnly Property Facade As ILibraryFacade
    Public MustOverride ReadOnly Property Controller As ILibraryController
    Public MustOverride Sub BuildLibraryController()
    Public MustOverride Sub BuildLibraryFacade()

    Public Overridable Sub Initialize(ByVal args As LibraryInitializeArgs)
        BuildLibraryController()
        BuildLibraryFacade()
        Facade.SetController(Controller)
        Controller.Run(args)
    End Sub

End Class
