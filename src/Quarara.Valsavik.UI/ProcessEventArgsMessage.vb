''' <summary>
''' Two message values: Hide is zero and Show is one.
''' </summary>
Public Enum ProcessEventArgsMessage
    Hide = 0
    Show = 1
End Enum
