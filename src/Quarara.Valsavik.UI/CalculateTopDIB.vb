' Converts each tree's merchantable top diameters outside bark into diameters inside bark, for
' both cubic-foot and board-foot measures, in every calculated period of every tree on the current
' plot. Process walks the tree calculation list from the business facade. For each period it takes
' the tree's calculated top DOB, falls back to the species merchantability specification when that
' value is zero, and applies the linear pair from GetDOBtoDIBCoefficientsForSpecies. Results are
' rounded to one decimal and written back per period, and each tree is saved before the next one
' is fetched. MyBase.Process runs before CurrentPlot and the tree counters are read.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Core.UI

Public Class CalculateTopDIB
    Inherits ProcessingStepBase

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Calculate Top DIB"
        End Get
    End Property

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Calculate Top DIB."
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            ' Step index 14; the three height steps in this code return 8, 9 and 10.
            Return 14
        End Get
    End Property

    Public Sub New(controller As IModuleController, processor As IProcessor)
        MyBase.New(controller, processor)
    End Sub

    Public Overrides Sub Process()
        Dim module_controller As IVALSAVIKController = Controller
        Dim business_facade As IValsavikBusinessFacade = module_controller.BusinessFacade

        MyBase.Process()

        ' The count comes from the plot's own tree collection, while the loop below reads a
        ' separate list from the business facade; the zero check only decides whether that list is
        ' opened at all.
        SetTreeCount(CurrentPlot.PlotTrees.Count)
        OnStepProcessing(String.Empty)

        If TreeCount = 0 Then
            OnStepProcessing(Space(3) & "Plot " & CurrentPlot.PlotNumber.ToString & ": No Trees")
        Else
            ' The Using block disposes the calculation list even when cancellation ends the loop
            ' early. Trees are pulled one at a time through NextItem until it returns Nothing,
            ' which ends the Do loop.
            Using trees As IProcessList = business_facade.GetTreeCalculationList(CurrentPlot.PlotKey)
                SetCurrentTree(trees.NextItem)
                Do Until CurrentTree Is Nothing
                    ' Cancellation is checked before each tree and again before each period; a
                    ' tree whose period loop was cut short is still saved before this check ends
                    ' the outer loop.
                    If Processor.ProcessingCanceled Then Exit Do
                    IncrementProcessedTreeCount()
                    OnStepProcessing(String.Empty)

                    Dim species_code As Integer
                    Dim cuft_dib, bdft_dib As Single
                    Dim cuft_dob, bdft_dob As Single

                    ' Every calculated period key of the tree is visited, and both the cubic-foot
                    ' and board-foot DIB are recomputed for each one.
                    For Each Period As Integer In CurrentTree.CalculatedPeriods.Keys
                        If Processor.ProcessingCanceled Then Exit For
                        species_code = CurrentTree.SpeciesCode

                        ' The specifications are only needed for the zero fallbacks below, but
                        ' they are looked up on every period even though the species does not
                        ' change within a tree.
                        Dim merchantability_specs = Processor.GetSpeciesMerchantabilitySpecifications(CurrentTree.SpeciesCode)

                        cuft_dob = CurrentTree.GetCalculatedCUFTTopDOBForPeriod(Period)
                        bdft_dob = CurrentTree.GetCalculatedBDFTTopDOBForPeriod(Period)

                        ' A calculated top DOB of exactly zero is treated as missing and replaced
                        ' by the species default, so a tree with no calculated tops still receives
                        ' a DIB derived from its specification.
                        If cuft_dob = 0 Then cuft_dob = merchantability_specs.CUFT_Top_DOB
                        If bdft_dob = 0 Then bdft_dob = merchantability_specs.BDFT_Top_DOB

                        ' The same species code, and so the same pair, is used for every period of
                        ' one tree.
                        Dim coefficients As Tuple(Of Double, Double) = GetDOBtoDIBCoefficientsForSpecies(species_code)

                        Dim A0 As Double = coefficients.Item1
                        Dim A1 As Double = coefficients.Item2

                        ' DIB = A0 + A1 × DOB, rounded to one decimal with Math.Round's default
                        ' to-even rule for midpoints. Example: a code in 300 To 999 with no case
                        ' of its own gives A0 = -0.16 and A1 = 0.94, so a top DOB of 8 yields
                        ' -0.16 + 7.52 = 7.36, stored as 7.4.
                        cuft_dib = CType(Math.Round((A0 + A1 * cuft_dob), 1), Single)
                        bdft_dib = CType(Math.Round((A0 + A1 * bdft_dob), 1), Single)

                        CurrentTree.ChangeCalculatedCUFTTopDIBForPeriod(Period, cuft_dib)
                        CurrentTree.ChangeCalculatedBDFTTopDIBForPeriod(Period, bdft_dib)
                    Next

                    ' Saved once per tree, after all of its periods have been changed.
                    CurrentTree.Save()
                    SetCurrentTree(trees.NextItem)
                Loop

                ' Clears the per-tree progress detail once the list is exhausted or processing is
                ' cancelled, before the list is disposed.
                ClearProcessedTreeDetail()
            End Using

            ClearProcessingDetail()
        End If
    End Sub

    ''' <summary>
    ''' Select Case takes the first matching case, so each explicitly listed code must appear above
    ''' the range that contains it: 261 is caught before 0 To 299, and every code from 310 to 972 is
    ''' caught before 300 To 999. Codes below zero or above 999 match nothing and keep the (0, 0)
    ''' pair, which makes every DIB for that species 0. Several listed codes repeat their range's
    ''' fallback pair, so they produce the same result the range would.
    ''' </summary>
    Private Shared Function GetDOBtoDIBCoefficientsForSpecies(ispc As Integer) As Tuple(Of Double, Double)

        ' Returns a Tuple containing both parts of the linear equation (as a tuple) as "A0" and "A1".
        ' The CalcDIB is calculated as "DIB = A0 + A1 * DOB".

        Dim _Result As New Tuple(Of Double, Double)(0, 0)

        Select Case ispc
            Case 12
                _Result = New Tuple(Of Double, Double)(-0.033333333, 0.933333333)
            Case 68
                ' Example: code 68 gives A0 = -0.2 and A1 = 1, so every DOB simply loses 0.2; a
                ' DOB of 6 becomes a DIB of 5.8.
                _Result = New Tuple(Of Double, Double)(-1 / 5, 1)
            Case 90
                _Result = New Tuple(Of Double, Double)(-0.166666667, 0.966666667)
            Case 94
                _Result = New Tuple(Of Double, Double)(-0.166666667, 0.966666667)
            Case 95
                _Result = New Tuple(Of Double, Double)(-0.166666667, 0.966666667)
            Case 100
                _Result = New Tuple(Of Double, Double)(-0.166666667, 0.966666667)
            Case 105
                _Result = New Tuple(Of Double, Double)(-0.166666667, 0.966666667)
            Case 110
                _Result = New Tuple(Of Double, Double)(-0.266666667, 0.966666667)
            Case 125
                _Result = New Tuple(Of Double, Double)(-0.3, 1)
            Case 129
                _Result = New Tuple(Of Double, Double)(-0.033333333, 0.933333333)
            Case 241
                _Result = New Tuple(Of Double, Double)(-0.166666667, 0.966666667)
            Case 261
                _Result = New Tuple(Of Double, Double)(0.233333333, 0.866666667)
            ' Any code from 0 to 299 not matched above uses this pair; for example, a DOB of 5
            ' gives -0.1667 + 4.8333 = 4.6667, rounded by the caller to 4.7.
            Case 0 To 299
                _Result = New Tuple(Of Double, Double)(-0.166666667, 0.966666667)
            Case 310
                _Result = New Tuple(Of Double, Double)(-3 / 50, 0.94)
            Case 316
                _Result = New Tuple(Of Double, Double)(-3 / 50, 0.94)
            Case 317
                _Result = New Tuple(Of Double, Double)(1 / 50, 0.92)
            Case 318
                _Result = New Tuple(Of Double, Double)(-3 / 50, 0.94)
            Case 370
                _Result = New Tuple(Of Double, Double)(-3 / 50, 0.94)
            Case 371
                _Result = New Tuple(Of Double, Double)(-4 / 25, 0.94)
            Case 375
                _Result = New Tuple(Of Double, Double)(-3 / 50, 0.94)
            Case 400
                _Result = New Tuple(Of Double, Double)(-4 / 25, 0.94)
            Case 407
                _Result = New Tuple(Of Double, Double)(-7 / 50, 0.96)
            Case 531
                _Result = New Tuple(Of Double, Double)(-1 / 25, 0.96)
            Case 540
                ' With a zero intercept the DIB is simply 90% of the DOB, so 10 becomes 9.0.
                _Result = New Tuple(Of Double, Double)(0, 0.9)
            Case 541
                _Result = New Tuple(Of Double, Double)(-1 / 10, 0.9)
            Case 543
                _Result = New Tuple(Of Double, Double)(-6 / 25, 0.96)
            Case 621
                _Result = New Tuple(Of Double, Double)(-21 / 50, 0.98)
            Case 740
                _Result = New Tuple(Of Double, Double)(-3 / 50, 0.94)
            Case 741
                _Result = New Tuple(Of Double, Double)(-4 / 25, 0.94)
            Case 742
                _Result = New Tuple(Of Double, Double)(0, 0.9)
            Case 743
                _Result = New Tuple(Of Double, Double)(-3 / 50, 0.94)
            Case 746
                _Result = New Tuple(Of Double, Double)(-3 / 50, 0.94)
            Case 760
                _Result = New Tuple(Of Double, Double)(-3 / 50, 0.94)
            Case 762
                _Result = New Tuple(Of Double, Double)(-3 / 50, 0.94)
            Case 800
                _Result = New Tuple(Of Double, Double)(-2 / 25, 0.92)
            Case 802
                _Result = New Tuple(Of Double, Double)(-13 / 50, 0.94)
            Case 806
                _Result = New Tuple(Of Double, Double)(-4 / 25, 0.94)
            Case 809
                _Result = New Tuple(Of Double, Double)(-17 / 50, 0.96)
            Case 823
                _Result = New Tuple(Of Double, Double)(-12 / 25, 0.92)
            Case 833
                _Result = New Tuple(Of Double, Double)(-4 / 25, 0.94)
            Case 837
                _Result = New Tuple(Of Double, Double)(-2 / 25, 0.92)
            Case 950
                _Result = New Tuple(Of Double, Double)(-13 / 50, 0.94)
            Case 951
                _Result = New Tuple(Of Double, Double)(-13 / 50, 0.94)
            Case 970
                _Result = New Tuple(Of Double, Double)(-13 / 50, 0.94)
            Case 972
                _Result = New Tuple(Of Double, Double)(-13 / 50, 0.94)
            ' Fallback for any code from 300 to 999 not listed above; it shares its pair with 371,
            ' 400, 741, 806 and 833.
            Case 300 To 999
                _Result = New Tuple(Of Double, Double)(-4 / 25, 0.94)
        End Select

        Return _Result

    End Function

End Class
