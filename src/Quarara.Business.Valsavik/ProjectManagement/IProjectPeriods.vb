' Declares a read-only projection of a period for use inside a project, and a bindable collection
' of such periods. The collection exposes current, last and tertiary measurement periods and
' lookup by year.
Imports System.ComponentModel

Namespace ProjectManagement
    Public Interface IProjectPeriod

        ReadOnly Property PeriodID As Guid
        ReadOnly Property Number As Short
        ReadOnly Property Description As String
        ReadOnly Property PeriodYear As Integer
        ReadOnly Property PlannedStartDate As Date
        ReadOnly Property PlannedEndDate As Date
        ReadOnly Property ActualStartDate As Date
        ReadOnly Property ActualEndDate As Date
    End Interface

    Public Interface IProjectPeriods
        Inherits IBindingList

        ReadOnly Property CurrentMeasurementPeriod As IProjectPeriod
        ReadOnly Property LastMeasurementPeriod As IProjectPeriod
        ReadOnly Property TertiaryMeasurementPeriod As IProjectPeriod
        Function GetPeriodForYear(ByVal yeartofind As Integer) As IProjectPeriod
        ''' <summary>
        ''' Overloaded to accept either a Guid key or an existing IPeriod.
        ''' </summary>
        Sub AddProjectPeriod(ByVal periodKey As Guid)
        Sub AddProjectPeriod(ByVal aPeriod As IPeriod)

    End Interface
End Namespace
