Namespace Constants
''' <summary>
''' Contains the name constants for application-specific events.
''' </summary>
Public Class EventTopicNames : Inherits Quarara.Core.UI.Constants.EventTopicNames

End Class
End Namespace
