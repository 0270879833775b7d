''' <summary>
''' An item handed out by an IProcessList; callers cast it to the item's own interface.
''' </summary>
Public Interface IProcessListItem
End Interface
