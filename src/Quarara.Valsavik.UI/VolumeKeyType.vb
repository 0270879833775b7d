''' <summary>
''' Volume key categories: three live groupings, then harvest and mortality.
''' </summary>
Public Enum VolumeKeyType
    AllLive = 0
    TimberLive = 1
    WoodlandLive = 2
    Harvest = 3
    Mortality = 4
End Enum
