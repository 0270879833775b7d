' Computes a DBH and basal area for each calculated period of every tree on the current plot,
' stores them with the merchantable top diameters, and saves each tree. Periods are walked from
' the last key to the first. Each period's DBH starts from the measured value and is cleared when
' the tree is off plot, not live or under the species minimum. It may then be replaced by a
' HarvestDBHCalculator estimate, and finally by the previously handled period's DBH when
' HasGreaterDiameterInPeriodThanNextPeriod reports so.
Imports Quarara.Business.Valsavik.Inventory
Public Class PopulateDBH
    Inherits ProcessingStepBase

    ''' <summary>
    ''' Converts a DBH in inches to basal area in square feet (BA = 0.00545415 × DBH²). For a DBH of
    ''' 10 the result is 0.545415, stored as 0.545.
    ''' </summary>
    Private Const ForestersConstant As Single = 0.00545415!

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Populate DBH"
        End Get
    End Property

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Compute the DBH and BA values for all trees of specified plot(s)."
        End Get
    End Property


    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            Return 1
        End Get
    End Property

    Public Sub New(ByVal controller As Quarara.Core.UI.IModuleController, ByVal processor As IProcessor)
        MyBase.New(controller, processor)
    End Sub

    Public Overrides Sub Process()
        MyBase.Process()
        SetItemCount(CurrentPlot.PlotTrees.Count)
        OnStepProcessing()
        Dim speciesMerchantSpecs As ISpeciesMerchSpecs
        If ItemCount = 0 Then
            OnStepProcessing($"{Space(3)}Plot {CurrentPlot.PlotNumber.ToString()}: No Trees")
        Else
            Using processList = Processor.GetTreeListForPlot(CurrentPlot)
                SetCurrentTree(processList.NextItem)
                While CurrentTree IsNot Nothing
                    If Processor.ProcessingCanceled Then Exit While
                    speciesMerchantSpecs = Processor.GetSpeciesMerchantabilitySpecifications(CurrentTree.SpeciesCode)
                    Dim previousDBHyear As Integer = 0
                    ' A new calculator per tree, so harvest inputs and the last CalculatedDBH
                    ' never carry over between trees, though they do persist across the periods of
                    ' one tree.
                    Dim harvestDBHCalc = New HarvestDBHCalculator()
                    ' Index of the current periodYear within CalculatedPeriods.Keys. It starts at
                    ' the last key because the loop walks Keys in reverse, and it is decremented
                    ' at the end of each pass.
                    Dim periodCtr As Integer = CurrentTree.CalculatedPeriods.Count - 1
                    OnStepProcessing("Tree")
                    ' When the list is empty the default growth stays 0, so the single-DBH harvest
                    ' branch returns LaterPeriodDBH unchanged.
                    If Processor.HarvestDiameterGrowthList.Count > 0 Then harvestDBHCalc.DefaultAverageAnnualGrowth = Processor.HarvestDiameterGrowthList.Item(CurrentTree.SpeciesCode)
                    For Each periodYear As Integer In CurrentTree.CalculatedPeriods.Keys.Reverse
                        If Processor.ProcessingCanceled Then Exit For
                        Dim realDBH As Single = 0
                        Dim sngBA As Single = 0
                        ' realDBH stays 0 for periods in which the plot was not measured. The next
                        ' three checks can only clear it, never restore it.
                        If CurrentPlot.IsMeasuredInPeriod(periodYear) Then realDBH = CurrentTree.GetRealDBHForPeriod(periodYear)
                        If Not CurrentTree.IsOnPlotInPeriod(periodYear, Processor.TreeTracking) Then realDBH = 0
                        If Not CurrentTree.IsLive(periodYear, Processor.TreeTracking) Then realDBH = 0
                        If Not CurrentTree.GivenDiameterIsMinimumOrGreater(realDBH, speciesMerchantSpecs) Then realDBH = 0
                        ' The harvest estimate overrides every check above, so a harvest tree gets
                        ' the calculator's value even if those checks cleared it.
                        If Processor.CalculateHarvestGrowth AndAlso CurrentTree.IsHarvestTreeInPeriod(periodYear, Processor.TreeTracking) Then
                            ' Keys(periodCtr - 1) and Keys(periodCtr - 2) are the keys one and two
                            ' positions before the current one. When fewer periods exist, those
                            ' inputs keep their earlier values, which are 0 for a fresh
                            ' calculator.
                            If CurrentTree.CalculatedPeriods.Count > 1 Then
                                harvestDBHCalc.LaterPeriodYear = CurrentTree.CalculatedPeriods.Keys(periodCtr - 1)
                                harvestDBHCalc.LaterPeriodDBH = CurrentTree.GetRealDBHForPeriod(harvestDBHCalc.LaterPeriodYear)
                            End If
                            If CurrentTree.CalculatedPeriods.Count > 2 Then
                                harvestDBHCalc.EarlierPeriodYear = CurrentTree.CalculatedPeriods.Keys(periodCtr - 2)
                                harvestDBHCalc.EarlierPeriodDBH = CurrentTree.GetRealDBHForPeriod(harvestDBHCalc.EarlierPeriodYear)
                            End If
                            harvestDBHCalc.GrowthMeasurementPeriod = CurrentPlot.GetGrowthMeasurementPeriodForPeriod(periodYear)
                            harvestDBHCalc.Calculate()
                            realDBH = harvestDBHCalc.CalculatedDBH
                        End If
                        ' previousDBHyear is 0 on the first pass and afterwards holds the period
                        ' handled on the pass before, which is the next key in original key order.
                        ' When the check passes, that period's real DBH replaces the value built
                        ' above, including any harvest estimate.
                        If CurrentTree.HasGreaterDiameterInPeriodThanNextPeriod(periodYear, previousDBHyear) AndAlso CurrentTree.IsLive(previousDBHyear, Processor.TreeTracking) Then
                            realDBH = CurrentTree.GetRealDBHForPeriod(previousDBHyear)
                        End If
                        sngBA = CalculateBasalAreaForDBH(realDBH)
                        previousDBHyear = periodYear
                        CurrentTree.ChangeCalculatedDBHForPeriod(periodYear, realDBH)
                        ' Basal area is rounded to 3 decimals, while DBH is stored unrounded.
                        CurrentTree.ChangeCalculatedBasalAreaForPeriod(periodYear, Math.Round(CType(sngBA, Double), 3))
                        CurrentTree.ChangeCalculatedCUFTTopDOBForPeriod(periodYear, CurrentTree.GetRealCUFTMerchTopDOBForPeriod(periodYear))
                        CurrentTree.ChangeCalculatedBDFTTopDOBForPeriod(periodYear, CurrentTree.GetRealBDFTMerchTopDOBForPeriod(periodYear))
                        periodCtr -= 1

                    Next
                    ' Saved once per tree after all its periods, including when a cancel stopped
                    ' the period loop early.
                    CurrentTree.Save()
                    IncrementProcessedItemCount()
                    SetCurrentTree(processList.NextItem)
                End While
                ClearProcessedItemDetail()
            End Using
            ' Runs only when the plot had trees; with no trees, the current plot and counts stay
            ' set.
            ClearProcessingDetail()
        End If
    End Sub
