' Event data carrying a process message and a flag saying whether that message should be shown.
Partial Public Class ProcessEventArgs
    Inherits EventArgs

    Private ProcessMessage As String
    Private ShowMessage As ProcessEventArgsMessage

    Public Sub New(message As String)
        ' The message-only constructor defaults the flag to Hide.
        Me.New(ProcessEventArgsMessage.Hide, message)
    End Sub
    Public Sub New(show As ProcessEventArgsMessage, message As String)
        ShowMessage = show
        ProcessMessage = message
    End Sub
    Public ReadOnly Property Show As ProcessEventArgsMessage
        Get
            Return ShowMessage
        End Get
    End Property
    Public ReadOnly Property Message As String
        Get
            Return ProcessMessage
        End Get
    End Property
End Class
