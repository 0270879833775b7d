' Shell-level form name constants that inherit every core form name and add none of their own.
Namespace Constants

Public Class AppFormNames
    Inherits Quarara.UI.Core.Constants.AppFormNames

End Class

End Namespace
