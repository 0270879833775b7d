' Defines a regen record on a plot and period, combining inventory item log elements, saving and
' removal with error checking and change notification. Calculated values are kept apart from the
' logged ones.
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Validation.Core

Namespace Inventory

    ''' <summary>
    ''' Regen interface
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IRegen
        Inherits IInventoryItem, IErrorCheckedObject,
        ComponentModel.INotifyPropertyChanged, IProcessListItem

#Region "Properties"
        ReadOnly Property RegenKey As Guid
        Property RegenPlotID As Guid
        Property RegenPeriodID As Guid

        ''' <summary>
        ''' Typed Int16, while ISpecies exposes SpeciesCode as Int32.
        ''' </summary>
        Property SpeciesCode() As Int16
        ReadOnly Property SpeciesName As String
        ''' <summary>
        ''' Separate from the inherited LogElements; both map strings to strings.
        ''' </summary>
        ReadOnly Property CalcElements() As Dictionary(Of String, String)
        ReadOnly Property CreatedDate() As DateTime
        ReadOnly Property UpdatedDate() As DateTime
        ReadOnly Property LastUpdateUser() As String

        ReadOnly Property PeriodYear As Int32
        ReadOnly Property BrokenErrorChecks() As IBrokenErrorCheckRulesCollection

#End Region

#Region "Methods"
        Sub ChangeCalcElement(fieldname As String, value As String)
        Sub SetController(controller As ILibraryController)
#End Region
    End Interface
End Namespace
