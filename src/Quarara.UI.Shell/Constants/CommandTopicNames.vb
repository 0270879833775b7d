' Extends the core command topic names with shell commands for closing, showing about or options,
' and hiding panels.
Namespace Constants

Public Class CommandTopicNames
    Inherits Quarara.UI.Core.Constants.CommandTopicNames

    ''' <summary>
    ''' The constant name is CloseApp, but the topic string it holds is CloseApplication.
    ''' </summary>
    Public Const CloseApp As String = "CloseApplication"

    Public Const ShowAbout As String = "ShowAbout"
    Public Const ShowOptions As String = "ShowOptions"

    Public Const HideSummary As String = "HideSummary"
    Public Const HideTaskInfo As String = "HideTaskInfo"

End Class

End Namespace
