''' <summary>
''' Read-only snapshot of one catalog entry. For plugins, EntryPoint is the fixed text "Plugin".
''' </summary>
Public Class ApplicationModuleInfo

    ''' <summary>
    ''' Gets the id of a loaded module.
    ''' </summary>
    Public ReadOnly Property ID As String = String.Empty

    ''' <summary>
    ''' Gets the display name of a loaded module.
    ''' </summary>
    Public ReadOnly Property Name As String = String.Empty

    ''' <summary>
    ''' Gets the description of a loaded module.
    ''' </summary>
    Public ReadOnly Property Description As String = String.Empty

    ''' <summary>
    ''' Gets the entry point of a loaded module.
    ''' </summary>
    Public ReadOnly Property EntryPoint As String = String.Empty

    Public Sub New(ByVal id As String, ByVal name As String, ByVal description As String, ByVal entrypoint As String)
        Me.ID = id
        Me.Name = name
        Me.Description = description
        Me.EntryPoint = entrypoint
    End Sub

End Class
