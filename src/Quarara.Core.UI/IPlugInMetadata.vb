''' <summary>
''' Read-only plug-in descriptors: identifier, module name and description.
''' </summary>
Public Interface IPlugInMetaData
    ReadOnly Property PlugInID As String
    ReadOnly Property ModuleName As String
    ReadOnly Property Description As String

End Interface
