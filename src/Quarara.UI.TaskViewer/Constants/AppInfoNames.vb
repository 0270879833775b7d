' Reuses the core application info name constants under this module's namespace.
Namespace Constants
Public Class AppInfoNames
    Inherits Core.UI.Constants.AppInfoNames
End Class
End Namespace
