' Adds the project navigator module's name to the inherited module-name constants.
Namespace Constants
  Public Class AppModuleNames
    Inherits Core.Constants.AppModuleNames

    Public Const ProjectNavigatorModule As String = "ProjectNavigatorModule"

  End Class
End Namespace
