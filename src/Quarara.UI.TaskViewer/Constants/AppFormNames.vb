' Reuses the core form name constants under this module's namespace.
Namespace Constants
Public Class AppFormNames
    Inherits Core.UI.Constants.AppFormNames
End Class
End Namespace
