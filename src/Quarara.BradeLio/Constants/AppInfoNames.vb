Namespace Constants
''' <summary>
''' Contains the name constants for application object information 
''' supplied by the constituent assemblies.
''' </summary>
Public Class AppInfoNames : Inherits Quarara.Core.UI.Constants.AppInfoNames

    ''' <summary>Contains application title information.</summary>
    Public Const ApplicationTitle As String = "ApplicationTitle"

End Class
End Namespace
