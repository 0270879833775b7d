''' <summary>
''' Exception for project navigator errors, with a default message and the usual message and
''' inner-exception constructors.
''' </summary>
Public Class ProjectNavigatorException
  Inherits Exception

  Public Sub New()
    MyBase.New("Project Navigator exception.")
  End Sub

  Public Sub New(ByVal msg As String)
    MyBase.New(msg)
  End Sub

  Public Sub New(ByVal msg As String, ByVal inner_exception As Exception)
    MyBase.New(msg, inner_exception)
  End Sub

End Class
