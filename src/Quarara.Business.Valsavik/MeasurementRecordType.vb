''' <summary>
''' Kind of measurement record, returned by IMeasurementRecord.RecordType; Plot is zero.
''' </summary>
Public Enum MeasurementRecordType
    Plot
    Tree
End Enum