#Region "Private methods"

    Private Function CalculateBasalAreaForDBH(dbh As Single) As Single
        Return ForestersConstant * CType(dbh ^ 2, Single)
    End Function


#End Region
End Class

''' <summary>
''' Estimates a DBH by carrying the last known DBH forward by half a growth measurement period. It
''' uses the growth rate between two measured DBHs or, when only the later one is above 0, a default
''' annual growth.
''' </summary>
Public Class HarvestDBHCalculator
    Private CalculatorLaterPeriodYear As Integer
    Private CalculatorEarlierPeriodYear As Integer
    Private CalculatorLaterPeriodDBH As Single
    Private CalculatorEarlierPeriodDBH As Single
    Private CalculatorGrowthMeasurementPeriod As Integer
    ''' <summary>
    ''' Backs DefaultAverageAnnualGrowth.
    ''' </summary>
    Private CalculatorDiameterGrowth As Single
    ''' <summary>
    ''' Starts at 0 and is written only by Calculate.
    ''' </summary>
    Private CalculatorCalculatedDBH As Single

    Public Property LaterPeriodYear As Integer
        Get
            Return Me.CalculatorLaterPeriodYear
        End Get
        Set(value As Integer)
            Me.CalculatorLaterPeriodYear = value
        End Set
    End Property


    Public Property EarlierPeriodYear As Integer
        Get
            Return Me.CalculatorEarlierPeriodYear
        End Get
        Set(value As Integer)
            Me.CalculatorEarlierPeriodYear = value
        End Set
    End Property

    Public Property LaterPeriodDBH As Single
        Get
            Return Me.CalculatorLaterPeriodDBH
        End Get
        Set(value As Single)
            Me.CalculatorLaterPeriodDBH = value
        End Set
    End Property

    Public Property EarlierPeriodDBH As Single
        Get
            Return Me.CalculatorEarlierPeriodDBH
        End Get
        Set(value As Single)
            Me.CalculatorEarlierPeriodDBH = value
        End Set
    End Property

    Public Property GrowthMeasurementPeriod As Integer
        Get
            Return Me.CalculatorGrowthMeasurementPeriod
        End Get
        Set(value As Integer)
            Me.CalculatorGrowthMeasurementPeriod = value
        End Set
    End Property

    Public Property DefaultAverageAnnualGrowth As Single
        Get
            Return Me.CalculatorDiameterGrowth
        End Get
        Set(value As Single)
            Me.CalculatorDiameterGrowth = value
        End Set
    End Property

    Public ReadOnly Property CalculatedDBH As Single
        Get
            Return Me.CalculatorCalculatedDBH
        End Get
    End Property

    ''' <summary>
    ''' Sets CalculatedDBH only when LaterPeriodDBH is above 0. Otherwise the previous result stays.
    ''' The first branch takes the growth per year over the years from EarlierPeriodYear to
    ''' LaterPeriodYear, or over GrowthMeasurementPeriod when those years are not apart.
    ''' </summary>
    Public Sub Calculate()
        If Me.EarlierPeriodDBH > 0 Then
            If Me.LaterPeriodDBH > 0 Then
                Dim years As Integer = Me.LaterPeriodYear - Me.EarlierPeriodYear
                If years <= 0 Then years = Me.GrowthMeasurementPeriod
                ' Example: EarlierPeriodDBH 8.0 and LaterPeriodDBH 10.0 ten years apart, with
                ' GrowthMeasurementPeriod 10. The growth is (10.0 - 8.0) / 10 = 0.2 per year,
                ' times 10 / 2 = 5, which gives 11.0.
                Me.CalculatorCalculatedDBH = Me.LaterPeriodDBH + (((Me.LaterPeriodDBH - Me.EarlierPeriodDBH) / years) * CType(Me.GrowthMeasurementPeriod / 2, Single))
            End If
        ElseIf Me.LaterPeriodDBH > 0 Then
            ' Example: LaterPeriodDBH 10.0, DefaultAverageAnnualGrowth 0.3 and
            ' GrowthMeasurementPeriod 5 give 10.0 + 0.3 × 2.5 = 10.75. The / is floating division,
            ' so an odd period keeps its half year.
            Me.CalculatorCalculatedDBH = Me.LaterPeriodDBH + (Me.DefaultAverageAnnualGrowth * CType(Me.GrowthMeasurementPeriod / 2, Single))
        End If
    End Sub
End Class
