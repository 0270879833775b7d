''' <summary>
''' The front door of a library; works through the controller it is given.
''' </summary>
Public Interface ILibraryFacade
    Sub SetController(ByVal controller As ILibraryController)
End Interface
