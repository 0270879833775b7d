''' <summary>
''' Two table kinds, Standard and Custom, valued zero and one.
''' </summary>
Public Enum MeasurementTableType
Standard
Custom
End Enum
