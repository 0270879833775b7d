Namespace Constants
''' <summary>
''' Contains the name constants for application-specific commands.
''' </summary>
Public Class CommandTopicNames : Inherits Quarara.Core.UI.Constants.CommandTopicNames

    ''' <summary>Displays the boilerplate Shell About dialog.</summary>
    Public Const ShowAbout As String = "ShowAbout"
    ''' <summary>Displays the boilerplate Shell Options dialog.</summary>
    Public Const ShowOptions As String = "ShowOptions"

End Class
End Namespace
