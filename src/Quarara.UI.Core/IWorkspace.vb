' Contract for a container of IView instances that places views with Windows Forms DockStyle,
' tracks a current view and raises ViewChanged; contained views can be found by instance or by
' name.
Imports System.Windows.Forms

Public Interface IWorkspace

#Region "Events"
    Event ViewChanged(sender As Object, e As WorkspaceViewChangedEventArgs)
#End Region

#Region "Properties"
    ReadOnly Property CurrentView() As IView
#End Region

#Region "Methods"
    Sub AddView(viewToAdd As IView, dockingstyle As DockStyle)
    Sub AddAndShowView(viewToAdd As IView, dockingstyle As DockStyle)
    Sub RemoveView(ByVal viewToRemove As IView)
    Sub ShowView(ByVal viewToShow As IView)
    Sub Clear()

    Function ContainsView(ByVal viewToCheck As IView) As Boolean
    ''' <summary>
    ''' Lookups take a plain string; the contract leaves open whether it matches ID or ViewTitle.
    ''' </summary>
    Function ContainsViewByName(ByVal viewName As String) As Boolean
    Function GetViewByName(ByVal viewName As String) As IView
#End Region


End Interface
