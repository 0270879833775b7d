' Builds per-period plot summaries by adding trees and regeneration one at a time into running
' totals, then writes all the totals to the database. The constructor creates one PlotSummary for
' each plot measurement year. Each PlotSummary holds one PlotSummaryDetail row for each
' VolumeKeyType. Callers first set the period year, the previous period year and the growth flags,
' because AddTree and AddRegen read that shared state to choose the year's summary, the detail row
' and which period's tree values to add. Per-tree values come from the tree, plot and regen
' processing extensions, and SavePlotSummaries then saves every row over one OleDb connection.
Imports Quarara.Business.Valsavik.Extensions
Imports Quarara.Business.Valsavik.Extensions.PlotProcessingExtensions
Imports Quarara.Business.Valsavik.Extensions.TreeProcessingExtensions
Imports Quarara.Business.Valsavik.Extensions.RegenProcessingExtensions
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Quarara.Business.Valsavik.Inventory

''' <summary>
''' The current tree, regen, years and flags live in fields, so calls on one instance depend on the
''' order they are made in and should not run concurrently.
''' </summary>
Public Class PlotSummaryAccumulator
    Implements IPlotSummaryAccumulator

#Region "Accumulator"

    Private AccumulatorProcessor As IProcessor
    Private AccumulatorPlot As IPlot
    ''' <summary>
    ''' Set by AddTree and read by every private tree helper, none of which takes a tree argument.
    ''' </summary>
    Private AccumulatorTree As ITree
    ''' <summary>
    ''' Set by AddRegen and read by both regen helpers.
    ''' </summary>
    Private AccumulatorRegen As IRegen
    ''' <summary>
    ''' Selects which PlotSummary every add writes to; it must be one of the plot's measurement
    ''' keys, or the Item lookup throws KeyNotFoundException.
    ''' </summary>
    Private AccumulatorPeriodYear As Integer
    ''' <summary>
    ''' Zero is treated as having no previous measurement: harvest and mortality then take trees per
    ''' acre from the current period, and mortality clears live growth instead of subtracting from
    ''' it.
    ''' </summary>
    Private AccumulatorPreviousPeriodYear As Integer

    ''' <summary>
    ''' When True, the live, harvest and mortality adds also accumulate growth;
    ''' RemoveMortalityFromLiveGrossAndTimber runs whether or not it is set.
    ''' </summary>
    Private AccumulatorDoGrowth As Boolean = False
    ''' <summary>
    ''' When True, harvested trees are valued as of the previous period rather than the current one.
    ''' </summary>
    Private AccumulatorDoHarvestGrowth As Boolean = False

    ''' <summary>
    ''' Creates one summary per measurement key, using the key as the period year and labelling it
    ''' with the measurement's PlotMeasKey value; SortedDictionary.Add throws ArgumentException if a
    ''' key repeats.
    ''' </summary>
    Public Sub New(processor As IProcessor, plot As IPlot)
        AccumulatorProcessor = processor
        AccumulatorPlot = plot
        For Each key As Integer In AccumulatorPlot.Measurements.Keys
            AccumulatorPlotSummaries.Add(key, New PlotSummary(AccumulatorPlot.GetMeasurementForPeriod(key, "PlotMeasKey"), key))
        Next
    End Sub

#Region "Plot Summary"

    ''' <summary>
    ''' Throws KeyNotFoundException for a year that is not one of the plot's measurement keys.
    ''' </summary>
    Public ReadOnly Property PlotSummary(periodYear As Integer) As PlotSummary
        Get
            Return AccumulatorPlotSummaries.Item(periodYear)
        End Get
    End Property

    ''' <summary>
    ''' Sorted by period year, so enumeration and saving run in ascending year order.
    ''' </summary>
    Private AccumulatorPlotSummaries As New Generic.SortedDictionary(Of Integer, PlotSummary)
    Private AccumulatorPlotSummary As PlotSummary
    ''' <summary>
    ''' Returns the dictionary itself, so changes made through it affect what SavePlotSummaries
    ''' writes.
    ''' </summary>
    Public ReadOnly Property PlotSummaries As Generic.SortedDictionary(Of Integer, PlotSummary)
        Get
            Return AccumulatorPlotSummaries
        End Get
    End Property

    Public Sub SetPlotSummary(summary As PlotSummary) Implements IPlotSummaryAccumulator.SetPlotSummary
        AccumulatorPlotSummary = summary
    End Sub

    ''' <summary>
    ''' The flag stays set until it is reset, so a caller processing several periods must reset it
    ''' for periods that should not get growth.
    ''' </summary>
    Public Sub SetToCalculateRegularGrowth() Implements IPlotSummaryAccumulator.SetToCalculateRegularGrowth
        AccumulatorDoGrowth = True
    End Sub
    Public Sub ResetCalculateGrowth() Implements IPlotSummaryAccumulator.ResetCalculateGrowth
        AccumulatorDoGrowth = False
    End Sub

    Public Sub SetToCalculateHarvestGrowth() Implements IPlotSummaryAccumulator.SetToCalculateHarvestGrowth
        AccumulatorDoHarvestGrowth = True
    End Sub
    Public Sub ResetCalculateHarvestGrowth() Implements IPlotSummaryAccumulator.ResetCalculateHarvestGrowth
        AccumulatorDoHarvestGrowth = False
    End Sub

    ''' <summary>
    ''' Must be called before AddTree or AddRegen for each period, since both write into the summary
    ''' for this year.
    ''' </summary>
    Public Sub SetPeriodYear(periodYear As Integer) Implements IPlotSummaryAccumulator.SetPeriodYear
        AccumulatorPeriodYear = periodYear
    End Sub

    Public Sub SetPreviousPeriodYear(previousPeriodYear As Integer) Implements IPlotSummaryAccumulator.SetPreviousPeriodYear
        AccumulatorPreviousPeriodYear = previousPeriodYear
    End Sub

#End Region

    ''' <summary>
    ''' Chooses a path from the tree's life stage in this period. Live trees feed the all-live gross
    ''' totals only when they have a calculated DBH for the period, and feed the timber or woodland
    ''' net totals by species regardless of DBH. Harvest and mortality count timber species only.
    ''' Any other stage adds nothing.
    ''' </summary>
    Public Sub AddTree(tree As ITree, trackingType As TreeTrackingType) Implements IPlotSummaryAccumulator.AddTree
        AccumulatorTree = tree
        Select Case GetLifeStage(AccumulatorTree, AccumulatorPeriodYear, trackingType)
            Case TreeLifeStage.Live
                If HasCalculatedDBHInPeriod(AccumulatorTree, AccumulatorPeriodYear) Then
                    AddTreeToLiveAllGrossValues()
                End If
                If TreeProcessingExtensions.IsTimberSpecies(AccumulatorTree, AccumulatorProcessor) Then
                    AddTreeToLiveTimberlandNetValues()
                End If
                If TreeProcessingExtensions.IsWoodlandSpecies(AccumulatorTree, AccumulatorProcessor) Then
                    AddTreeToLiveWoodlandNetValues()
                End If
            Case TreeLifeStage.Harvest
                If TreeProcessingExtensions.IsTimberSpecies(AccumulatorTree, AccumulatorProcessor) Then
                    AddTreeToHarvestValues()
                End If
            Case TreeLifeStage.Mortality
                If TreeProcessingExtensions.IsTimberSpecies(AccumulatorTree, AccumulatorProcessor) Then
                    AddTreeToMortalityValues()
                End If
        End Select
    End Sub

#Region "Add Tree to Values"

    ''' <summary>
    ''' Adds the tree's stand metrics and gross volumes to the AllLive row; growth is added only for
    ''' timber species, so woodland trees contribute volume here but no growth.
    ''' </summary>
    Private Sub AddTreeToLiveAllGrossValues()
        AddTreeToLiveExpansionValuesFor(VolumeKeyType.AllLive)
        ' The VolumeKeyType value is used as a list position into the PlotSummary; see its
        ' constructor for when that position matches the key.
        With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(VolumeKeyType.AllLive)
            .CUFTVolume += GetPlotSummaryCUFTGrossVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear)
            .CUFTSawTimber += GetPlotSummaryCUFTGrossSawTimberVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear)
            .BDFTVolume += GetPlotSummaryBDFTGrossVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear)
            If AccumulatorDoGrowth AndAlso TreeProcessingExtensions.IsTimberSpecies(AccumulatorTree, AccumulatorProcessor) Then
                AddTreeToLiveGrowthValuesFor(VolumeKeyType.AllLive)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Uses net rather than gross volumes; the caller has already checked that the species is
    ''' timber, so growth depends only on the flag.
    ''' </summary>
    Private Sub AddTreeToLiveTimberlandNetValues()
        AddTreeToLiveExpansionValuesFor(VolumeKeyType.TimberLive)
        With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(VolumeKeyType.TimberLive)
            .CUFTVolume += GetPlotSummaryCUFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear)
            .CUFTSawTimber += GetPlotSummaryCUFTNetSawTimberVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear)
            .BDFTVolume += GetPlotSummaryBDFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear)
            If AccumulatorDoGrowth Then
                AddTreeToLiveGrowthValuesFor(VolumeKeyType.TimberLive)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Woodland rows get stand metrics and net volume but never growth.
    ''' </summary>
    Private Sub AddTreeToLiveWoodlandNetValues()
        AddTreeToLiveExpansionValuesFor(VolumeKeyType.WoodlandLive)
        With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(VolumeKeyType.WoodlandLive)
            .CUFTVolume += GetPlotSummaryCUFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear)
            .CUFTSawTimber += GetPlotSummaryCUFTNetSawTimberVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear)
            .BDFTVolume += GetPlotSummaryBDFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear)
        End With
    End Sub

    ''' <summary>
    ''' Shared by all three live paths, so a tree counted in AllLive and TimberLive adds its trees
    ''' per acre, diameter, basal area and SDI to each row separately.
    ''' </summary>
    Private Sub AddTreeToLiveExpansionValuesFor(volumeKey As VolumeKeyType)
        With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(volumeKey)
            .TreesPerAcre += GetPlotSummaryAdjustedPerAcreExpansionForPeriod(AccumulatorTree, AccumulatorPeriodYear)
            .QuadraticMeanDiameter += GetPlotSummmaryQuadraticMeanDiameterForPeriod(AccumulatorTree, AccumulatorPeriodYear)
            .BasalAreaAcre += GetPlotSummaryBasalAreaForPeriod(AccumulatorTree, AccumulatorPeriodYear)
            .SummationSDI += GetPlotSummaryTreeSDIForPeriod(AccumulatorTree, AccumulatorPeriodYear)
        End With
    End Sub

    ''' <summary>
    ''' Live growth comes from the extension, which receives both years and the plot's growth
    ''' measurement period for the current year.
    ''' </summary>
    Private Sub AddTreeToLiveGrowthValuesFor(volumeKey As VolumeKeyType)
        With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(volumeKey)
            Dim growthmeasperiod As Integer = GetGrowthMeasurementPeriodForPeriod(AccumulatorPlot, AccumulatorPeriodYear)
            .CUFTGrowth += GetPlotSummaryCUFTNetGrowthVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear, AccumulatorPreviousPeriodYear, growthmeasperiod)
            .BDFTGrowth += GetPlotSummaryBDFTNetGrowthVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear, AccumulatorPreviousPeriodYear, growthmeasperiod)
        End With
    End Sub

    ''' <summary>
    ''' Harvest rows use net volume. With harvest growth on, the tree is valued at the previous
    ''' period. When no previous year is set, trees per acre falls back to the current period, but
    ''' the other metrics still read year 0.
    ''' </summary>
    Private Sub AddTreeToHarvestValues()
        With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(VolumeKeyType.Harvest)
            If AccumulatorDoHarvestGrowth Then
                If AccumulatorPreviousPeriodYear = 0 Then
                    .TreesPerAcre += GetPlotSummaryAdjustedPerAcreExpansionForPeriod(AccumulatorTree, AccumulatorPeriodYear)
                Else
                    .TreesPerAcre += GetPlotSummaryAdjustedPerAcreExpansionForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear)
                End If
                .QuadraticMeanDiameter += GetPlotSummmaryQuadraticMeanDiameterForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear)
                .BasalAreaAcre += GetPlotSummaryBasalAreaForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear)
                .CUFTVolume += GetPlotSummaryCUFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear)
                .CUFTSawTimber += GetPlotSummaryCUFTNetSawTimberVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear)
                .BDFTVolume += GetPlotSummaryBDFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear)
                If AccumulatorDoGrowth Then
                    Dim growthmeasperiod As Integer = GetGrowthMeasurementPeriodForPeriod(AccumulatorPlot, AccumulatorPeriodYear)
                    ' Harvest growth is the whole net volume spread over the growth period; for
                    ' example, a net volume of 120 over a period of 5 adds 24 to CUFTGrowth. A
                    ' period of 0 or less adds nothing instead of being divided into the total.
                    If growthmeasperiod > 0 Then
                        .CUFTGrowth += (GetPlotSummaryCUFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear) / growthmeasperiod)
                        .BDFTGrowth += (GetPlotSummaryBDFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear) / growthmeasperiod)
                    End If
                End If
            Else
                ' Without harvest growth, the tree is valued at the current period, and growth
                ' divides the current net volume instead of the previous one.
                .TreesPerAcre += GetPlotSummaryAdjustedPerAcreExpansionForPeriod(AccumulatorTree, AccumulatorPeriodYear)
                .QuadraticMeanDiameter += GetPlotSummmaryQuadraticMeanDiameterForPeriod(AccumulatorTree, AccumulatorPeriodYear)
                .BasalAreaAcre += GetPlotSummaryBasalAreaForPeriod(AccumulatorTree, AccumulatorPeriodYear)
                .CUFTVolume += GetPlotSummaryCUFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear)
                .CUFTSawTimber += GetPlotSummaryCUFTNetSawTimberVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear)
                .BDFTVolume += GetPlotSummaryBDFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear)
                If AccumulatorDoGrowth Then
                    Dim growthmeasperiod As Integer = GetGrowthMeasurementPeriodForPeriod(AccumulatorPlot, AccumulatorPeriodYear)
                    If growthmeasperiod > 0 Then
                        .CUFTGrowth += GetPlotSummaryCUFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear) / growthmeasperiod
                        .BDFTGrowth += GetPlotSummaryBDFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPeriodYear) / growthmeasperiod
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Mortality is valued at the previous period, except trees per acre when no previous year is
    ''' set; the dead tree's volume is then taken out of live growth.
    ''' </summary>
    Private Sub AddTreeToMortalityValues()
        With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(VolumeKeyType.Mortality)
            If AccumulatorPreviousPeriodYear = 0 Then
                .TreesPerAcre += GetPlotSummaryAdjustedPerAcreExpansionForPeriod(AccumulatorTree, AccumulatorPeriodYear)
            Else
                .TreesPerAcre += GetPlotSummaryAdjustedPerAcreExpansionForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear)
            End If
            .QuadraticMeanDiameter += GetPlotSummmaryQuadraticMeanDiameterForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear)
            .BasalAreaAcre += GetPlotSummaryBasalAreaForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear)
            .CUFTVolume += GetPlotSummaryCUFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear)
            .CUFTSawTimber += GetPlotSummaryCUFTNetSawTimberVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear)
            .BDFTVolume += GetPlotSummaryBDFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear)
            If AccumulatorDoGrowth Then
                Dim growthmeasperiod As Integer = GetGrowthMeasurementPeriodForPeriod(AccumulatorPlot, AccumulatorPeriodYear)
                If growthmeasperiod > 0 Then
                    .CUFTGrowth += GetPlotSummaryCUFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear) / growthmeasperiod
                    .BDFTGrowth += GetPlotSummaryBDFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear) / growthmeasperiod
                End If
            End If
        End With
        ' Runs after the mortality row is updated and regardless of AccumulatorDoGrowth.
        RemoveMortalityFromLiveGrossAndTimber()
    End Sub

    ''' <summary>
    ''' Subtracts the dead tree's previous-period volume, divided by the growth period, from live
    ''' growth: gross volume from AllLive and net volume from TimberLive. For example, a gross
    ''' volume of 200 over a period of 10 lowers AllLive CUFTGrowth by 20. Woodland growth is not
    ''' changed.
    ''' </summary>
    Private Sub RemoveMortalityFromLiveGrossAndTimber()
        Dim growthmeasperiod As Integer = GetGrowthMeasurementPeriodForPeriod(AccumulatorPlot, AccumulatorPeriodYear)
        If AccumulatorPreviousPeriodYear > 0 AndAlso growthmeasperiod > 0 Then
            With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(VolumeKeyType.AllLive)
                .CUFTGrowth -= GetPlotSummaryCUFTGrossVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear) / growthmeasperiod
                .BDFTGrowth -= GetPlotSummaryBDFTGrossVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear) / growthmeasperiod
            End With
            With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(VolumeKeyType.TimberLive)
                .CUFTGrowth -= GetPlotSummaryCUFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear) / growthmeasperiod
                .BDFTGrowth -= GetPlotSummaryBDFTNetVolumeForPeriod(AccumulatorTree, AccumulatorPreviousPeriodYear) / growthmeasperiod
            End With
        Else
            ' Without a previous year or a positive period, this year's live growth is set to 0.
            ' This discards growth already added by earlier trees in the same year, but not growth
            ' from trees added afterwards.
            With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(VolumeKeyType.AllLive)
                .CUFTGrowth = 0
                .BDFTGrowth = 0
            End With
            With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(VolumeKeyType.TimberLive)
                .CUFTGrowth = 0
                .BDFTGrowth = 0
            End With
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The woodland and timber checks are independent, so a regen matching both is counted in both
    ''' sets of AllLive columns; regen never touches any other row.
    ''' </summary>
    Public Sub AddRegen(regen As IRegen) Implements IPlotSummaryAccumulator.AddRegen
        AccumulatorRegen = regen
        If RegenProcessingExtensions.IsWoodlandSpecies(AccumulatorRegen, AccumulatorProcessor) Then
            AddRegenToLiveAllGrossWoodlandValues()
        End If
        If RegenProcessingExtensions.IsTimberSpecies(AccumulatorRegen, AccumulatorProcessor) Then
            AddRegenToLiveAllGrossTimberlandValues()
        End If
    End Sub

#Region "Add Regen to Values"

    Private Sub AddRegenToLiveAllGrossWoodlandValues()
        ' The expanded count is the per-acre expansion times the measured stems, rounded to a
        ' whole Int16; for example, 6.018 times 3 stems gives 18.054, which becomes 18. A product
        ' outside the Int16 range raises OverflowException, which this path does not wrap.
        Dim expandedstemcount As Int16 = CType(GetAdjustedPerAcreExpansion(AccumulatorRegen) * GetMeasuredStemCount(AccumulatorRegen), Int16)
        With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(VolumeKeyType.AllLive)
            ' The size classes are tested separately, so a regen matching more than one adds its
            ' count to each.
            If IsSeedling(AccumulatorRegen) Then
                .WoodSeedAcre += expandedstemcount
            End If
            If IsSapling2(AccumulatorRegen) Then
                .WoodSap2Acre += expandedstemcount
            End If
            If IsSapling4(AccumulatorRegen) Then
                .WoodSap4Acre += expandedstemcount
            End If
        End With
    End Sub

    Private Sub AddRegenToLiveAllGrossTimberlandValues()
        Dim expandedstemcount As Int16
        Try
            ' Same rounding and Int16 range as the woodland path, but an overflow is rethrown with
            ' a message, with the original exception kept as the inner exception.
            expandedstemcount = CType(GetAdjustedPerAcreExpansion(AccumulatorRegen) * GetMeasuredStemCount(AccumulatorRegen), Int16)
        Catch ex As OverflowException
            Throw New Exception("Expanded per acre Regen stem count exceeds capacity.", ex)
        End Try
        With AccumulatorPlotSummaries.Item(AccumulatorPeriodYear).Item(VolumeKeyType.AllLive)
            ' An OverflowException raised while adding to the running per-acre totals is rethrown
            ' with a message naming the size class.
            Try
                If IsSeedling(AccumulatorRegen) Then
                    .TimbSeedAcre += expandedstemcount
                End If
                If IsSapling2(AccumulatorRegen) Then
                    .TimbSap2Acre += expandedstemcount
                End If
                If IsSapling4(AccumulatorRegen) Then
                    .TimbSap4Acre += expandedstemcount
                End If
            Catch ex As OverflowException
                ' The message names the first class the regen matches, checked in seedling,
                ' 2-inch, 4-inch order.
                If IsSeedling(AccumulatorRegen) Then
                    Throw New Exception("Accumulated Seedlings per acre capacity has been exceeded.", ex)
                End If
                If IsSapling2(AccumulatorRegen) Then
                    Throw New Exception("Accumulated 2"" Saplings per acre capacity has been exceeded.", ex)
                End If
                If IsSapling4(AccumulatorRegen) Then
                    Throw New Exception("Accumulated 4"" Saplings per acre capacity has been exceeded.", ex)
                End If
            End Try
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Opens one connection from the controller's connection string and saves every summary through
    ''' it in ascending year order; Using closes the connection even when a save throws.
    ''' </summary>
    Public Sub SavePlotSummaries() Implements IPlotSummaryAccumulator.SavePlotSummaries
        Using connection As New OleDbConnection(AccumulatorProcessor.Controller.DBConnectionString)
            connection.Open()
            For Each planpdsum As PlotSummary In AccumulatorPlotSummaries.Values
                planpdsum.SaveSummaryDetail(connection)
            Next
        End Using
    End Sub

#End Region

End Class

''' <summary>
''' One period's summary: a bindable list of one PlotSummaryDetail per VolumeKeyType, in which the
''' accumulator finds a row by using the key's value as its index.
''' </summary>
Public Class PlotSummary
    Inherits BindingList(Of PlotSummaryDetail)

    ''' <summary>
    ''' A new ID is generated in each constructor call and stamped on every detail, so all rows of
    ''' one summary share an ID and a new accumulator produces new IDs.
    ''' </summary>
    Private ListPlotMeasurementID As Guid
    Private ListPlotMeasurementKey As String
    Private ListPeriodYear As Integer

    Public Sub New(measurementKey As String, periodYear As Integer)
        ListPlotMeasurementID = Guid.NewGuid
        ListPlotMeasurementKey = measurementKey
        ListPeriodYear = periodYear
        ' Enum.GetValues returns the values in ascending order, so a row's list position equals
        ' its key's value only when the values start at 0 and have no gaps.
        For Each volkey As VolumeKeyType In [Enum].GetValues(GetType(VolumeKeyType))
            Dim plsumdet As New PlotSummaryDetail
            plsumdet.SetDetailMeasurementID(ListPlotMeasurementID)
            plsumdet.SetDetailPlotMeasurementKey(ListPlotMeasurementKey)
            plsumdet.SetVolumeKey(volkey)
            Me.Add(plsumdet)
        Next
    End Sub

    ''' <summary>
    ''' Expects an open connection, as SavePlotSummaries provides, and saves the rows in list order.
    ''' </summary>
    Public Sub SaveSummaryDetail(connection As OleDbConnection)
        For Each plsumdet As PlotSummaryDetail In Me
            plsumdet.Save(connection)
        Next
    End Sub

End Class
