' Shell-level workspace names that inherit every core workspace name and add none of their own.
Namespace Constants

Public Class WorkspaceNames
    Inherits Quarara.UI.Core.Constants.WorkspaceNames

End Class

End Namespace
