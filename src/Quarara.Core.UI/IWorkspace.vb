''' <summary>
''' Container of views that raises ViewChanged and tracks the current view. Views are added with a
''' DockStyle, shown, removed or cleared, and found by instance or by name.
''' </summary>
Public Interface IWorkspace
    Event ViewChanged(ByVal sender As Object, ByVal e As WorkspaceViewChangedEventArgs)

    ReadOnly Property CurrentView As IView

    Sub AddView(ByVal viewToAdd As IView, ByVal dockingstyle As System.Windows.Forms.DockStyle)
    Sub AddAndShowView(ByVal viewToAdd As IView, ByVal dockingstyle As System.Windows.Forms.DockStyle)
    Sub RemoveView(ByVal viewToRemove As IView)
    Sub ShowView(viewToShow As IView)
    Sub Clear()

    Function ContainsView(ByVal viewToCheck As IView) As Boolean
    Function ContainsViewByName(ByVal viewName As String) As Boolean
    Function GetViewByName(ByVal viewName As String) As IView

End Interface
