''' <summary>
''' Command type that passes its receiver and command name unchanged to the core CommandBase
''' constructor.
''' </summary>
Public Class HideSummaryCommand
    Inherits Quarara.Core.UI.CommandBase

    Public Sub New(ByVal receiver As Object, ByVal commandName As String)
        MyBase.New(receiver, commandName)
    End Sub

End Class
