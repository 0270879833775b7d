''' <summary>
''' Kind of inventory item, returned by IInventoryItem.RecordType; Regen is zero.
''' </summary>
Public Enum InventoryItemType
    Regen
    Fuels
End Enum
