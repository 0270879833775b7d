''' <summary>
''' Estimates a height for each measurement period of one tree and fits those estimates to the field
''' measurements. Calc_TreeHeight picks an equation name from the species specs for the height
''' field, loads its coefficients, and estimates a height from each period's calculated DBH.
''' TreeHgt_Calibration then shifts the estimates by the measured-minus-estimated gap and keeps
''' heights from dropping over time, and the results are written back as calculated fields.
''' GetRegressionHgtCoefficients reads coefficients from the SpeciesRegressions table and reports a
''' missing coefficient A as -99, the value Calc_TreeHeight checks for.
''' </summary>
Public Module mod05_CalcHeights
    Private VolBdFt
    Private VolCuFt
    Private VolIntl
    Private VolScrb As Double

    Public Sub Calc_TreeHeight(controller As Core.UI.IModuleController, _
                   CurrentPlot As Business.Valsavik.Inventory.IPlot,
                   currentTree As Business.Valsavik.Inventory.ITree,
                   whichstatus As Business.Valsavik.Inventory.TreeTrackingType, _
                   TreeMerchSpecs As SpeciesMerchSpecs,
                   MeasHeightField As String,
                   CalcHeightField As String,
                   ByRef report As VALSAVIKTextReport,
                   ByRef ErrorReport As VALSAVIKTextReport)

        Dim businessFacade As Business.Valsavik.IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade
        ' Each array has upper bound Count, so it holds one more element than there are periods.
        ' The loops use indexes 0 to Count - 1.
        Dim sngMeasHT(businessFacade.MeasurementPeriods.Count) As single
        Dim sngCalcHT(businessFacade.MeasurementPeriods.Count) As single
        Dim sngEstHT(businessFacade.MeasurementPeriods.Count) As single
        Dim sngcalcDBH(businessFacade.MeasurementPeriods.Count) As single
        Dim sngMerchTopDOB(businessFacade.MeasurementPeriods.Count) As single
        Dim lngCurrentYearNumber As Integer = DirectCast(controller, VALSAVIKController).CFIProject.Periods.CurrentMeasurementPeriod.Number

        Dim strMerchTopDOBField As String = ""
        Dim strCalcTopDOBField As String = ""

        ' -99 marks coefficient A as not loaded. If A is still -99 after the lookup, every
        ' eligible period uses sngDefaultHeight instead of an equation.
        Dim dblRegCoeff_A As Double = -99
        Dim dblRegCoeff_B As Double = -99
        Dim dblRegCoeff_C As Double = -99
        Dim dblRegCoeff_D As Double = -99
        Dim sngDefaultHeight As Single = 0
        Dim CalcStandard As String = Nothing
        Dim successfullyLoadedRegressions As Boolean

        ' Any other MeasHeightField leaves CalcStandard Nothing. When coefficient A is loaded,
        ' that matches no Case below and gives estimates of 0 with a report line.
        If MeasHeightField = "TotalHeight" Then
            CalcStandard = TreeMerchSpecs.Total_Height_Equation
        ElseIf MeasHeightField = "BDFTMerchHeight" Then
            CalcStandard = TreeMerchSpecs.BDFT_Height_Equation
        ElseIf MeasHeightField = "CUFTMerchHeight" Then
            CalcStandard = TreeMerchSpecs.CUFT_Height_Equation
        End If

        ' The coefficient locals and the default height are passed in for the lookup. The current
        ' measurement period number is passed rather than a per-period key.
        Call GetRegressionCoeffients(controller, currentTree.SpeciesCode.ToString(),
                                     businessFacade.CurrentMeasurementPeriod.Number,
                                     successfullyLoadedRegressions,
                                     MeasHeightField, CalcStandard,
                                     CurrentPlot, currentTree, TreeMerchSpecs,
                                     report, dblRegCoeff_A, dblRegCoeff_B, dblRegCoeff_C, dblRegCoeff_D, sngDefaultHeight)

        Dim intCounter As Integer
        Dim intMeasID As Integer
        For intCounter = 0 To businessFacade.MeasurementPeriods.Count - 1
            sngEstHT(intCounter) = 0
            sngMeasHT(intCounter) = 0
            sngCalcHT(intCounter) = 0
            sngcalcDBH(intCounter) = 0
            sngMerchTopDOB(intCounter) = 0
        Next

        ' intMeasID is the zero-based position of MeasurementID in CalculatedPeriods key order and
        ' serves as the array index. It starts at -1 so the first increment gives 0.
        intMeasID = -1
        For Each MeasurementID In currentTree.CalculatedPeriods.Keys
            intMeasID = intMeasID + 1

            Dim EstimatedHeight As Double = 0
            Dim TreeStatus = 0

            If whichstatus = Business.Valsavik.Inventory.TreeTrackingType.Status Then
                If String.IsNullOrEmpty(currentTree.Measurements(MeasurementID).Item("TreeStatus")) = True OrElse CType(currentTree.Measurements(MeasurementID).Item("TreeStatus"), Integer) < 0 Then
                    TreeStatus = -1
                Else
                    TreeStatus = CType(currentTree.Measurements(MeasurementID).Item("TreeStatus"), Integer)
                End If
            ElseIf whichstatus = Business.Valsavik.Inventory.TreeTrackingType.[Class] Then

                If String.IsNullOrEmpty(currentTree.Measurements(MeasurementID).Item("TreeClass")) = True OrElse CType(currentTree.Measurements(MeasurementID).Item("TreeClass"), Integer) < 0 Then
                    TreeStatus = -1
                Else
                    TreeStatus = CType(currentTree.Measurements(MeasurementID).Item("TreeClass"), Integer)
                End If
            ElseIf whichstatus = Business.Valsavik.Inventory.TreeTrackingType.History Then
                If String.IsNullOrEmpty(currentTree.Measurements(MeasurementID).Item("TreeHistory")) = True OrElse CType(currentTree.Measurements(MeasurementID).Item("TreeHistory"), Integer) < 0 Then
                    TreeStatus = -1
                Else
                    TreeStatus = CType(currentTree.Measurements(MeasurementID).Item("TreeHistory"), Integer)
                End If
            End If

            Dim strCalcDBHField As String = "CalcDBH"

            ' A blank or negative CalcDBH is stored as -1. That is below any non-negative cutoff,
            ' so the period gets no estimate, and calibration gives it a zero height difference.
            If String.IsNullOrEmpty(currentTree.CalculatedPeriods(MeasurementID)(strCalcDBHField)) OrElse CType(currentTree.CalculatedPeriods(MeasurementID)(strCalcDBHField), Single) < 0 Then
                sngcalcDBH(intMeasID) = -1
            Else
                sngcalcDBH(intMeasID) = CType(currentTree.CalculatedPeriods(MeasurementID)(strCalcDBHField), Single)
            End If

            Dim sngDBHCutOff As Single
            ' BDFT heights use BDFT_Min_DBH, while CUFT and total heights both use CUFT_Min_DBH.
            ' The top-DOB field names are set only for the two merchantable heights.
            If MeasHeightField = "BDFTMerchHeight" Then
                sngDBHCutOff = TreeMerchSpecs.BDFT_Min_DBH
                strMerchTopDOBField = "BDFTMerchTopDOB"
                strCalcTopDOBField = "CalcBDFTTopDOB"
            ElseIf MeasHeightField = "CUFTMerchHeight" Then
                sngDBHCutOff = TreeMerchSpecs.CUFT_Min_DBH
                strMerchTopDOBField = "CUFTMerchTopDOB"
                strCalcTopDOBField = "CalcCUFTTopDOB"
            Else
                sngDBHCutOff = TreeMerchSpecs.CUFT_Min_DBH
            End If


            ' A blank or negative measured height becomes -1. A height below the DBH cutoff, or a
            ' stored 999, becomes 0. Calibration treats only positive values as real measurements,
            ' so -1 and 0 both leave the period to be estimated.
            If String.IsNullOrEmpty(currentTree.Measurements(MeasurementID).Item(MeasHeightField)) OrElse CType(currentTree.Measurements(MeasurementID).Item(MeasHeightField), Single) < 0 Then
                sngMeasHT(intMeasID) = -1
            Else
                If sngcalcDBH(intMeasID) >= sngDBHCutOff Then
                    If CType(currentTree.Measurements(MeasurementID).Item(MeasHeightField), Single) <> 999 Then
                        sngMeasHT(intMeasID) = CType(currentTree.Measurements(MeasurementID).Item(MeasHeightField), Single)
                    Else
                        sngMeasHT(intMeasID) = 0
                    End If

                Else
                    sngMeasHT(intMeasID) = 0
                End If
            End If

            If MeasHeightField = "BDFTMerchHeight" Or MeasHeightField = "CUFTMerchHeight" Then
                ' If the stored top DOB is blank or negative, the spec default is used, except
                ' that a BDFT tree below the cutoff gets -1. Otherwise the stored value is kept,
                ' unless the measured height is exactly 999, in which case the spec default
                ' replaces it.
                If String.IsNullOrEmpty(currentTree.Measurements(MeasurementID).Item(strMerchTopDOBField)) OrElse CType(currentTree.Measurements(MeasurementID).Item(strMerchTopDOBField), Single) < 0 Then

                    If MeasHeightField = "BDFTMerchHeight" Then
                        If sngcalcDBH(intMeasID) >= sngDBHCutOff Then
                            sngMerchTopDOB(intMeasID) = TreeMerchSpecs.BDFT_Top_DOB
                        Else
                            sngMerchTopDOB(intMeasID) = -1
                        End If
                    ElseIf MeasHeightField = "CUFTMerchHeight" Then
                        sngMerchTopDOB(intMeasID) = TreeMerchSpecs.CUFT_Top_DOB
                    End If
                Else
                    If String.IsNullOrEmpty(currentTree.Measurements(MeasurementID).Item(MeasHeightField)) OrElse CType(currentTree.Measurements(MeasurementID).Item(MeasHeightField), Single) <> 999 Then
                        sngMerchTopDOB(intMeasID) = CType(currentTree.Measurements(MeasurementID).Item(strMerchTopDOBField), Single)
                    Else
                        If MeasHeightField = "BDFTMerchHeight" Then
                            sngMerchTopDOB(intMeasID) = TreeMerchSpecs.BDFT_Top_DOB
                        ElseIf MeasHeightField = "CUFTMerchHeight" Then
                            sngMerchTopDOB(intMeasID) = TreeMerchSpecs.CUFT_Top_DOB
                        End If
                    End If

                End If
            End If

            ' Periods below the DBH cutoff get an estimate of 0. Their calculated height is then 0
            ' plus whatever difference calibration carries to them.
            If sngcalcDBH(intMeasID) >= sngDBHCutOff Then
                If Not dblRegCoeff_A = -99 Then
                    ' UCase lets the equation name match regardless of case. Int truncates the
                    ' result for every equation except HGT_FPS and SPOKANE, which keep their
                    ' fractions until the final rounding.
                    Select Case UCase(CalcStandard)
                        Case "HGT_LNDBH"
                            ' Example: A = 10, B = 20 and DBH = 10 give 10 + 20 × ln 10 ≈ 56.05,
                            ' which truncates to 56.
                            sngEstHT(intMeasID) = CType(Int(dblRegCoeff_A + dblRegCoeff_B * Math.Log(sngcalcDBH(intMeasID))), Single)
                        Case "HGT_FPS"
                            Dim dbltem As Double = dblRegCoeff_B * (sngcalcDBH(intMeasID) ^ dblRegCoeff_C)
                            Dim dblteme As Double = Math.Exp(dbltem)

                            Dim sngtem As Single = 4.5 + dblRegCoeff_A * dblteme

                            sngEstHT(intMeasID) = CType(4.5 + dblRegCoeff_A * Math.Exp(dblRegCoeff_B * (sngcalcDBH(intMeasID) ^ dblRegCoeff_C)), Single)
                        Case "NWRO"
                            sngEstHT(intMeasID) = CType(Int(4.5 + dblRegCoeff_A * Math.Exp(dblRegCoeff_B * (sngcalcDBH(intMeasID) ^ dblRegCoeff_C))), Single)
                        Case "WYKOFF"
                            ' Example: A = 4.5, B = -6 and DBH = 11 give exp(4.5 - 0.5) ≈ 54.60.
                            ' Adding 4.5 gives ≈ 59.10, which truncates to 59.
                            sngEstHT(intMeasID) = CType(Int(4.5 + Math.Exp(dblRegCoeff_A + dblRegCoeff_B / (sngcalcDBH(intMeasID) + 1))), Single)
                        Case "HGT_MESC92"
                            sngEstHT(intMeasID) = CType(Int(dblRegCoeff_A + (dblRegCoeff_B * sngcalcDBH(intMeasID)) + (dblRegCoeff_C * sngcalcDBH(intMeasID) ^ 2)), Single)
                        Case "SPOKANE"
                            sngEstHT(intMeasID) = CType(Math.Exp(dblRegCoeff_A - dblRegCoeff_B / (sngcalcDBH(intMeasID) + 1)) + 4.5, Single)


                        Case Else
                            report.WriteLine("Couldn't find a " & MeasHeightField & " regression equation named " & CalcStandard & " for species " & TreeMerchSpecs.Spec_SpeciesName & " " & TreeMerchSpecs.Spec_SpeciesName)
                            sngEstHT(intMeasID) = 0
                    End Select
                Else
                    ' Coefficient A was never loaded, so the species default height stands in for
                    ' the equation.
                    sngEstHT(intMeasID) = sngDefaultHeight
                End If
            Else
                sngEstHT(intMeasID) = 0
            End If

        Next

        ' Arrays are reference types, so the elements that calibration fills in sngCalcHT are
        ' visible here afterwards.
        Call TreeHgt_Calibration(controller, sngcalcDBH, sngMeasHT, sngEstHT, sngCalcHT)
        intMeasID = -1

        Using oleDBConnection As New System.Data.OleDb.OleDbConnection(DirectCast(controller, VALSAVIKController).DBConnectionString)
            Using oleDBCommand = oleDBConnection.CreateCommand()
                For Each MeasurementID In currentTree.Measurements.Keys
                    intMeasID = intMeasID + 1
                    report.WriteLine("height" & sngCalcHT(intMeasID).ToString)

                    ' Math.Round to zero decimals rounds halves to even, so 56.5 is stored as 56
                    ' and 57.5 as 58. Merchantable heights also store their top DOB, rounded the
                    ' same way.
                    currentTree.ChangeCalculatedField(MeasurementID, CalcHeightField, CStr(Math.Round(sngCalcHT(intMeasID), 0)))
                    If MeasHeightField = "BDFTMerchHeight" Or MeasHeightField = "CUFTMerchHeight" Then
                        currentTree.ChangeCalculatedField(MeasurementID, strCalcTopDOBField, CStr(Math.Round(sngMerchTopDOB(intMeasID), 0)))
                    End If

                Next
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Measured periods keep their measurement. Every other period gets its estimate plus a
    ''' measured-minus-estimated gap, carried forward and then backward from measured periods. A
    ''' last pass stops heights from falling by more than 2 between consecutive periods.
    ''' </summary>
    Private Sub TreeHgt_Calibration(
        controller As Core.UI.IModuleController,
        sngcalcDBH() As Single, sngMeasHT() As Single, sngEstHT() As Single, sngCalcHT() As Single)

        Dim businessFacade As Business.Valsavik.IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade
        Dim sngHTDiff(businessFacade.MeasurementPeriods.Count) As Single
        Dim sngLastHTDiff As Single = 0
        Dim intCounter As Integer

        ' Forward pass: a difference is taken only where both heights are positive. Other periods
        ' inherit the most recent difference, or 0 before the first one.
        For intCounter = 0 To businessFacade.MeasurementPeriods.Count - 1
            sngHTDiff(intCounter) = 0
            If sngEstHT(intCounter) > 0 And sngMeasHT(intCounter) > 0 Then
                sngHTDiff(intCounter) = sngMeasHT(intCounter) - sngEstHT(intCounter)
                sngLastHTDiff = sngHTDiff(intCounter)
            Else
                sngHTDiff(intCounter) = sngLastHTDiff
            End If
        Next

        ' Backward pass: a period with DBH above 0 and a zero difference takes the nearest
        ' non-zero difference from a later period. A period without a DBH gets 0. This mainly
        ' fills periods before the first measurement, and a true difference of exactly 0 is
        ' treated as missing.
        sngLastHTDiff = 0

        For intCounter = businessFacade.MeasurementPeriods.Count - 1 To 0 Step -1
            If sngcalcDBH(intCounter) > 0 Then
                If sngHTDiff(intCounter) <> 0 Then
                    sngLastHTDiff = sngHTDiff(intCounter)
                Else
                    sngHTDiff(intCounter) = sngLastHTDiff
                End If
            Else
                sngHTDiff(intCounter) = 0
            End If
        Next

        ' Example: estimates 50, 55, 62 with a measurement of 60 only in the middle give
        ' differences 5, 5, 5 after both passes, so the heights become 55, 60, 67.
        For intCounter = 0 To businessFacade.MeasurementPeriods.Count - 1
            If sngMeasHT(intCounter) > 0 Then
                sngCalcHT(intCounter) = sngMeasHT(intCounter)
            Else
                sngCalcHT(intCounter) = sngEstHT(intCounter) + sngHTDiff(intCounter)
            End If
        Next

        ' Walking back from the latest period, an earlier height more than 2 above the next one is
        ' lowered to it. The lowered value is compared again at the next step, so the change
        ' cascades backward. For example, 70, 65 becomes 65, 65, while 70, 69 is left alone.
        For intCounter = businessFacade.MeasurementPeriods.Count - 1 To 1 Step -1
            If sngCalcHT(intCounter) > 0 And sngCalcHT(intCounter - 1) > 0 Then
                If sngCalcHT(intCounter) < sngCalcHT(intCounter - 1) - 2 Then
                    sngCalcHT(intCounter - 1) = sngCalcHT(intCounter)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Takes the first returned row that the criteria check accepts. HeightEquation is passed
    ''' ByVal, so the description read back is only reported, not returned to the caller.
    ''' </summary>
    Public Sub GetRegressionHgtCoefficients(controller As Core.UI.IModuleController, aPlot As Business.Valsavik.Inventory.IPlot, currentTree As Business.Valsavik.Inventory.ITree, TreeMerchSpecs As SpeciesMerchSpecs, MeasHeightField As String, HeightEquation As String, _
                                ByRef CoeffA As Double, ByRef CoeffB As Double, ByRef CoeffC As Double, ByRef CoeffD As Double, ByRef DefaultHeight As Single, _
                                ByRef report As VALSAVIKTextReport)

        ' Read in the height regression parameters for the current species
        Dim strSQL As String
        Dim MeasurementID As Integer = DirectCast(controller, VALSAVIKController).CFIProject.Periods.CurrentMeasurementPeriod.Number
        Dim strSpecies As String = currentTree.SpeciesCode.ToString
        Dim RegressionFound As Boolean = False

        Using oleDBConnection As New System.Data.OleDb.OleDbConnection(DirectCast(controller, VALSAVIKController).DBConnectionString)
            oleDBConnection.Open()
            Using oleDBCommand As System.Data.OleDb.OleDbCommand = oleDBConnection.CreateCommand()
                oleDBCommand.CommandType = CommandType.Text
                strSQL = "SELECT SpeciesRegressions.RegressionID, " & _
                         "       SpeciesRegressions.SpeciesCode as Species_Code, " & _
                         "        SpeciesRegressions.DataItem as Data_Item, " & _
                         "        SpeciesRegressions.EqnDescription as Eqn_Description, " & _
                         "        SpeciesRegressions.CoefficientA as Regression_CoeffA, " & _
                         "        SpeciesRegressions.CoefficientB as Regression_CoeffB, " & _
                         "        SpeciesRegressions.CoefficientC as Regression_CoeffC, " & _
                         "        SpeciesRegressions.CoefficientD as Regression_CoeffD, " & _
                         "        SpeciesRegressions.DefaultValue as DefaultHeight" & _
                         " FROM   SpeciesRegressions" & _
                         " WHERE  SpeciesRegressions.SpeciesCode=? AND " & _
                         "        SpeciesRegressions.DataItem= ? AND " & _
                         "        SpeciesRegressions.EqnDescription= ? ;"

                oleDBCommand.CommandText = strSQL
                ' OleDb binds the ? placeholders by position, so these Add calls must stay in the
                ' order of the WHERE clause. A Nothing name is sent as DBNull, which no =
                ' comparison matches, so that case ends in the no-rows branch.
                oleDBCommand.Parameters.AddWithValue("@SpeciesCode", currentTree.SpeciesCode)
                oleDBCommand.Parameters.AddWithValue("@DataItem", If(MeasHeightField, CObj(DBNull.Value)))
                oleDBCommand.Parameters.AddWithValue("@EqnDescription", If(HeightEquation, CObj(DBNull.Value)))

                Using oleDBReader As System.Data.OleDb.OleDbDataReader = oleDBCommand.ExecuteReader()

                    ' If rows exist but none is accepted, every ByRef output is left unchanged and
                    ' no error line is written.
                    If oleDBReader.HasRows = True Then
                        While oleDBReader.Read()
                            CheckCriteriaTreeLevel_Main(controller, "Regressions", oleDBReader.GetGuid(oleDBReader.GetOrdinal("RegressionID")), aPlot, currentTree, MeasurementID, TreeMerchSpecs, RegressionFound, report)

                            If RegressionFound = True Then
                                If Not oleDBReader.IsDBNull(oleDBReader.GetOrdinal("Regression_CoeffA")) Then
                                    CoeffA = oleDBReader.GetDouble(oleDBReader.GetOrdinal("Regression_CoeffA"))
                                Else
                                    ' A null coefficient A becomes the -99 "not loaded" value. A
                                    ' null B, C, D or default height keeps the caller's value.
                                    CoeffA = -99
                                End If
                                If Not oleDBReader.IsDBNull(oleDBReader.GetOrdinal("Regression_CoeffB")) Then
                                    CoeffB = oleDBReader.GetDouble(oleDBReader.GetOrdinal("Regression_CoeffB"))
                                End If
                                If Not oleDBReader.IsDBNull(oleDBReader.GetOrdinal("Regression_CoeffC")) Then
                                    CoeffC = oleDBReader.GetDouble(oleDBReader.GetOrdinal("Regression_CoeffC"))
                                End If
                                If Not oleDBReader.IsDBNull(oleDBReader.GetOrdinal("Regression_CoeffD")) Then
                                    CoeffD = oleDBReader.GetDouble(oleDBReader.GetOrdinal("Regression_CoeffD"))
                                End If
                                If Not oleDBReader.IsDBNull(oleDBReader.GetOrdinal("DefaultHeight")) Then
                                    DefaultHeight = CType(oleDBReader.GetValue(oleDBReader.GetOrdinal("DefaultHeight")), Single)
                                End If

                                If Not oleDBReader.IsDBNull(oleDBReader.GetOrdinal("Eqn_Description")) Then
                                    HeightEquation = oleDBReader.GetString(oleDBReader.GetOrdinal("Eqn_Description"))
                                    report.WriteLine("Using Equation " & HeightEquation)
                                End If

                                Exit While ' this gets us out of the current loop
                            End If
                        End While
                    Else
                        report.WriteLine("")
                        report.WriteLine("***ERROR**** No regression found")
                        report.WriteLine("")
                        ' With no rows, the coefficients are zeroed but DefaultHeight is left as
                        ' passed. An A of 0 is not -99, so a caller testing for -99 would evaluate
                        ' its equation with zero coefficients.
                        CoeffA = 0
                        CoeffB = 0
                        CoeffC = 0
                        CoeffD = 0
                    End If
                End Using
            End Using
        End Using

    End Sub

End Module
