' Runs a chosen sequence of calculation steps over a set of inventory plots and reports progress
' through the Processing event. The caller sets up the run with the Set methods, then calls
' Process with plot catalog items and steps, usually taken from GetProcessingStepList. Process
' collects the plot IDs, reads plots one at a time from the business facade, hands each plot to
' every selected step in order, and records which steps completed. Steps receive this processor
' and read shared lookups from it: periods, species specs, regressions and two tables loaded from
' the database on first access. CancelProcessing sets a flag that the plot and step loops check.
Imports C1.C1Report
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Valsavik.AdminSetup
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.Utilities
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Core
Imports Quarara.Controls.Valsavik
Imports Quarara.Controls.Core
Imports Quarara.Controls.OptionsWindow.Core
Imports Quarara.Controls.ListSelectorPanel.Core
Imports Quarara.Core.UI.WinForms
Imports System.ComponentModel.Composition
Imports Quarara.Core.UI
Imports Quarara.Core.Common.Utilities
Imports System.Data
Imports System.Data.OleDb


Public Class CFIProcessor
    Implements IProcessor

#Region "Event Members"
    ''' <summary>
    ''' Raised both for the processor's own messages and for messages relayed from the running step.
    ''' </summary>
    Public Event Processing As EventHandler(Of ProcessEventArgs) Implements IProcessor.Processing
#End Region

#Region "Member Variables"
    ''' <summary>
    ''' Built on the first GetProcessingStepList call and reused after that.
    ''' </summary>
    Private AvailableProcessList As IList(Of IProcessStep)
    Private ProcessorController As IModuleController
    Private CalcMethod As CalculationMethodType
    Private ProcessorTreeTracking As TreeTrackingType
    Private ProcessorPlotNumberList As System.Collections.IList
    ''' <summary>
    ''' Reset to False at the start of each Process call, so a cancel only stops the run in
    ''' progress.
    ''' </summary>
    Private ProcessorCancelProcessing As Boolean
    Private ProcessorCalculateHarvestGrowth As Boolean = False
    Private ProcessorPeriodList As IPeriods
    ''' <summary>
    ''' Not filled anywhere in this class; exposed for callers through ProcessesToRun.
    ''' </summary>
    Private ProcessorProcessesToRun As List(Of IProcessStep) = New List(Of IProcessStep)
    ''' <summary>
    ''' Steps that finished for the current plot; emptied by ClearProcessingDetail.
    ''' </summary>
    Private ProcessorProcessesCompleted As List(Of IProcessStep) = New List(Of IProcessStep)
    ''' <summary>
    ''' Counts loaded plots in FetchPlotList and processed plots in Process; ClearProcessingDetail
    ''' resets it to zero between the two phases.
    ''' </summary>
    Private StepProcessedPlotCount As Integer
    Private ProcessorPlotList As IList(Of IPlot)
    ''' <summary>
    ''' IDs of the catalog items passed to Process, handed to the facade's process list as its
    ''' IDAcceptList.
    ''' </summary>
    Private ProcessorPlotIDList As List(Of Guid)
    ''' <summary>
    ''' Keyed by MinorPlot; Single.MinValue stands in where the stored expansion is null.
    ''' </summary>
    Private ProcessorPerAcreExpansionList As IDictionary(Of Int16, Single)
    ''' <summary>
    ''' Keyed by species code and filled only from 'HarvDiaGrowth' regression rows.
    ''' </summary>
    Private ProcessorHarvestDiameterGrowthList As IDictionary(Of Int16, Single)
#End Region

