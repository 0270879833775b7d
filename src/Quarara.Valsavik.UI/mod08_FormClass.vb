''' <summary>
''' Computes a form class for each calculated period of one tree from the CalcDBH and
''' CalcTotalHeight values already stored for that period. For each period whose DBH exceeds the
''' species' CUFT_Min_DBH, it loads coefficients for the equation named in the species specs and
''' applies that equation. Periods that miss the test, fail the lookup or name an unknown equation
''' get 0. A result is written only into periods that already have a CalcFormClass field.
''' </summary>
Public Module mod08_FormClass

    Public Sub Calc_FormClass(controller As Core.UI.IModuleController, aPlot As Business.Valsavik.Inventory.IPlot, atree As Business.Valsavik.Inventory.ITree, whichstatus As Business.Valsavik.Inventory.TreeTrackingType, TreeMerchSpecs As SpeciesMerchSpecs, ByRef report As VALSAVIKTextReport)
        Dim RegCoeff_A As Double
        Dim RegCoeff_B As Double
        Dim RegCoeff_C As Double
        Dim RegCoeff_D As Double
        Dim DefaultFC As Single = 0
        Dim GetEqnNum As Boolean

        Dim businessFacade As Business.Valsavik.IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade

        Dim FormClassStandard As String = Nothing
        Dim FormClassValue As Double = 0


        Dim intMeasID As Integer = 0

        For Each MeasurementID In atree.CalculatedPeriods.Keys
            intMeasID = intMeasID + 1

            Dim strCalcDBHField As String = "CalcDBH"
            'Determine the calculated DBH at this measurement period
            Dim sngCalcDBH As Single = 0
            ' A blank or negative DBH becomes -1, which fails the minimum-DBH test below and gives
            ' a form class of 0.
            If String.IsNullOrEmpty(atree.CalculatedPeriods(MeasurementID)(strCalcDBHField)) OrElse CType(atree.CalculatedPeriods(MeasurementID)(strCalcDBHField), Single) < 0 Then
                sngCalcDBH = -1
            Else
                sngCalcDBH = CType(atree.CalculatedPeriods(MeasurementID)(strCalcDBHField), Single)
            End If

            Dim strCalcHeightField As String = "CalcTotalHeight"
            'Determine the calculated height at this measurement period
            Dim sngCalcHeight As Single = 0
            ' Only BOFRPWEST and FLATHEAD2 use the height, and they use -1 as is.
            If String.IsNullOrEmpty(atree.CalculatedPeriods(MeasurementID)(strCalcHeightField)) OrElse CType(atree.CalculatedPeriods(MeasurementID)(strCalcHeightField), Single) < 0 Then
                sngCalcHeight = -1
            Else
                sngCalcHeight = CType(atree.CalculatedPeriods(MeasurementID)(strCalcHeightField), Single)
            End If

            Dim NewFormClass As Single = 0
            ' The flag is reset for each period so that a success from the previous call cannot
            ' carry over.
            GetEqnNum = False
            FormClassStandard = TreeMerchSpecs.Form_Class_Equation.ToString

            ' The test is strictly greater than, so a DBH exactly equal to the minimum gets 0. The
            ' lookup runs once for each qualifying period, using that period's key.
            If sngCalcDBH > TreeMerchSpecs.CUFT_Min_DBH Then
                Call GetRegressionCoeffients(controller, atree.SpeciesCode.ToString(),
                                     MeasurementID, GetEqnNum, "FormClass", FormClassStandard,
                                     aPlot, atree, TreeMerchSpecs, report,
                                     RegCoeff_A, RegCoeff_B, RegCoeff_C, RegCoeff_D, DefaultFC)

                If GetEqnNum = True Then
                    Select Case UCase(FormClassStandard)
                        Case "NWRO_EQUATION"
                            'int((a + b(dbh) + c(dbh^2))/dbh * 100) <- original equation for current form class
                            ' temp1=regcoeff_a + (regcoeff_b(AVG_C_DBH*1)) + (regcoeff_c * (AVG_C_DBH*1)^2)
                            ' temp2=temp1/AVG_C_DBH
                            'avg_c_form.cl = int(temp2) * 100
                            If RegCoeff_A <> -999 Then
                                ' An A of -999 selects DefaultFC. Example: A = 2, B = 0.7, C =
                                ' 0.001, DBH = 10 give (2 + 7 + 0.1) / 10 = 0.91, which times 100
                                ' gives 91. CInt rounds halves to even.
                                NewFormClass = CInt(
                                    CType(Math.Round((RegCoeff_A + (RegCoeff_B * sngCalcDBH) + (RegCoeff_C * sngCalcDBH ^ 2)) / sngCalcDBH, 3), Single) * 100)
                            Else
                                NewFormClass = DefaultFC
                            End If

                        ' This equation has no -999 check. Example: A = 1, B = 0.75, C = 0.01, DBH
                        ' = 12, height 80 give (1 + 9 + 0.8) / 12 = 0.9, so the form class is 90.
                        Case "BOFRPWEST"
                            'avg_c_form.cl = int(((regcoeff_a + regcoeff_b*dbh + regcoeff_c*avg_c_height)/dbh * 100)
                            NewFormClass = CInt(
                                CType(Math.Round((RegCoeff_A + (RegCoeff_B * sngCalcDBH) +
                                    (RegCoeff_C * sngCalcHeight)) / sngCalcDBH, 3), Single) * 100)

                        Case "FLATHEAD1"
                            'origninal equations
                            'formclass_denom (in feet) = (exp(coeff_a + coeff_B*avg_C_dbh))
                            'form class = int(formclass_denam)
                            If RegCoeff_A <> -999 Then
                                ' CInt rounds A + B·DBH to a whole number before dividing.
                                ' Example: A = 0.5, B = 0.8, DBH = 12 give 10.1, which becomes 10.
                                ' Then 10 / 12 rounds to 0.83, and times 100 gives 83.
                                FormClassValue = CType(CInt(CType(Math.Round(RegCoeff_A + (RegCoeff_B * sngCalcDBH), 3), Single)), Single)
                            Else
                                FormClassValue = DefaultFC
                            End If
                            NewFormClass = CType(Math.Round(FormClassValue / sngCalcDBH, 2), Single) * 100

                        Case "FLATHEAD2"
                            'avg_c_form.cl = (int(avg_c_form) * 100)
                            'reg.douglas.fir <- int(exp(c.d.f.a+c.d.f.b*avg_c_bhage+c.d.f.c*avg_c_height)*10)
                            If RegCoeff_A <> -999 Then
                                ' This is FLATHEAD1 with a height term added to the whole-number
                                ' sum before the division by DBH.
                                FormClassValue = CType(CInt(CType(Math.Round(RegCoeff_A + (RegCoeff_B * sngCalcDBH) + (RegCoeff_C * sngCalcHeight), 3), Single)), Single)
                            Else
                                FormClassValue = DefaultFC
                            End If
                            NewFormClass = CType(Math.Round(FormClassValue / sngCalcDBH, 2), Single) * 100

                        Case Else
                            NewFormClass = 0

                    End Select

                Else
                    NewFormClass = 0


                End If
            Else
                NewFormClass = 0

            End If

            ' A period without a CalcFormClass field is computed but neither written nor reported.
            If atree.CalculatedPeriods(MeasurementID).ContainsKey("CalcFormClass") = True Then
                atree.ChangeCalculatedField(MeasurementID, "CalcFormClass", NewFormClass.ToString)
                report.WriteLine("Form Class: meas " & MeasurementID & " Value: " & NewFormClass.ToString)
            End If

        Next

    End Sub

End Module
