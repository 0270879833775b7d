''' <summary>
''' Execute returns Object, so callers cast any result they need.
''' </summary>
Public Interface ICommand
    Function Execute() As Object
End Interface
