''' <summary>
''' Command objects, each built from a receiver object and a command name that it passes to
''' Core.UI.CommandBase. Four classes add nothing beyond that constructor and keep the base class's
''' behaviour. ModifyProjectNodeCommand and RemoveProjectCommand also carry a Project item and
''' override Execute. Their Execute calls the method named CommandName on Receiver, passing that
''' item as the only argument. Callers must set Project before Execute, and the receiver must have a
''' method of that name that takes one argument.
''' </summary>
Public Class AddProjectCommand
  Inherits Core.UI.CommandBase
  Public Sub New(ByVal receiver As Object, ByVal commandname As String)
    MyBase.New(receiver, commandname)
  End Sub

End Class

Public Class CollapseAllTreeNodesCommand
  Inherits Core.UI.CommandBase
  Public Sub New(ByVal receiver As Object, ByVal commandname As String)
    MyBase.New(receiver, commandname)
  End Sub

End Class

Public Class ExpandAllTreeNodesCommand
  Inherits Core.UI.CommandBase
  Public Sub New(ByVal receiver As Object, ByVal commandname As String)
    MyBase.New(receiver, commandname)
  End Sub

End Class

Public Class ModifyProjectNodeCommand
  Inherits Core.UI.CommandBase

  Private _Project As ProjectNavigatorItem = Nothing

  Public Property Project() As ProjectNavigatorItem
    Get
      Return _Project
    End Get
    Set(ByVal value As ProjectNavigatorItem)
      _Project = value
    End Set
  End Property

  Public Sub New(ByVal receiver As Object, ByVal commandname As String)
    MyBase.New(receiver, commandname)
  End Sub

  Public Overrides Function Execute() As Object
    ' CallByName finds the method at run time. A misspelled name or a wrong signature therefore
    ' shows up only here, as an exception, and the method's return value is passed straight back.
    Return CallByName(Receiver, CommandName, CallType.Method, Project)
  End Function

End Class

Public Class NewProjectCommand
  Inherits Core.UI.CommandBase
  Public Sub New(ByVal receiver As Object, ByVal commandname As String)
    MyBase.New(receiver, commandname)
  End Sub

End Class
Public Class RefreshProjectTreeCommand
  Inherits Core.UI.CommandBase
  Public Sub New(ByVal receiver As Object, ByVal commandname As String)
    MyBase.New(receiver, commandname)
  End Sub

End Class

Public Class RemoveProjectCommand
  Inherits Core.UI.CommandBase

  Private _Project As ProjectNavigatorItem = Nothing

  Public Property Project() As ProjectNavigatorItem
    Get
      Return _Project
    End Get
    Set(ByVal value As ProjectNavigatorItem)
      _Project = value
    End Set
  End Property

  Public Sub New(ByVal receiver As Object, ByVal commandname As String)
    MyBase.New(receiver, commandname)

  End Sub

  Public Overrides Function Execute() As Object
    Try
      ' Does the same late-bound call as ModifyProjectNodeCommand, and any exception still reaches
      ' the caller.
      Return CallByName(Receiver, CommandName, CallType.Method, Project)
    Catch ex As Exception
      Throw ex
    End Try
  End Function

End Class
