' Status log entries carry a name, log text and pass or fail status, and StatusLogItemType lists
' the kinds of logged item.
Namespace StatusLogging
Public Interface IStatusLogItem
    Property Name As String
    Property LogText As String
    Property Status As StatusLogItemStatusType
End Interface

Public Enum StatusLogItemType
    Datafile
    Dataline
    Plot
    Tree
    Regen
    Fuel
End Enum

Public Enum StatusLogItemStatusType
    Fail
    Success
End Enum
End Namespace
