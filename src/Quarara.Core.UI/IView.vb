''' <summary>
''' Contract for a view hosted in a workspace, with a presenter, module controller, id and title,
''' and dirty and saveable flags. It raises closing, closed and activation events and supports
''' saving, activating, deactivating and closing.
''' </summary>
Public Interface IView
    Property Presenter As IPresenter
    ReadOnly Property ModuleController As IModuleController
    ReadOnly Property ID As String
    ReadOnly Property ViewTitle As String
    Property ContainingWorkspace As IWorkspace
    ReadOnly Property IsDirty As Boolean
    ReadOnly Property IsSaveable As Boolean

    Event ViewClosing(ByVal sender As Object, ByVal e As ViewClosingEventArgs)
    Event ViewClosed(ByVal sender As Object, ByVal e As EventArgs)
    Event ViewActivated(ByVal sender As Object, ByVal e As EventArgs)
    Event ViewDeactivated(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Object's Equals, GetHashCode and ToString are redeclared as interface members.
    ''' </summary>
    Function Equals(obj As Object) As Boolean
    Function GetHashCode() As Integer
    Function ToString() As String

    Sub SaveWork()
    Sub ActivateView()
    Sub DeactivateView()
    Sub CloseView()

End Interface
