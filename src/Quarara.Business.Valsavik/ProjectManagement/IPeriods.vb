' Declares a plain IList of periods that can receive a controller, add periods, find a period by
' year, sort in a chosen direction and expose the current measurement period. It also declares a
' flattened read-only period view for lists.
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Core
Imports System.ComponentModel

Namespace ProjectManagement
    Public Interface IPeriods
        Inherits IList

        ReadOnly Property CurrentMeasurementPeriod As IPeriod
        Sub AddPeriod(ByVal aperiod As IPeriod)
        Sub SetController(ByVal controller As ILibraryController)
        Function GetPeriodForYear(ByVal yeartofind As Integer) As IPeriod
        Overloads Sub Sort(ByVal direction As ListSortDirection)

    End Interface

    Public Interface IPeriodListItem
        ''' <summary>
        ''' Typed String here but Guid in IPeriod, so comparing the two identifiers needs a
        ''' conversion.
        ''' </summary>
        ReadOnly Property PeriodID As String
        ReadOnly Property ProjectID As String
        ReadOnly Property Number As Short
        ReadOnly Property Description As String
        ReadOnly Property PlannedStartDate As Date
        ReadOnly Property PlannedEndDate As Date
        ReadOnly Property ActualStartDate As Date
        ReadOnly Property ActualEndDate As Date

    End Interface

End Namespace
