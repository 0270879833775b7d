Namespace Constants
''' <summary>
''' Contains the name constants for application-specific forms.
''' </summary>
Public Class AppFormNames : Inherits Quarara.Core.UI.Constants.AppFormNames

End Class
End Namespace
