' Computes a cubic-foot merchantable height and a cubic-foot top DOB for every calculated period
' of each tree on the current plot. For each tree it loads the merchantability specifications and
' all regressions, then resets one shared QuararaTreeHeightCalculator and gives it the cubic
' height equation and cubic minimum DBH. For each period the calculator receives the calculated
' DBH, the measured cubic height and that period's regression coefficients, and its result goes to
' CalcCUFTHeight. The top DOB written to CalcCUFTTopDOB comes from GetTopDiameterOutsideBark, and
' each tree is saved after all its periods.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.Plot
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Core.UI

Public Class CalculateTreeCubicHeight
    Inherits ProcessingStepBase

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Calculate Tree Cubic Height"
        End Get
    End Property

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Calculate tree cubic height."
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            ' Index 10, one above the board-height step's 9.
            Return 10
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

        ' Set once for the whole step; the CUFTMerchHeight name routes GetTopDiameterOutsideBark
        ' into its cubic branch, and CalcCUFTTopDOB is the column the resolved top is written to.
        height_calculator.MeasuredHeightField = "CUFTMerchHeight"
        height_calculator.MeasuredTopDOBField = "CUFTMerchTopDOB"
        height_calculator.CalculatedTopDOBField = "CalcCUFTTopDOB"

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

                    ' Plot and tree are attached to the regressions before the period loop; the
                    ' period year is attached per period, ahead of the coefficient lookup.
                    allRegressions = SpeciesRegressions.GetAllRegressionsForTree(Controller, CurrentTree)
                    allRegressions.MeasuredPlot = CurrentPlot
                    allRegressions.MeasuredTree = CurrentTree

                    ' The calculator is reset per tree before the cubic equation name and minimum
                    ' DBH are assigned.
                    height_calculator.Initialize()

                    height_calculator.HeightEquationName = merchantablitySpecifications.CUFT_Height_Equation
                    height_calculator.MinimumDBH = merchantablitySpecifications.CUFT_Min_DBH

                    ' Periods are visited in reverse key order.
                    For Each Period As Integer In CurrentTree.CalculatedPeriods.Keys.Reverse
                        If Processor.ProcessingCanceled Then Exit For

                        height_calculator.CalculatedDBH = CurrentTree.GetCalculatedDBHForPeriod(Period)
                        height_calculator.MeasuredHeight = CurrentTree.GetMeasuredCubicHeightForPeriod(Period)

                        Dim MeasuredTopDOB As Single = 0
                        ' Because the cubic field name is passed, a negative measured value
                        ' resolves to the species CUFT top DOB regardless of DBH, and 999 resolves
                        ' to the same specification value.
                        MeasuredTopDOB = GetTopDiameterOutsideBark(CurrentTree.GetMeasuredCubicMerchTopDOBForPeriod(Period),
                                                                   height_calculator.MeasuredHeightField,
                                                                   height_calculator.CalculatedDBH,
                                                                   height_calculator.MinimumDBH,
                                                                   merchantablitySpecifications)

                        allRegressions.MeasuredPeriodYear = Period
                        height_calculator.RegressionCoefficients = allRegressions.GetTotalHeightRegressionForEquation(height_calculator.HeightEquationName)

                        height_calculator.Calculate()

                        CurrentTree.ChangeCalculatedField(Period, "CalcCUFTHeight", height_calculator.CalculatedHeight.ToString)
                        ' The top DOB is stored rounded to a whole number, independently of the
                        ' calculated height.
                        CurrentTree.ChangeCalculatedField(Period, height_calculator.CalculatedTopDOBField, Math.Round(MeasuredTopDOB, 0))
                    Next

                    ' A tree is still saved when cancellation stops its period loop part way; the
                    ' outer check then ends processing.
                    CurrentTree.Save()
                    SetCurrentTree(trees.NextItem)
                Loop

                ClearProcessedTreeDetail()
            End Using

            ClearProcessingDetail()
        End If
    End Sub

    ''' <summary>
    ''' Resolves a top DOB from the measured value: 0 for unknown field names, the specification
    ''' value for negative or exactly 999 measurements, otherwise the measurement itself. For the
    ''' board-foot field, a negative measurement gives -1 below the minimum DBH. Example on the
    ''' cubic field: measured -1 gives CUFT_Top_DOB, and measured 5.5 gives 5.5.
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
                ' Only the board-foot field replaces the CUFT default, with -1 or the BDFT top
                ' depending on DBH.
                If measuredHeightField = "BDFTMerchHeight" Then
                    topDOB = -1

                    If calculatedDBH >= minimumDBH Then
                        topDOB = merchantablitySpecifications.BDFT_Top_DOB
                    End If
                End If
            Else
                topDOB = measuredTopDOB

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
