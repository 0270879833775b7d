''' <summary>
''' Processing zones, Eastern through National; zero is reserved for Unknown.
''' </summary>
Public Enum ProcessingZoneType
    Unknown = 0
    Eastern = 1
    Northwestern = 2
    Western = 3
    National = 4
End Enum
