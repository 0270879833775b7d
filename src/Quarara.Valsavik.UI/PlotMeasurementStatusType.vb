''' <summary>
''' Plot measurement statuses, from no status (0) to intermittent (8).
''' </summary>
Public Enum PlotMeasurementStatusType
    NoStatus = 0
    ReMeasure = 1
    Initial = 2
    Reestablished = 3
    Missing = 4
    NotMeasured = 5
    OffReservationDropped = 6
    OtherDropped = 7
    Intermittent = 8
End Enum