#Region "Constructor"
    Public Sub New(ByVal controller As IModuleController)
        ProcessorController = controller
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property Controller() As IVALSAVIKController Implements IProcessor.Controller
        Get
            Return ProcessorController
        End Get
    End Property

    Public ReadOnly Property CalculationMethod() As CalculationMethodType Implements IProcessor.CalculationMethod
        Get
            Return CalcMethod
        End Get
    End Property

    Public ReadOnly Property TreeTracking() As TreeTrackingType Implements IProcessor.TreeTracking
        Get
            Return ProcessorTreeTracking
        End Get
    End Property

    Public ReadOnly Property CalculateHarvestGrowth() As Boolean Implements IProcessor.CalculateHarvestGrowth
        Get
            Return ProcessorCalculateHarvestGrowth
        End Get
    End Property

    Public ReadOnly Property ProcessesToRun() As IList(Of IProcessStep) Implements IProcessor.ProcessesToRun
        Get
            Return ProcessorProcessesToRun
        End Get
    End Property

    Public ReadOnly Property ProcessesCompleted() As IList(Of IProcessStep) Implements IProcessor.ProcessesCompleted
        Get
            Return ProcessorProcessesCompleted
        End Get
    End Property

    Public ReadOnly Property ProcessedPlotCount() As Integer Implements IProcessor.ProcessedPlotCount
        Get
            Return StepProcessedPlotCount
        End Get
    End Property

    Public ReadOnly Property ProcessingZone() As ProcessingZoneType Implements IProcessor.ProcessingZone
        Get
            ' Only the first two characters of the reservation code decide the zone, so "0P"
            ' followed by anything gives Northwestern; a prefix not listed, or a code shorter than
            ' two characters, gives Unknown.
            Select Case Mid(Controller.ProjectReservationCode, 1, 2)
                Case "0K"
                    Return ProcessingZoneType.National
                Case "0F", "0S", "0A"
                    Return ProcessingZoneType.Eastern
                Case "0P"
                    Return ProcessingZoneType.Northwestern
                Case "0J", "0N", "0G", "0M", "0H", "0E", "0C", "0B"
                    Return ProcessingZoneType.Western
                Case Else
                    Return ProcessingZoneType.Unknown
            End Select
        End Get
    End Property

    Public ReadOnly Property ProcessingCanceled() As Boolean Implements IProcessor.ProcessingCanceled
        Get
            Return ProcessorCancelProcessing
        End Get
    End Property

    Public Property PlotList() As IList(Of IPlot) Implements IProcessor.PlotList
        Get
            Return ProcessorPlotList
        End Get
        Set(ByVal value As IList(Of IPlot))
            ProcessorPlotList = value
        End Set
    End Property

    Public ReadOnly Property PlotCount() As Integer Implements IProcessor.PlotCount
        Get
            ' Counts the catalog items passed to the latest Process call, not the plots actually
            ' read.
            Return ProcessorPlotNumberList.Count
        End Get
    End Property

    Public Property PerAcreExpansionList() As IDictionary(Of Int16, Single) Implements IProcessor.PerAcreExpansionList
        Get
            ' Loaded on first read; assigning Nothing through the setter makes the next read query
            ' the database again.
            If (ProcessorPerAcreExpansionList Is Nothing) Then
                FetchPerAcreExpansionList()
            End If
            Return ProcessorPerAcreExpansionList
        End Get
        Set(ByVal value As IDictionary(Of Int16, Single))
            ProcessorPerAcreExpansionList = value
        End Set
    End Property

    Public Property HarvestDiameterGrowthList() As IDictionary(Of Int16, Single) Implements IProcessor.HarvestDiameterGrowthList
        Get
            If ProcessorHarvestDiameterGrowthList Is Nothing Then
                FetchHarvestDiameterGrowthList()
            End If
            Return ProcessorHarvestDiameterGrowthList
        End Get
        Set(ByVal value As IDictionary(Of Int16, Single))
            ProcessorHarvestDiameterGrowthList = value
        End Set
    End Property
#End Region

