''' <summary>
''' Report kinds numbered 0 to 3, starting with the error check listing.
''' </summary>
Public Enum ReportType
    ErrorCheckListing = 0
    PlotListing = 1
    ToolErrorCheck = 2
    PlotTally = 3
End Enum
