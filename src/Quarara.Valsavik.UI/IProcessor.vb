' Declares the contract for a processing engine. Callers choose a calculation method, tree
' tracking and optional harvest growth, then call Process with a plot list and the selected steps.
' Listeners receive ProcessEventArgs through the Processing event. Lookup functions supply
' per-plot tree and regen lists, periods and per-species specifications, volume parameters and
' regressions.
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Core

Public Interface IProcessor
    Event Processing As EventHandler(Of ProcessEventArgs)

    ReadOnly Property Controller() As IVALSAVIKController
    ReadOnly Property CalculationMethod() As CalculationMethodType
    ReadOnly Property TreeTracking As TreeTrackingType
    ReadOnly Property CalculateHarvestGrowth() As Boolean
    ReadOnly Property ProcessesToRun() As IList(Of IProcessStep)
    ReadOnly Property ProcessesCompleted() As IList(Of IProcessStep)
    ReadOnly Property ProcessedPlotCount As Integer
    ReadOnly Property ProcessingZone() As ProcessingZoneType
    ReadOnly Property ProcessingCanceled() As Boolean
    Property PlotList() As IList(Of IPlot)
    ReadOnly Property PlotCount() As Integer
    Property PerAcreExpansionList As IDictionary(Of Short, Single)
    Property HarvestDiameterGrowthList As IDictionary(Of Short, Single)

    ''' <summary>
    ''' Calculation method, tracking type and harvest growth each pair a read-only property with a
    ''' setter sub, so callers can change them only through these methods.
    ''' </summary>
    Sub SetCalculationType(ByVal calculationType As CalculationMethodType)
    Sub SetTreeTrackingType(ByVal trackingType As TreeTrackingType)
    ''' <summary>
    ''' Takes no argument, so this interface offers no way to switch harvest growth calculation back
    ''' off.
    ''' </summary>
    Sub SetToCalculateHarvestGrowth()
    Function GetProcessingStepList() As IList(Of IProcessStep)
    Function GetPlotProcessingList() As IProcessList
    Function GetTreeListForPlot(ByVal plot As IPlot) As IProcessList
    Function GetRegenListForPlot(ByVal plot As IPlot) As IProcessList
    Function GetPeriodForYear(ByVal periodYear As Integer) As IPeriod
    Function GetCurrentMeasurementPeriod() As IPeriod
    Function GetSpeciesMerchantabilitySpecifications(ByVal speciesCode As Integer) As ISpeciesMerchSpecs
    Function GetNatVolParameters(ByVal ispc As Integer) As ISpeciesNationalVolumeParameters
    Function GetAllRegressionsForTree(ByVal tree As ITree) As ISpeciesRegressions

    ''' <summary>
    ''' Plots arrive here as an untyped IList, unlike the typed PlotList property.
    ''' </summary>
    Sub Process(ByVal plotlist As IList, ByVal selectedProcessesList As IList(Of IProcessStep))
    Sub CancelProcessing()
End Interface
