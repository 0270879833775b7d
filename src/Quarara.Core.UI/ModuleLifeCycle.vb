''' <summary>
''' Kinds of module lifecycle a module controller reports.
''' </summary>
Public Enum ModuleLifeCycle
    ''' <summary>
    ''' Brackets let Static, a Visual Basic keyword, serve as a member name.
    ''' </summary>
    [Static]
    [Dynamic]
    Start
    AddOnDemand
End Enum
