' Computes each tree's total height for every calculated period on the current plot, using the
' species' total-height equation. Trees and regressions come from the processor rather than a
' business facade. One QuararaTreeHeightCalculator is reset per tree and, for each period, fed the
' calculated DBH, the measured total height and that period's regression coefficients before
' Calculate runs. The result is written through ChangeCalculatedTotalHeightForPeriod, and progress
' is counted as items, incremented only after a tree is saved.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.Plot
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Core.UI

Public Class CalculateTreeTotalHeight
    Inherits ProcessingStepBase

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Calculate Total Tree Heights"
        End Get
    End Property

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Calculate tree height of a specified type."
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            Return 8
        End Get
    End Property

    Public Sub New(controller As IModuleController, processor As IProcessor)
        MyBase.New(controller, processor)
    End Sub

    Public Overrides Sub Process()
        Dim height_calculator As New QuararaTreeHeightCalculator()

        MyBase.Process()

        ' Only the measured-height field is set; this step writes no top DOB, so the top DOB field
        ' names stay unset.
        height_calculator.MeasuredHeightField = "TotalHeight"

        SetItemCount(CurrentPlot.PlotTrees.Count)
        OnStepProcessing()

        If ItemCount = 0 Then
            OnStepProcessing(Space(3) & "Plot " & CurrentPlot.PlotNumber.ToString & ": No Trees")
        Else
            ' The Using block disposes the processor's tree list even when cancellation ends the
            ' loop early.
            Using trees As IProcessList = Processor.GetTreeListForPlot(CurrentPlot)

                SetCurrentTree(trees.NextItem)
                Do Until CurrentTree Is Nothing
                    If Processor.ProcessingCanceled Then Exit Do
                    OnStepProcessing("Tree")

                    Dim merchantablitySpecifications = Processor.GetSpeciesMerchantabilitySpecifications(CurrentTree.SpeciesCode)
                    Dim allRegressions As ISpeciesRegressions

                    allRegressions = Processor.GetAllRegressionsForTree(CurrentTree)
                    allRegressions.MeasuredPlot = CurrentPlot
                    allRegressions.MeasuredTree = CurrentTree

                    height_calculator.Initialize()

                    height_calculator.HeightEquationName = merchantablitySpecifications.Total_Height_Equation
                    ' The minimum DBH is taken from the cubic-foot specification, since no
                    ' separate total-height minimum is read here.
                    height_calculator.MinimumDBH = merchantablitySpecifications.CUFT_Min_DBH

                    ' Periods are visited in reverse key order, with cancellation checked before
                    ' each one.
                    For Each Period As Integer In CurrentTree.CalculatedPeriods.Keys.Reverse
                        If Processor.ProcessingCanceled Then Exit For

                        height_calculator.CalculatedDBH = CurrentTree.GetCalculatedDBHForPeriod(Period)
                        height_calculator.MeasuredHeight = CurrentTree.GetMeasuredTotalHeightForPeriod(Period)

                        ' The period year must be set before the coefficient lookup on the next
                        ' line, so the regression matches this period.
                        allRegressions.MeasuredPeriodYear = Period
                        height_calculator.RegressionCoefficients = allRegressions.GetTotalHeightRegressionForEquation(height_calculator.HeightEquationName)

                        height_calculator.Calculate()

                        CurrentTree.ChangeCalculatedTotalHeightForPeriod(Period, height_calculator.CalculatedHeight)
                    Next

                    CurrentTree.Save()
                    ' Counted after Save, so a tree skipped by the cancellation check at the top
                    ' of the loop is not counted, while a tree whose period loop was cancelled
                    ' part way is saved and counted.
                    IncrementProcessedItemCount()
                    SetCurrentTree(trees.NextItem)
                Loop

                ClearProcessedItemDetail()
            End Using

            ClearProcessingDetail()
        End If
    End Sub

End Class
