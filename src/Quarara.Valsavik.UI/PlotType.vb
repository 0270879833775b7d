''' <summary>
''' Fixed-radius and variable-radius plot kinds; zero means unknown.
''' </summary>
Public Enum PlotType
    Unknown = 0
    FixedRadius = 1
    VariableRadius = 2
End Enum
