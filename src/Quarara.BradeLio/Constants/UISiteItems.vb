Namespace Constants
''' <summary>
''' Contains the name constants for application user interface sites and their 
''' items.
''' </summary>
Public Class UISiteItems : Inherits Quarara.Core.UI.Constants.UISiteItems

End Class
End Namespace
