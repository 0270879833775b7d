' Shell-level info name constants that inherit every core info name and add none of their own.
Namespace Constants

Public Class AppInfoNames
    Inherits Quarara.UI.Core.Constants.AppInfoNames

End Class

End Namespace
