' Declares a project's measurement period with a number, description, planned and actual start and
' end dates, state flags and broken error checks, persisted through Save or Remove.
Imports System.ComponentModel
Imports Quarara.Business.Validation.Core

Namespace ProjectManagement
    Public Interface IPeriod
        ReadOnly Property ProjectID As Guid
        ReadOnly Property PeriodID As Guid
        Property Number As Short
        Property Description As String
        Property PlannedStartDate As Date
        ''' <summary>
        ''' Has no setter while all four dates do, so it cannot be assigned directly through this
        ''' interface.
        ''' </summary>
        ReadOnly Property PeriodYear As Integer
        Property PlannedEndDate As Date
        Property ActualStartDate As Date
        Property ActualEndDate As Date
        ReadOnly Property IsDeleted As Boolean
        ReadOnly Property IsDirty As Boolean
        ReadOnly Property IsNew As Boolean
        ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection


        Sub Save()
        Sub Remove()

    End Interface

End Namespace
