''' <summary>
''' Hosts views as child controls of a panel and also keeps them in a dictionary keyed by ID.
''' Showing a view brings its control to the front, deactivates the previous view and raises
''' ViewChanged. Each added view's ViewClosed event is handled here to drop the view and show the
''' remaining control at the last index. Every child control must implement IView, because the loops
''' cast each control to it.
''' </summary>
Public Class WorkspaceBase
  Inherits Panel
  Implements IWorkspace

  Public Event ViewChanged As IWorkspace.ViewChangedEventHandler Implements IWorkspace.ViewChanged

  Private WorkspaceCurrentView As IView = Nothing
  Private ViewDictionary As New Dictionary(Of String, IView)

  ''' <summary>
  ''' This property holds an instance to the current view displayed in this workspace.
  ''' </summary>
  Public Overridable ReadOnly Property CurrentView As IView Implements IWorkspace.CurrentView
    Get
      Return WorkspaceCurrentView
    End Get
  End Property
  ''' <summary>
  ''' The view must be a Control, and its ID must be unique, or the dictionary Add throws.
  ''' </summary>
  Public Overridable Sub AddView(viewToAdd As IView, viewDockingStyle As DockStyle) Implements IWorkspace.AddView

    CType(viewToAdd, Control).Dock = viewDockingStyle
    Controls.Add(CType(viewToAdd, Control))
    ViewDictionary.Add(viewToAdd.ID, viewToAdd)
    viewToAdd.ContainingWorkspace = Me

    AddHandler viewToAdd.ViewClosed, AddressOf OnViewClosed

  End Sub

  Public Overridable Sub AddAndShowView(viewToAdd As IView, dockingstyle As DockStyle) Implements IWorkspace.AddAndShowView

    AddView(viewToAdd, dockingstyle)
    ShowView(viewToAdd)

  End Sub

  ''' <summary>
  ''' If the view is already current, it is only reactivated; otherwise the matching control is
  ''' brought to the front. ViewChanged is raised in every case, even when no child matches.
  ''' </summary>
  Public Overridable Sub ShowView(viewToShow As IView) Implements IWorkspace.ShowView


    If CurrentView Is Nothing OrElse Not CurrentView.ID.Equals(viewToShow.ID) Then
      For Each view As IView In Controls
        If view.ID.Equals(viewToShow.ID) Then
          If CurrentView IsNot Nothing Then WorkspaceCurrentView.DeactivateView()
          CType(view, Control).BringToFront()
          WorkspaceCurrentView = view
          view.ActivateView()
          Exit For
        End If
      Next
    Else
      If CurrentView.ID.Equals(viewToShow.ID) Then
        CurrentView.ActivateView()
      End If
    End If

    OnViewChanged(New WorkspaceViewChangedEventArgs(viewToShow))

  End Sub

  ''' <summary>
  ''' Only the view is asked to close; it leaves this panel when it raises ViewClosed, which
  ''' OnViewClosed handles.
  ''' </summary>
  Public Overridable Sub RemoveView(viewToRemove As IView) Implements IWorkspace.RemoveView

    viewToRemove.CloseView()

  End Sub

  Private Sub CloseView(viewToClose As IView)

    Dim nextActivationTab As Integer = 0
    Dim nextView As IView = Nothing

    ViewDictionary.Remove(viewToClose.ID)

    Controls.Remove(CType(viewToClose, Control))

    RemoveHandler viewToClose.ViewClosed, AddressOf OnViewClosed

    ' BringToFront moves a control to index 0, so the last index is the back-most view. That view
    ' is shown even when the closed view was not the current one, for example with C, A and B left
    ' it shows B.
    If Controls.Count > 0 Then
      nextActivationTab = Controls.Count - 1
      nextView = CType(Controls(nextActivationTab), IView)
    Else
      ' When the last view closes, ViewChanged is raised with Nothing as the view.
      WorkspaceCurrentView = Nothing
      OnViewChanged(New WorkspaceViewChangedEventArgs(WorkspaceCurrentView))
    End If

    If nextView IsNot Nothing Then ShowView(nextView)


  End Sub

  Public Overridable Sub Clear() Implements IWorkspace.Clear

    ' A view that closes leaves Controls at once, so the views are taken from a copy.
    For Each view As IView In Controls.Cast(Of IView).ToArray()
      view.CloseView()
    Next
    ' The controls, the dictionary and the current view are reset whatever each view's CloseView
    ' did.
    Controls.Clear()
    ViewDictionary.Clear()
    WorkspaceCurrentView = Nothing

  End Sub

  Public Overridable Function ContainsView(viewToCheck As IView) As Boolean Implements IWorkspace.ContainsView

    ' This compares by control reference, while ContainsViewByName compares by ID key.
    Return Controls.Contains(CType(viewToCheck, Control))

  End Function

  Public Overridable Function ContainsViewByName(viewName As String) As Boolean Implements IWorkspace.ContainsViewByName

    Return ViewDictionary.ContainsKey(viewName)

  End Function

  Public Overridable Function GetViewByName(viewName As String) As IView Implements IWorkspace.GetViewByName

    ' This throws KeyNotFoundException for an unknown name, so check ContainsViewByName first.
    Return ViewDictionary(viewName)

  End Function

  Private Sub OnViewChanged(e As WorkspaceViewChangedEventArgs)

    RaiseEvent ViewChanged(Me, e)

  End Sub

  Private Sub OnViewClosed(sender As Object, e As EventArgs)

    ' The sender must be the closing view itself, since it is cast to IView.
    CloseView(CType(sender, IView))

  End Sub

  Public Sub New()
  End Sub
End Class
