' Shell-level module name constants that inherit every core module name and add none of their own.
Namespace Constants

Public Class AppModuleNames
    Inherits Quarara.UI.Core.Constants.AppModuleNames

End Class

End Namespace
