' Declares the contract for one tree record: its identity and plot placement, species lookup,
' audit fields, validation state and per-period calculated values. Inheriting four other contracts
' means an implementer must also satisfy measurement-record, error-checking, property-change and
' process-list behaviour. The period and field-name parameters of the calculation methods mirror
' the two key levels of CalculatedPeriods.
Imports Quarara.Business.Validation.Valsavik
Imports System.ComponentModel
Imports Quarara.Business.Core


Namespace Inventory
    Public Interface ITree
        Inherits IMeasurementRecord, IErrorCheckedObject, INotifyPropertyChanged, IProcessListItem

        ReadOnly Property TreeID As Guid
        Property TreePlotID As Guid
        Property PlotNumber As Integer
        Property TreeNumber As Short
        Property SpeciesCode As Short
        Property TreeKey As String
        ReadOnly Property TreePlotKey As String
        ReadOnly Property ThisSpecies As ISpecies
        ReadOnly Property SpeciesName As String
        ReadOnly Property LifeCycleState As Integer
        ReadOnly Property CreatedDate As Date
        ReadOnly Property UpdatedDate As Date
        ReadOnly Property LastUpdateUser As String
        ''' <summary>
        ''' The outer SortedDictionary enumerates periods in ascending integer order, and each inner
        ''' dictionary holds string keys with string values.
        ''' </summary>
        ReadOnly Property CalculatedPeriods As SortedDictionary(Of Integer, Dictionary(Of String, String))
        ReadOnly Property IsPurged As Boolean
        ReadOnly Property IsValid As Boolean
        ReadOnly Property IsSavable As Boolean
        ReadOnly Property BrokenErrorChecks As Validation.Core.IBrokenErrorCheckRulesCollection


        Sub Purge()
        ''' <summary>
        ''' Same controller signature as IAppColumns and IPeriods, so one ILibraryController can be
        ''' handed to trees and those collections alike.
        ''' </summary>
        Sub SetController(controller As ILibraryController)
        Sub ChangeCalculatedField(ByVal periodyear As Integer, ByVal fieldname As String, ByVal value As String)
        Function GetCalculationForPeriod(ByVal period As Integer, ByVal fieldName As String) As String
        Function HasCalculatedPeriod(ByVal period As Integer) As Boolean
        Function HasCalculatedField(ByVal fieldName As String) As Boolean

    End Interface
    ''' <summary>
    ''' Explicit values 0 to 2 let the mode round-trip as an integer; IProject.ProjectTreeTracking
    ''' is typed with this enum, and Class needs brackets because it is a Visual Basic keyword.
    ''' </summary>
    Public Enum TreeTrackingType
        History = 0
        [Class] = 1
        Status = 2
    End Enum


End Namespace
