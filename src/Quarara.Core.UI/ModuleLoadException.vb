''' <summary>
''' Exception for module loading failures; the parameterless form carries a default message.
''' </summary>
Public Class ModuleLoadException
    Inherits Exception

    Public Sub New()

        MyBase.New("Unable to load module.")

    End Sub

    Public Sub New(msg As String)

        MyBase.New(msg)

    End Sub
    Public Sub New(msg As String, inner_exception As Exception)

        MyBase.New(msg, inner_exception)

    End Sub

End Class
