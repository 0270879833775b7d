Namespace Constants
''' <summary>
''' Defines the workspace names from the framework and any specific to the project
''' </summary>
''' <remarks></remarks>
Public Class WorkspaceNames : Inherits Core.UI.Constants.WorkspaceNames

End Class
End Namespace
