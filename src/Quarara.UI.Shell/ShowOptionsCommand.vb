''' <summary>
''' Command type that passes its receiver and command name unchanged to the UI core CommandBase
''' constructor.
''' </summary>
Public Class ShowOptionsCommand
    Inherits Quarara.UI.Core.CommandBase

    Public Sub New(ByVal receiver As Object, ByVal commandName As String)
        MyBase.New(receiver, commandName)
    End Sub

End Class
