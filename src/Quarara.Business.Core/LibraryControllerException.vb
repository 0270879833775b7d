''' <summary>
''' Raised by a library controller when loading or reading its data fails.
''' </summary>
Public Class LibraryControllerException
    Inherits Exception

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class
