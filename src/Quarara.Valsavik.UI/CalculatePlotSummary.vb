' Builds plot summaries for the current plot by feeding each tree, once per calculated period, and
' each regen record into a single plot summary accumulator, then saving what it holds. Growth
' flags on the accumulator are set before each tree-period is added and reset right after, so they
' do not carry over to the next period. The accumulator is created on first use for the current
' plot and discarded by ClearProcessingDetail, which keeps one plot's totals from mixing into the
' next. A cancellation at any point returns before the save.
Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI
Public Class CalculatePlotSummary
    Inherits ProcessingStepBase
#Region " Constructors "
    Public Sub New(controller As IModuleController, processor As IProcessor)
        MyBase.New(controller, processor)
    End Sub
#End Region
#Region " Inherited Processing Step Properties "
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Calculate Plot Summaries"
        End Get
    End Property
    Public Overrides ReadOnly Property Description As String
        Get
            Return "Calculate plot summaries for specified plot(s)."
        End Get
    End Property
    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            Return 18
        End Get
    End Property
#End Region
#Region " Class Properties "
    Private ProcessStepAccumulator As IPlotSummaryAccumulator
    ''' <summary>
    ''' On first access this fetches the current plot again through a processing list restricted to
    ''' its ID, then builds the accumulator from that plot. CurrentPlot must be set before the first
    ''' access.
    ''' </summary>
    Public Property Accumulator() As IPlotSummaryAccumulator
        Get
            If ProcessStepAccumulator Is Nothing Then
                Using pLst As IProcessList = Processor.GetPlotProcessingList()
                    pLst.IDAcceptList = New List(Of Guid)() From {CurrentPlot.PlotID}
                    Dim plot As IPlot = CType(pLst.NextItem, IPlot)
                    ProcessStepAccumulator = New PlotSummaryAccumulator(Processor, plot)
                End Using
            End If
            Return ProcessStepAccumulator
        End Get
        Set(value As IPlotSummaryAccumulator)
            ProcessStepAccumulator = value
        End Set
    End Property
#End Region
#Region " Step Processing "
    Public Overrides Sub Process()

        MyBase.Process()

        SetItemCount(CurrentPlot.PlotTrees.Count)
        OnStepProcessing(String.Empty)

        If ItemCount > 0 Then
            Using tLst As IProcessList = Processor.GetTreeListForPlot(CurrentPlot)
                SetCurrentTree(CType(tLst.NextItem, ITree))
                Do While (CurrentTree IsNot Nothing)
                    If Processor.ProcessingCanceled Then
                        Exit Do
                    End If
                    OnStepProcessing("Tree")
                    ' currentPeriodNumber is the 1-based position of the period year within the
                    ' tree's calculated periods. It is used to look up the previous key.
                    Dim currentPeriodNumber As Integer = 1
                    Dim previousperiodyear As Integer = 0
                    For Each currentperiodyear As Integer In CurrentTree.CalculatedPeriods.Keys
                        If Processor.ProcessingCanceled Then
                            Exit For
                        End If
                        If CurrentPlot.IsMeasuredInPeriod(currentperiodyear) Then
                            If currentPeriodNumber > 1 Then
                                ' Example: with keys 2005, 2010 and 2015, at 2010 the position is
                                ' 2, so ElementAt(0) gives 2005. Regular growth is flagged only
                                ' when the plot was measured in both years. Otherwise
                                ' previousperiodyear keeps its last assigned value, which is 0
                                ' before any assignment.
                                previousperiodyear = CurrentTree.CalculatedPeriods.Keys.ElementAt(currentPeriodNumber - 1 - 1)
                                If CurrentPlot.IsMeasuredInPeriod(previousperiodyear) Then
                                    Accumulator.SetToCalculateRegularGrowth()
                                End If
                            End If
                        End If
                        Accumulator.SetPeriodYear(currentperiodyear)
                        Accumulator.SetPreviousPeriodYear(previousperiodyear)
                        ' When the processor requests it, harvest growth is flagged for every
                        ' period, regardless of the measurement checks above.
                        If Processor.CalculateHarvestGrowth Then
                            Accumulator.SetToCalculateHarvestGrowth()
                        End If
                        Accumulator.AddTree(CurrentTree, Processor.TreeTracking)
                        currentPeriodNumber += 1
                        ' Clearing the growth flags makes the next period start with no growth
                        ' calculation.
                        Accumulator.ResetCalculateGrowth()
                    Next

                    IncrementProcessedItemCount()
                    SetCurrentTree(CType(tLst.NextItem, ITree))
                Loop
                ClearProcessedItemDetail()
            End Using
        Else
            OnStepProcessing(String.Format("{0}Plot {1}: No Trees", Space(3), CurrentPlot.PlotNumber.ToString))
        End If

        If Processor.ProcessingCanceled Then
            Exit Sub
        End If

        SetItemCount(CurrentPlot.PlotRegen.Count)
        OnStepProcessing(String.Empty)
        If ItemCount > 0 Then
            Using rLst As IProcessList = Processor.GetRegenListForPlot(CurrentPlot)
                SetCurrentRegen(CType(rLst.NextItem, IRegen))
                Do While CurrentRegen IsNot Nothing
                    If Processor.ProcessingCanceled Then
                        Exit Do
                    End If
                    OnStepProcessing("Regen")
                    ' Regen whose year maps to period number 0 or less is skipped and not counted.
                    ' The list must be advanced before Continue Do, otherwise the same record
                    ' would repeat forever.
                    If Processor.GetPeriodForYear(CurrentRegen.PeriodYear).Number <= 0 Then
                        SetCurrentRegen(CType(rLst.NextItem, IRegen))
                        Continue Do
                    End If
                    Accumulator.SetPeriodYear(CurrentRegen.PeriodYear)
                    Try
                        Accumulator.AddRegen(CurrentRegen)
                    Catch ex As Exception
                        Dim msg As String = String.Format("Unable to accumulate regen on plot {2}.{0}{1}{3}", Environment.NewLine, Space(3), CurrentPlot.PlotNumber, ex.Message)
                        ' The accumulator is discarded before rethrowing, so the next run starts
                        ' with a fresh one.
                        ClearProcessingDetail()
                        Throw New Exception(msg, ex)
                    End Try
                    IncrementProcessedItemCount()
                    SetCurrentRegen(CType(rLst.NextItem, IRegen))
                Loop
            End Using
            ClearProcessedItemDetail()
        Else
            OnStepProcessing(String.Format("{0}Plot {1}: No Regen", Space(3), CurrentPlot.PlotNumber.ToString))
        End If

        If Processor.ProcessingCanceled Then
            Exit Sub
        End If

        OnStepProcessing(String.Format("{0}Saving Plot Summaries", Space(3)))
        ' Summaries are saved once, after both trees and regen have been added. The
        ' ClearProcessingDetail call that follows drops the accumulator.
        Accumulator.SavePlotSummaries()
        ClearProcessingDetail()

    End Sub
    Public Overrides Sub ClearProcessingDetail()

        MyBase.ClearProcessingDetail()
        ' Dropping the accumulator forces the Accumulator getter to build a new one for the next
        ' plot.
        ProcessStepAccumulator = Nothing

    End Sub
#End Region

End Class
