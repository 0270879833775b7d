' Computes a form class for every tree on the current plot, for each calculated period of that
' tree, and stores each result on the tree. For each tree it loads the species merchantability
' specifications, which name the form class equation, and the tree's regressions. The regressions
' are bound to the current plot, tree and period year, so the coefficients chosen for that
' equation follow the tree's strata criteria. The calculator is reset once per tree and then given
' DBH, height and a below-minimum flag for each period. A failure to load species data or to
' calculate stops the step with an exception that names the plot, tree and species.
Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI
Public Class CalculateFormClass
    Inherits ProcessingStepBase
#Region " Inherited Processing Step Properties "
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Calculate Form Class"
        End Get
    End Property
    Public Overrides ReadOnly Property Description As String
        Get
            Return "Calculate tree form class."
        End Get
    End Property
    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            Return 11
        End Get
    End Property
#End Region
#Region " Constructors "
    Public Sub New(controller As IModuleController, processor As IProcessor)
        MyBase.New(controller, processor)
    End Sub
#End Region
#Region " Step Processing "
    Public Overrides Sub Process()

        Dim sp_specs As ISpeciesMerchSpecs = Nothing
        Dim sp_regressions As ISpeciesRegressions
        Dim fcCalculator As New QuararaFormClassCalculator

        MyBase.Process()
        ' The tree count drives progress reporting. When it is zero the tree loop is skipped and
        ' the step only reports that the plot has no trees.
        SetItemCount(CurrentPlot.PlotTrees.Count)
        OnStepProcessing()

        If ItemCount = 0 Then
            OnStepProcessing(String.Format("{0}Plot {1}: No Trees", Space(3), CurrentPlot.PlotNumber.ToString))
        Else
            Using trees As IProcessList = Processor.GetTreeListForPlot(CurrentPlot)
                SetCurrentTree(CType(trees.NextItem, ITree))
                Do While CurrentTree IsNot Nothing
                    ' Cancellation is checked before each tree and again before each period. If a
                    ' cancel happens inside the period loop, the current tree is still saved and
                    ' counted before the next check ends the loop.
                    If Processor.ProcessingCanceled Then
                        Exit Do
                    End If
                    OnStepProcessing("Tree")
                    Try
                        sp_specs = Processor.GetSpeciesMerchantabilitySpecifications(CurrentTree.SpeciesCode)
                    Catch ex As Exception
                        Dim msg As String = String.Format("{0}Unable to get Species Merchantability Specifications for species: {1} on plot {2}.{4}{0}{0}{3}", Space(3), CurrentTree.SpeciesCode, CurrentPlot.PlotNumber, ex.Message, Environment.NewLine)
                        ' The rethrown exception keeps only the original message, prefixed with
                        ' species and plot. Because the step stops here, sp_specs is never used
                        ' while it is Nothing.
                        Throw New Exception(msg)
                    End Try
                    Try
                        sp_regressions = Processor.GetAllRegressionsForTree(CurrentTree)
                    Catch ex As Exception
                        Dim msg As String = String.Format("{0}Unable to get Species Regressions for species: {1} on plot {2}.{4}{0}{0}{3}", Space(3), CurrentTree.SpeciesCode, CurrentPlot.PlotNumber, ex.Message, Environment.NewLine)
                        Throw New Exception(msg)
                    End Try
                    ' Binding the plot and tree lets the regressions' strata criteria read the
                    ' measured values they compare against.
                    sp_regressions.MeasuredPlot = CurrentPlot
                    sp_regressions.MeasuredTree = CurrentTree
                    ' The calculator is reset once per tree. The equation name comes from the
                    ' species specifications and stays fixed across all of that tree's periods.
                    fcCalculator.Initialize()
                    fcCalculator.FormClassEquationName = sp_specs.Form_Class_Equation
                    For Each period As Integer In CurrentTree.CalculatedPeriods.Keys
                        If Processor.ProcessingCanceled Then
                            Exit For
                        End If
                        ' Each period is computed on its own from that period's DBH and total
                        ' height. The flag is True when the tree is below the species minimum
                        ' diameter in that period.
                        fcCalculator.IsLessThanMinimumDBH = (CurrentTree.IsMinimumDiameterOrGreaterTree(period, sp_specs) = False)
                        fcCalculator.CalculatedDBH = CurrentTree.GetCalculatedDBHForPeriod(period)
                        fcCalculator.CalculatedHeight = CurrentTree.GetCalculatedTotalHeightForPeriod(period)
                        ' This year must be set before the coefficients are fetched, because
                        ' period-dependent criteria use it to pick the regression.
                        sp_regressions.MeasuredPeriodYear = period
                        fcCalculator.RegressionCoefficients = sp_regressions.GetFormClassRegressionForEquation(fcCalculator.FormClassEquationName)
                        Try
                            fcCalculator.Calculate()
                        Catch ex As Exception
                            Dim msg As String = String.Format("Unable to calculate Form Class for tree {2} in {3} on plot {4}.{0}{1}{5}{0}{1}{6}{0}{1}{7}", Environment.NewLine, Space(3), CurrentTree.TreeNumber, period, CurrentPlot.PlotNumber, fcCalculator.FormClassEquation, fcCalculator.FormClassEquationWithValues, ex.Message)
                            ' The message is shown in the UI first. The thrown exception then
                            ' carries the equation, the equation with its values filled in, and
                            ' the original exception.
                            OnStepProcessing(ProcessEventArgsMessage.Show, msg)
                            Throw New Exception(msg, ex)
                        End Try
                        ' The result is stored as text in the period's CalcFormClass field. The
                        ' tree itself is saved only once, after all of its periods.
                        CurrentTree.ChangeCalculatedField(period, "CalcFormClass", fcCalculator.CalculatedFormClass.ToString)
                    Next
                    CurrentTree.Save()
                    IncrementProcessedItemCount()
                    SetCurrentTree(CType(trees.NextItem, ITree))
                Loop
                ClearProcessedItemDetail()
            End Using
            ClearProcessingDetail()
        End If

    End Sub
#End Region

End Class
