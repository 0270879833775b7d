Namespace Constants
''' <summary>
''' Contains the name constants for application-specific workspaces.
''' </summary>
Public Class WorkspaceNames : Inherits Quarara.Core.UI.Constants.WorkspaceNames

End Class
End Namespace
