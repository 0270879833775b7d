''' <summary>
''' Interface for inventory items
''' </summary>
<CLSCompliant(False)>
Public Interface IInventoryItem

    ''' <summary>
    ''' The event carries no arguments; handlers must read the item to see what changed.
    ''' </summary>
    Event DataChanged()

#Region "Properties"
    ''' <summary>
    ''' A string key, unlike the Guid keys used by measurement records.
    ''' </summary>
    ReadOnly Property ItemKey As String

    ''' <summary>
    ''' Settable here, whereas plot numbers elsewhere are often passed as Int16.
    ''' </summary>
    Property PlotNumber() As Int32

    ''' <summary>
    ''' All logged values are kept as strings and changed through ChangeElement.
    ''' </summary>
    ReadOnly Property LogElements() As Dictionary(Of String, String)

    ''' <summary>
    ''' Tells which kind of inventory item this is.
    ''' </summary>
    ReadOnly Property RecordType() As InventoryItemType

    ReadOnly Property IsDeleted() As Boolean

    ReadOnly Property IsDirty() As Boolean

    ReadOnly Property IsNew() As Boolean

#End Region

    '''   <summary>
    '''     Changes the given field name with the given value
    '''   </summary>
    '''   <param name="fieldname"></param>
    '''   <param name="value"></param>
    Sub ChangeElement(fieldname As String, value As String)

    '''   <summary>
    '''     Saves the object if it is dirty
    '''   </summary>
    '''   <remarks></remarks>
    Sub Save()

    '''   <summary>
    '''     Sets the IsDeleted flag
    '''   </summary>
    '''   <remarks></remarks>
    Sub Remove()


End Interface

''' <summary>
''' Describes an inventory list item by its lookup key and description
''' </summary>
<CLSCompliant(False)>
Public Interface IInventoryListItem
    ''' <summary>
    ''' Pairs a Guid lookup key with display text.
    ''' </summary>
    ReadOnly Property LookupKey As Guid
    ReadOnly Property Description As String
End Interface
