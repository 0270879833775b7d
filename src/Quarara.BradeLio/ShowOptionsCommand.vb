''' <summary>
''' Command to display the application options dialog.
''' </summary>
Public Class ShowOptionsCommand : Inherits Quarara.Core.UI.CommandBase

    ''' <summary>
    ''' Passes the receiver and command name unchanged to CommandBase.
    ''' </summary>
    Public Sub New(ByVal receiver As Object, ByVal commandName As String)
        MyBase.New(receiver, commandName)

    End Sub

End Class
