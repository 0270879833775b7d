' Groups the status-log types: an item contract carrying name, text and a fail/success status,
' plus enums for item kinds and outcomes.
Namespace StatusLogging

    Public Interface IStatusLogItem

        Property Name() As String
        Property LogText() As String
        Property Status() As StatusLogItemStatusType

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
