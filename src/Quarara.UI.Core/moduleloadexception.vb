''' <summary>
''' Represents an exception thrown when a particular module is not able to be loaded during runtime.
''' </summary>
''' <remarks></remarks>
Public Class ModuleLoadException
    Inherits System.Exception

    ''' <summary>
    ''' Standard exception constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Used when no more specific reason is available.
        MyBase.New("Unable to load module.")
    End Sub

    ''' <summary>
    ''' Creates an exception with a specific message
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal msg As String)
        MyBase.New(msg)
    End Sub

    ''' <summary>
    ''' Creates an exception with a specific message and inner exception that was caught
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <param name="inner_exception"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal msg As String, inner_exception As Exception)
        ' Keeps the original exception as InnerException, so the root cause is not lost.
        MyBase.New(msg, inner_exception)
    End Sub
End Class
