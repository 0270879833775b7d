''' <summary>
''' Base of a library controller. Run keeps the database connection string for the library's
''' data access.
''' </summary>
Public MustInherit Class LibraryControllerBase
    Implements ILibraryController

    Private _DatabaseConnectionString As String = String.Empty

    Public ReadOnly Property DatabaseConnectionString As String
        Get
            Return _DatabaseConnectionString
        End Get
    End Property

    Public Overridable Sub Run(ByVal args As LibraryInitializeArgs) Implements ILibraryController.Run
        _DatabaseConnectionString = args.ConnectionStringBuilder.ConnectionString
    End Sub

End Class
