''' <summary>
''' Friend-scoped choice between old and new method, visible only within this assembly.
''' </summary>
Friend Enum ProcessMethodEnum
    OldMethod = 0
    NewMethod = 1
End Enum
