''' <summary>
''' Two methods of working out values: plain calculation or normalization.
''' </summary>
Public Enum CalculationMethodType
    Calculation
    Normalization
End Enum
