' Declares a project record tied to a reservation, with type, cycle length, initial date and
' tree-tracking mode. It exposes its period and plot collections, audit fields, state flags and
' broken error checks, and is persisted through Save or Remove.
Imports System.ComponentModel
Imports Quarara.Business.Validation.Core

Namespace ProjectManagement
    Public Interface IProject
        ReadOnly Property ProjectID As Guid
        ''' <summary>
        ''' Writable while ReservationCode is read-only, so the code cannot be edited through the
        ''' project.
        ''' </summary>
        Property ReservationID As Guid
        Property TypeID As Integer
        ReadOnly Property ReservationCode As String
        Property Type As String
        Property CycleLength As Short
        Property Description As String
        Property InitialDate As Date
        Property ProjectTreeTracking As Inventory.TreeTrackingType
        ''' <summary>
        ''' Periods and Plots are read-only references; contents change through the collections' own
        ''' Add methods.
        ''' </summary>
        ReadOnly Property Periods As IProjectPeriods
        ReadOnly Property Plots As IProjectPlots
        ReadOnly Property CreatedDate As Date
        ReadOnly Property UpdatedDate As Date
        ReadOnly Property LastUpdateUser As String
        ReadOnly Property IsDeleted As Boolean
        ReadOnly Property IsDirty As Boolean
        ReadOnly Property IsNew As Boolean
        ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection

        Sub Save()
        Sub Remove()

    End Interface

End Namespace
