Imports System.ComponentModel

''' <summary>
''' A binding list over a copy of the given items that ApplySort orders by one property. Items
''' added later go to the end until the next ApplySort.
''' </summary>
Public Class SortedBindingList(Of T)
    Inherits BindingList(Of T)

    Public Sub New(ByVal list As IList(Of T))
        MyBase.New(New List(Of T)(list))
    End Sub

    ''' <summary>
    ''' The property is read by name from each item, so an interface type argument works with the
    ''' properties of the items' own classes.
    ''' </summary>
    Public Sub ApplySort(ByVal propertyName As String, ByVal direction As ListSortDirection)
        Dim sorted As New List(Of T)(Items)
        sorted.Sort(Function(x, y) Comparer.Default.Compare(CallByName(x, propertyName, CallType.Get), CallByName(y, propertyName, CallType.Get)))
        If direction = ListSortDirection.Descending Then sorted.Reverse()

        RaiseListChangedEvents = False
        ClearItems()
        For Each item As T In sorted
            Add(item)
        Next
        RaiseListChangedEvents = True
        ResetBindings()
    End Sub

End Class
