''' <summary>
''' A forward-only list for batch processing: NextItem gives one item after the other and
''' Nothing after the last. IDAcceptList, when set, limits the items to those IDs.
''' </summary>
Public Interface IProcessList
    Inherits IDisposable

    Property IDAcceptList As List(Of Guid)
    Property UseErrorChecking As Boolean
    Function NextItem() As IProcessListItem

End Interface
