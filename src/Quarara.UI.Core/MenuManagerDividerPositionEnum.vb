''' <summary>
''' Divider placement choice: no divider, one before, or one after.
''' </summary>
Public Enum MenuManagerDividerPositionEnum

    None
    Before
    After

End Enum
