''' <summary>
''' Contract for a view hosted in a workspace. It exposes identity, title and save state, and raises
''' events around activation, deactivation and closing. It also redeclares Equals, GetHashCode and
''' ToString as interface members so callers can use them through IView.
''' </summary>
Public Interface IView

    Event ViewActivated(sender As Object, e As EventArgs)
    Event ViewDeactivated(sender As Object, e As EventArgs)
    Event ViewClosing(sender As Object, e As ViewClosingEventArgs)
    Event ViewClosed(sender As Object, e As EventArgs)

    Property ContainingWorkspace() As IWorkspace
    ReadOnly Property ID As String
    ReadOnly Property ViewTitle As String
    ReadOnly Property IsDirty() As Boolean
    ReadOnly Property IsSaveable() As Boolean

    Shadows Function Equals(ByVal obj As Object) As Boolean
    Shadows Function GetHashCode() As Integer
    Shadows Function ToString() As String

    Sub SaveWork()
    Sub ActivateView()
    Sub DeactivateView()
    Sub CloseView()

End Interface
