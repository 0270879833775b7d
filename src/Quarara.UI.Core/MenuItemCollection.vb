' A typed list of menu items that keeps a private List and a wrapped ToolStripItemCollection in
' step. Add, Insert, Remove, RemoveAt and Clear change both, while Count, Contains, IndexOf, the
' indexer getter and enumeration read only the private list. Index-based calls act on the same
' position in both, so the two line up only while the wrapped collection holds exactly the items
' added here, in the same order.
Imports System.Windows.Forms
Public Class MenuItemCollection
    Implements IList(Of ToolStripMenuItem)

    Private _List As List(Of ToolStripMenuItem) = New List(Of ToolStripMenuItem)
    Private _InnerCollection As ToolStripItemCollection

    Public Sub New(ByVal innercollection As ToolStripItemCollection)
        MyBase.New()
        _InnerCollection = innercollection
    End Sub

    Private Shared Sub CheckItemType(ByVal item As ToolStripMenuItem)
    End Sub

    Public Sub Add(ByVal item As ToolStripMenuItem) Implements ICollection(Of ToolStripMenuItem).Add
        CheckItemType(item)
        Me._List.Add(item)
        _InnerCollection.Add(item)
    End Sub

    Public Sub Clear() Implements ICollection(Of ToolStripMenuItem).Clear
        ' Clearing the wrapped collection removes every item in it, including items that were not
        ' added through this list.
        _InnerCollection.Clear()
        Me._List.Clear()
    End Sub

    Public Function Contains(ByVal item As ToolStripMenuItem) As Boolean Implements ICollection(Of ToolStripMenuItem).Contains
        Return Me._List.Contains(item)
    End Function

    Public Sub CopyTo(ByVal array() As ToolStripMenuItem, ByVal arrayIndex As Integer) Implements ICollection(Of ToolStripMenuItem).CopyTo
        Me._List.CopyTo(array, arrayIndex)
    End Sub

    Public ReadOnly Property Count As Integer Implements ICollection(Of ToolStripMenuItem).Count
        Get
            Return Me._List.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of ToolStripMenuItem).IsReadOnly
        Get
            Return CType(Me._List, ICollection(Of ToolStripMenuItem)).IsReadOnly
        End Get
    End Property

    Public Function Remove(ByVal item As ToolStripMenuItem) As Boolean Implements ICollection(Of ToolStripMenuItem).Remove
        _InnerCollection.Remove(item)
        ' The result reflects only the private list; the wrapped collection is asked to remove the
        ' item in any case.
        Return Me._List.Remove(item)
    End Function

    Public Function IndexOf(ByVal item As ToolStripMenuItem) As Integer Implements IList(Of ToolStripMenuItem).IndexOf
        Return Me._List.IndexOf(item)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal item As ToolStripMenuItem) Implements IList(Of ToolStripMenuItem).Insert
        CheckItemType(item)
        Me._List.Insert(index, item)
        _InnerCollection.Insert(index, item)
    End Sub

    Default Public Property Item(ByVal index As Integer) As ToolStripMenuItem Implements IList(Of ToolStripMenuItem).Item
        Get
            Return Me._List.Item(index)
        End Get
        Set(ByVal value As ToolStripMenuItem)
            Me._List.Item(index) = value
        End Set
    End Property

    Public Sub RemoveAt(ByVal index As Integer) Implements IList(Of ToolStripMenuItem).RemoveAt
        _InnerCollection.RemoveAt(index)
        Me._List.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Returning the List's struct enumerator lets For Each over this type avoid boxing; the
    ''' interface implementations below return the same enumerator boxed.
    ''' </summary>
    Public Function GetEnumerator() As List(Of ToolStripMenuItem).Enumerator
        Return Me._List.GetEnumerator
    End Function

    Public Function GetEnumerator1() As IEnumerator(Of ToolStripMenuItem) Implements IEnumerable(Of ToolStripMenuItem).GetEnumerator
        Return Me.GetEnumerator
    End Function

    Public Function GetEnumerator2() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Me.GetEnumerator
    End Function

End Class
