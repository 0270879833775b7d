' Computes a board-foot merchantable height and a board-foot top DOB for every calculated period
' of each tree on the current plot. For each tree it loads the species merchantability
' specifications and all regressions, then resets one shared QuararaTreeHeightCalculator and
' configures it with the board-foot height equation and minimum DBH. For each period it feeds the
' calculator the calculated DBH, the measured board height and that period's regression
' coefficients, calls Calculate, and stores the height in CalcBDFTHeight. The top DOB written to
' CalcBDFTTopDOB is resolved separately by GetTopDiameterOutsideBark, and each tree is saved once
' after its periods.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.Plot
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Core.UI

Public Class CalculateTreeBoardHeight
    Inherits ProcessingStepBase

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Calculate Tree Board Height"
        End Get
    End Property

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Calculate tree board height."
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            ' Index 9, between the total-height step at 8 and the cubic-height step at 10.
            Return 9
        End Get
    End Property

    Public Sub New(controller As IModuleController, processor As IProcessor)
        MyBase.New(controller, processor)
    End Sub

    Public Overrides Sub Process()
        Dim height_calculator As New QuararaTreeHeightCalculator()
        Dim module_controller As IVALSAVIKController = Controller
        Dim business_facade As IValsavikBusinessFacade = module_controller.BusinessFacade

        MyBase.Process()

        ' These field names are set once for the whole step, outside the per-tree Initialize call.
        ' MeasuredHeightField also selects the board-foot branch in GetTopDiameterOutsideBark, and
        ' CalculatedTopDOBField names the column written on every period.
        height_calculator.MeasuredHeightField = "BDFTMerchHeight"
        height_calculator.MeasuredTopDOBField = "BDFTMerchTopDOB"
        height_calculator.CalculatedTopDOBField = "CalcBDFTTopDOB"

        SetTreeCount(CurrentPlot.PlotTrees.Count)
        OnStepProcessing(String.Empty)

        If TreeCount = 0 Then
            OnStepProcessing(Space(3) & "Plot " & CurrentPlot.PlotNumber.ToString & ": No Trees")
        Else
            Using trees As IProcessList = business_facade.GetTreeCalculationList(CurrentPlot.PlotKey)

                SetCurrentTree(trees.NextItem)
                Do Until CurrentTree Is Nothing
                    If Processor.ProcessingCanceled Then Exit Do
                    IncrementProcessedTreeCount()
                    OnStepProcessing(String.Empty)

                    Dim merchantablitySpecifications = Processor.GetSpeciesMerchantabilitySpecifications(CurrentTree.SpeciesCode)
                    Dim allRegressions As SpeciesRegressions

                    ' Regressions are fetched per tree. MeasuredPlot and MeasuredTree are set
                    ' before the period loop, and MeasuredPeriodYear is set inside it, before
                    ' coefficients for the equation are requested.
                    allRegressions = SpeciesRegressions.GetAllRegressionsForTree(Controller, CurrentTree)
                    allRegressions.MeasuredPlot = CurrentPlot
                    allRegressions.MeasuredTree = CurrentTree

                    ' The calculator is reset per tree before the board-foot equation name and
                    ' minimum DBH are assigned, so no settings carry over from the previous tree.
                    height_calculator.Initialize()

                    height_calculator.HeightEquationName = merchantablitySpecifications.BDFT_Height_Equation
                    height_calculator.MinimumDBH = merchantablitySpecifications.BDFT_Min_DBH

                    ' Periods are visited in reverse key order.
                    For Each Period As Integer In CurrentTree.CalculatedPeriods.Keys.Reverse
                        If Processor.ProcessingCanceled Then Exit For

                        height_calculator.CalculatedDBH = CurrentTree.GetCalculatedDBHForPeriod(Period)
                        height_calculator.MeasuredHeight = CurrentTree.GetMeasuredBoardHeightForPeriod(Period)

                        Dim MeasuredTopDOB As Single = 0
                        ' The top DOB is resolved from the measured value and the specifications
                        ' only; it does not feed the height calculator and is stored on its own
                        ' below.
                        MeasuredTopDOB = GetTopDiameterOutsideBark(CurrentTree.GetMeasuredBDFTMerchTopDOBForPeriod(Period),
                                                                   height_calculator.MeasuredHeightField,
                                                                   height_calculator.CalculatedDBH,
                                                                   height_calculator.MinimumDBH,
                                                                   merchantablitySpecifications)

                        allRegressions.MeasuredPeriodYear = Period
                        ' Depends on MeasuredPeriodYear having just been set, so the coefficients
                        ' match the current period.
                        height_calculator.RegressionCoefficients = allRegressions.GetTotalHeightRegressionForEquation(height_calculator.HeightEquationName)

                        height_calculator.Calculate()

                        CurrentTree.ChangeCalculatedField(Period, "CalcBDFTHeight", height_calculator.CalculatedHeight.ToString)
                        ' The resolved top DOB is rounded to a whole number; the -1 returned for
                        ' an undersized tree without a measured top is stored as -1.
                        CurrentTree.ChangeCalculatedField(Period, height_calculator.CalculatedTopDOBField, Math.Round(MeasuredTopDOB, 0))
                    Next

                    CurrentTree.Save()
                    SetCurrentTree(trees.NextItem)
                Loop

                ClearProcessedTreeDetail()
            End Using

            ClearProcessingDetail()
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 for any field other than the two merchantable-height names. A negative measured
    ''' value counts as not entered: for the board-foot field the result is -1 unless the calculated
    ''' DBH reaches the minimum, in which case it is the BDFT top DOB; for the cubic field it is the
    ''' CUFT top DOB. A measured value of exactly 999 is replaced by the matching specification
    ''' value, and any other value passes through unchanged. Example: measured -1, DBH 7.5, minimum
    ''' 9 on the board field gives -1.
    ''' </summary>
    Private Function GetTopDiameterOutsideBark(ByVal measuredTopDOB As Single,
                                               ByVal measuredHeightField As String,
                                               ByVal calculatedDBH As Single,
                                               ByVal minimumDBH As Single,
                                               ByVal merchantablitySpecifications As ISpeciesMerchSpecs) As Single
        Dim topDOB As Single = 0

        If measuredHeightField = "BDFTMerchHeight" OrElse
           measuredHeightField = "CUFTMerchHeight" Then
            If measuredTopDOB < 0 Then
                ' Top DOB not entered by user.

                topDOB = merchantablitySpecifications.CUFT_Top_DOB
                ' The CUFT default assigned just above is overwritten on the board-foot path, so
                ' it survives only for the cubic field.
                If measuredHeightField = "BDFTMerchHeight" Then
                    topDOB = -1

                    ' Equality qualifies, so a DBH of 9 with a minimum of 9 gets the BDFT top DOB.
                    If calculatedDBH >= minimumDBH Then
                        topDOB = merchantablitySpecifications.BDFT_Top_DOB
                    End If
                End If
            Else
                topDOB = measuredTopDOB

                ' Exact comparison on a Single; values such as 998.9 pass through unchanged.
                If topDOB = 999 Then
                    If measuredHeightField = "BDFTMerchHeight" Then
                        topDOB = merchantablitySpecifications.BDFT_Top_DOB
                    Else
                        topDOB = merchantablitySpecifications.CUFT_Top_DOB
                    End If
                End If
            End If
        End If

        Return topDOB
    End Function

End Class
