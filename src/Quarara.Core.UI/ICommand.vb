''' <summary>
''' Named action whose Execute returns an Object result.
''' </summary>
Public Interface ICommand
    ReadOnly Property CommandName As String
    Function Execute() As Object
End Interface
