''' <summary>
''' Base of a library facade. Controller is the library's own controller class, so it is held as
''' Object and its members are reached late bound.
''' </summary>
Public MustInherit Class LibraryFacadeBase
    Implements ILibraryFacade

    Private _Controller As ILibraryController = Nothing

    Protected ReadOnly Property Controller As Object
        Get
            Return _Controller
        End Get
    End Property

    Public Overridable Sub SetController(ByVal controller As ILibraryController) Implements ILibraryFacade.SetController
        _Controller = controller
    End Sub

End Class
