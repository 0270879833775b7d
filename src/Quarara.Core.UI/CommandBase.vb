''' <summary>
''' Invokes, by late binding, the public method named by the command name on the receiver, with no
''' arguments, and returns whatever that method returns. A derived class fixes both through the
''' protected constructor, and any failure from CallByName, such as an unknown method name, is
''' rethrown.
''' </summary>
Public Class CommandBase
    Implements ICommand

#Region "Class Members"
    Private _Receiver As Object = Nothing
    Private _CommandName As String = String.Empty
#End Region

    Protected ReadOnly Property Receiver As Object
        Get
            Return _Receiver
        End Get
    End Property

    Public ReadOnly Property CommandName As String Implements ICommand.CommandName
        Get
            Return _CommandName
        End Get
    End Property

    Protected Sub New(ByVal receiver As Object, ByVal commandname As String)
        _Receiver = receiver
        _CommandName = commandname
    End Sub

    Public Overridable Function Execute() As Object Implements ICommand.Execute
        Try
            Return CallByName(_Receiver, _CommandName, CallType.Method)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