#Region "Public Methods"
    Public Sub SetCalculationType(ByVal calculationType As CalculationMethodType) Implements IProcessor.SetCalculationType
        CalcMethod = calculationType
    End Sub

    Public Sub SetTreeTrackingType(ByVal trackingType As TreeTrackingType) Implements IProcessor.SetTreeTrackingType
        ProcessorTreeTracking = trackingType
    End Sub

    Public Sub SetToCalculateHarvestGrowth() Implements IProcessor.SetToCalculateHarvestGrowth
        ProcessorCalculateHarvestGrowth = True
    End Sub

    Public Function GetProcessingStepList() As IList(Of IProcessStep) Implements IProcessor.GetProcessingStepList
        ' Built once per processor, so later calls return the same step objects and any state they
        ' hold carries over until ClearProcessingDetail is called.
        If AvailableProcessList Is Nothing Then
            AvailableProcessList = New List(Of IProcessStep)
            AvailableProcessList.Add(New ClearAllComputations(Controller, Me))
            AvailableProcessList.Add(New PopulateDBH(Controller, Me))

            Dim setPerAcre As IProcessStep = New SetPerAcreExpansion(Controller, Me)
            AvailableProcessList.Add(setPerAcre)
            ' The two antecedents are not added to the list itself; Process removes them from
            ' ProcessesCompleted before each plot.
            setPerAcre.RegisterAntecedent(New SetTreePerAcreExpansion(Controller, Me))
            setPerAcre.RegisterAntecedent(New SetRegenPerAcreExpansion(Controller, Me))

            AvailableProcessList.Add(New SetTreeDefects(Controller, Me))
            AvailableProcessList.Add(New CalculateSiteIndex(Controller, Me))
            AvailableProcessList.Add(New CalculateTreeTotalHeight(Controller, Me))
            AvailableProcessList.Add(New CalculateTreeBoardHeight(Controller, Me))
            AvailableProcessList.Add(New CalculateTreeCubicHeight(Controller, Me))
            AvailableProcessList.Add(New CalculateFormClass(Controller, Me))
            AvailableProcessList.Add(New CalculateSDI(Controller, Me))
            AvailableProcessList.Add(New NomalizeTreeData(Controller, Me))
            AvailableProcessList.Add(New CalculateTopDIB(Controller, Me))
            AvailableProcessList.Add(New CalculateVolumes(Controller, Me))
            AvailableProcessList.Add(New PopulateRegenData(Controller, Me))
            AvailableProcessList.Add(New CalculateFuels(Controller, Me))
            AvailableProcessList.Add(New CalculatePlotSummary(Controller, Me))
            AvailableProcessList.Add(New GenerateCFITunFile(Controller, Me))
            AvailableProcessList.Add(New GenerateFVSDb(Controller, Me))
        End If
        Return AvailableProcessList
    End Function

    Public Function GetPlotProcessingList() As IProcessList Implements IProcessor.GetPlotProcessingList
        Return Controller.BusinessFacade.GetPlotProcessList()
    End Function

    Public Function GetTreeListForPlot(ByVal plot As IPlot) As IProcessList Implements IProcessor.GetTreeListForPlot
        Return Controller.BusinessFacade.GetTreeCalculationList(plot.PlotKey)
    End Function

    Public Function GetRegenListForPlot(ByVal plot As IPlot) As IProcessList Implements IProcessor.GetRegenListForPlot
        Return Controller.BusinessFacade.GetRegenProcessList(plot.PlotKey)
    End Function

    Public Function GetPeriodForYear(ByVal periodYear As Integer) As IPeriod Implements IProcessor.GetPeriodForYear
        ' Fetched once and shared with GetCurrentMeasurementPeriod, so a later change of
        ' Controller.ProjectID is not seen by either method.
        If ProcessorPeriodList Is Nothing Then
            ProcessorPeriodList = Controller.BusinessFacade.GetPeriodsForProject(Controller.ProjectID)
        End If
        Return ProcessorPeriodList.GetPeriodForYear(periodYear)
    End Function

    Public Function GetCurrentMeasurementPeriod() As IPeriod Implements IProcessor.GetCurrentMeasurementPeriod
        If ProcessorPeriodList Is Nothing Then
            ProcessorPeriodList = Controller.BusinessFacade.GetPeriodsForProject(Controller.ProjectID)
        End If
        Return ProcessorPeriodList.CurrentMeasurementPeriod
    End Function

    Public Function GetSpeciesMerchantabilitySpecifications(ByVal speciesCode As Integer) As ISpeciesMerchSpecs Implements IProcessor.GetSpeciesMerchantabilitySpecifications
        ' A new specs object is built on every call; nothing is cached here.
        Return New SpeciesMerchSpecs(Controller, String.Empty, speciesCode, Nothing)
    End Function

    Public Function GetNatVolParameters(ByVal ispc As Integer) As ISpeciesNationalVolumeParameters Implements IProcessor.GetNatVolParameters
        Return New SpeciesNationalVolumeParameters(Controller, ispc)
    End Function

    Public Function GetAllRegressionsForTree(ByVal tree As ITree) As ISpeciesRegressions Implements IProcessor.GetAllRegressionsForTree
        Return SpeciesRegressions.GetAllRegressionsForTree(Controller, tree)
    End Function

    Public Sub Process(ByVal plotNumberList As System.Collections.IList, ByVal selectedProcessesList As IList(Of IProcessStep)) Implements IProcessor.Process
        ProcessorCancelProcessing = False
        OnProcessing(ProcessEventArgsMessage.Show, $"Processing start time: {Now.ToLongTimeString}")

        ProcessorPlotNumberList = plotNumberList
        ' FetchPlotList only gathers IDs and replaces ProcessorPlotList with an empty list; the
        ' plots themselves arrive from the process list below and are appended one by one.
        FetchPlotList(ProcessorPlotNumberList)

        Using processList = Controller.BusinessFacade.GetPlotProcessList
            processList.IDAcceptList = ProcessorPlotIDList

            Dim plot As IPlot = processList.NextItem()
            While plot IsNot Nothing
                ' Checked once per plot here and again before each step, so a cancel takes effect
                ' at the next step boundary.
                If ProcessingCanceled Then
                    OnProcessing(ProcessEventArgsMessage.Show, $"PROCESSING CANCELED.")
                    Exit While
                End If


                ProcessorPlotList.Add(plot)

                ' Antecedents run once for each plot.
                For Each processStep In selectedProcessesList
                    ' Dropping antecedents from the completed list keeps a completion recorded for
                    ' one plot from being counted again for the next.
                    For Each antecedent In processStep.Antecedents
                        ProcessesCompleted.Remove(antecedent)
                    Next
                Next

                OnProcessing($"Plot {plot.PlotNumber}: ")
                For Each processStep In selectedProcessesList
                    If ProcessingCanceled Then
                        Exit For
                    End If

                    ' Relays each step message indented by three spaces so it appears nested under
                    ' the "Plot n:" line; the step's own sender is passed through.
                    Dim eventHandler As EventHandler(Of ProcessEventArgs) = Sub(sender, e)
                                                                                RaiseEvent Processing(sender, New ProcessEventArgs(e.Show, $"{Space(3)}{e.Message}"))
                                                                            End Sub
                    AddHandler processStep.StepProcessing, eventHandler

                    ' Every selected step must derive from ProcessingStepBase, otherwise
                    ' DirectCast throws InvalidCastException.
                    DirectCast(processStep, ProcessingStepBase).SetCurrentPlot(plot)

                    Try
                        processStep.Process()
                        ' Reached only when the step returns normally, so a failed step is never
                        ' recorded as completed.
                        ProcessesCompleted.Add(processStep)
                    Catch ex As Exception
                        ' The wrapped exception leaves Process entirely: the Using block disposes
                        ' the process list, and the remaining plots and the closing messages are
                        ' skipped.
                        Throw New Exception($"{processStep.Name} error", ex)
                    Finally
                        ' Detaching in Finally stops the next plot's AddHandler from stacking a
                        ' second relay on the same step.
                        RemoveHandler processStep.StepProcessing, eventHandler
                    End Try
                Next
                ' Counted even when cancellation cut the step loop short for this plot.
                IncrementProcessedPlotCount()
                OnProcessing()

                plot = processList.NextItem
            End While
        End Using

        OnProcessing(ProcessEventArgsMessage.Show, "Saving plot(s)")
        ' Runs once after all plots, clearing detail for the steps recorded as completed on the
        ' last plot processed.
        ClearProcessingDetail()

        OnProcessing(ProcessEventArgsMessage.Show, $"Processing end time: {Now.ToLongTimeString}")
    End Sub

    Public Sub CancelProcessing() Implements IProcessor.CancelProcessing
        ProcessorCancelProcessing = True
    End Sub

    Private Sub FetchPlotList(ByVal plotList As System.Collections.IList)
        ' With no list, the previous plot list, ID list and counter are left as they were.
        If plotList Is Nothing Then
            Exit Sub
        End If

        ProcessorPlotList = New List(Of IPlot)
        ProcessorPlotIDList = New List(Of Guid)

        ' Always zero here, because the list was just created.
        StepProcessedPlotCount = ProcessorPlotList.Count

        OnProcessing(ProcessEventArgsMessage.Show, "Loading Plots")
        ' Each catalog entry must implement IPlotNumberListItem, or the typed loop variable throws
        ' InvalidCastException.
        For Each plotCatalogItem As IPlotNumberListItem In plotList
            If ProcessingCanceled Then
                Exit For
            End If

            IncrementProcessedPlotCount()
            OnProcessing($"Loading Plot {plotCatalogItem.PlotNumber} ")

            ProcessorPlotIDList.Add(plotCatalogItem.PlotID)
        Next
        ' Resets the counter to zero, so the processing phase counts plots from zero.
        ClearProcessingDetail()
    End Sub

    Private Sub FetchPerAcreExpansionList()
        ProcessorPerAcreExpansionList = New SortedDictionary(Of Int16, Single)

        Using conn As New OleDbConnection(Controller.DBConnectionString)
            conn.Open()
            Using cmd As OleDbCommand = conn.CreateCommand
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "SELECT PerAcreExpansions.MinorPlot,        PerAcreExpansions.PerAcreExpansion FROM   PerAcreExpansions ORDER BY PerAcreExpansions.MinorPlot;"

                Using reader As OleDbDataReader = cmd.ExecuteReader()

                    ' Defaults used only for the fallback entry when the table has no rows.
                    Dim minorPlot As Int16 = 0
                    Dim perAcreExpansion As Single = Single.MinValue

                    ' An empty table still yields one entry, key 0 with Single.MinValue, so the
                    ' dictionary is never empty after loading.
                    If reader.HasRows Then
                        While reader.Read()
                            ' Rows with a null MinorPlot are skipped; their expansion is never
                            ' read.
                            If Not reader.IsDBNull(reader.GetOrdinal("MinorPlot")) Then
                                minorPlot = reader.GetInt16(reader.GetOrdinal("MinorPlot"))
                                If Not reader.IsDBNull(reader.GetOrdinal("PerAcreExpansion")) Then
                                    perAcreExpansion = reader.GetFloat(reader.GetOrdinal("PerAcreExpansion"))
                                Else
                                    perAcreExpansion = Single.MinValue
                                End If
                                Dim item As New KeyValuePair(Of Int16, Single)(minorPlot, perAcreExpansion)
                                ' SortedDictionary keeps keys ordered whatever the query order; a
                                ' repeated MinorPlot makes Add throw ArgumentException.
                                ProcessorPerAcreExpansionList.Add(item)
                            End If
                        End While
                    Else
                        Dim item As New KeyValuePair(Of Int16, Single)(minorPlot, perAcreExpansion)
                        ProcessorPerAcreExpansionList.Add(item)
                    End If
                End Using
            End Using
        End Using
    End Sub

    Private Sub FetchHarvestDiameterGrowthList()
        ProcessorHarvestDiameterGrowthList = New SortedDictionary(Of Int16, Single)

        Using conn As New OleDbConnection(Controller.DBConnectionString)
            conn.Open()
            Using cmd As OleDbCommand = conn.CreateCommand
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "SELECT SpeciesRegressions.SpeciesCode,        SpeciesRegressions.DefaultValue FROM   SpeciesRegressions WHERE  SpeciesRegressions.DataItem = 'HarvDiaGrowth' ORDER BY SpeciesRegressions.SpeciesCode;"

                Using reader As OleDbDataReader = cmd.ExecuteReader()

                    Dim speciesCode As Int16 = 0
                    Dim defaultValue As Single = Single.MinValue

                    ' Unlike the per-acre table, an empty result leaves this dictionary empty with
                    ' no fallback entry.
                    If reader.HasRows Then
                        While reader.Read()
                            If Not reader.IsDBNull(reader.GetOrdinal("SpeciesCode")) Then
                                speciesCode = reader.GetInt16(reader.GetOrdinal("SpeciesCode"))
                                If Not reader.IsDBNull(reader.GetOrdinal("DefaultValue")) Then
                                    defaultValue = reader.GetFloat(reader.GetOrdinal("DefaultValue"))
                                Else
                                    defaultValue = Single.MinValue
                                End If
                                Dim item As New KeyValuePair(Of Int16, Single)(speciesCode, defaultValue)
                                ' A repeated SpeciesCode makes Add throw ArgumentException.
                                ProcessorHarvestDiameterGrowthList.Add(item)
                            End If
                        End While
                    End If
                End Using
            End Using
        End Using
    End Sub

    Public Sub IncrementProcessedPlotCount()
        StepProcessedPlotCount += 1
    End Sub

    Public Sub ClearProcessingDetail()
        ' Each completed step must derive from ProcessingStepBase, or the typed loop variable
        ' throws InvalidCastException.
        For Each processStep As ProcessingStepBase In ProcessesCompleted
            processStep.ClearProcessingDetail()
        Next
        ' Clearing the list and the counter here is what lets the next phase or plot start from an
        ' empty state.
        ProcessesCompleted.Clear()
        StepProcessedPlotCount = 0
    End Sub
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' With no message, an empty string is raised with Hide.
    ''' </summary>
    Protected Overridable Sub OnProcessing()
        OnProcessing(ProcessEventArgsMessage.Hide, String.Empty)
    End Sub

    ''' <summary>
    ''' Messages sent without an explicit flag are raised with Hide; the run's headline messages
    ''' pass Show explicitly.
    ''' </summary>
    Protected Overridable Sub OnProcessing(ByVal message As String)
        OnProcessing(ProcessEventArgsMessage.Hide, message)
    End Sub

    Public Overridable Sub OnProcessing(ByVal show As ProcessEventArgsMessage, message As String)
        RaiseEvent Processing(Me, New ProcessEventArgs(show, message))
    End Sub
#End Region

End Class
