Namespace Constants
''' <summary>
''' Contains the name constants for each application module.
''' </summary>
Public Class AppModuleNames : Inherits Quarara.Core.UI.Constants.AppModuleNames

End Class
End Namespace
