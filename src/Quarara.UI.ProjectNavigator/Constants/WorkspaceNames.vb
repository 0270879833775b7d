' Workspace names that take everything from the core set and add none.
Namespace Constants

  Public Class WorkspaceNames
    Inherits Core.Constants.WorkspaceNames

  End Class

End Namespace
