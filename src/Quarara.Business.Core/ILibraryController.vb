''' <summary>
''' A library's controller: holds the library's services and state once Run has been called.
''' </summary>
Public Interface ILibraryController
    Sub Run(ByVal args As LibraryInitializeArgs)
End Interface
