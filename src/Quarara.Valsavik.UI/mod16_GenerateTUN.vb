' Writes fixed-layout export records for a plot's trees, its regeneration items and its empty
' plots, each to a binary stream and as one comma-separated text line. GetEastFields supplies
' twelve integer and twelve real field names per measurement. Each of the three record writers
' sizes a TreeRecordFill from those counts times the number of measurements, fills the slots that
' apply, and then emits the same layout to both outputs. Because all three size records the same
' way, tree, regeneration and empty records with the same measurement count have equal length.
' GenTunWriteFirstTree writes a separate fixed-width reference line of period years, plot statuses
' and GMP values.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Core.UI

Friend Module mod16_GenerateTUN

    ''' <summary>
    ''' Holds one output record: the plot number, the Int16 slots (tree number, species, then the
    ''' per-measurement integer fields) and the Single slots for the per-measurement real fields.
    ''' </summary>
    Private Structure TreeRecordFill
        Public ITPlot As Integer
        Public IData() As Int16
        Public CData() As Single

        ''' <summary>
        ''' ReDim takes an upper bound, so each array gets count+1 elements, and the writers emit
        ''' only indices 0 to count-1. ReDim without Preserve allocates fresh arrays that start at
        ''' zero.
        ''' </summary>
        Public Sub Initialize(ByVal iFieldcount As Integer, ByVal rFieldcount As Integer)
            ReDim iData(iFieldcount)
            ReDim cData(rFieldcount)
        End Sub
    End Structure

    ''' <summary>
    ''' Builds one tree's record from its measurements and calculated periods, then writes it.
    ''' whichCalc is replaced by "Calc" below, so the real field names always carry that prefix.
    ''' Example: a tree with two measurements gets 26 Int16 slots and 24 Single slots, which makes a
    ''' binary record of 4 + 52 + 96 = 152 bytes.
    ''' </summary>
    Public Sub EasternTUN_Tree(ByVal controller As IModuleController, ByVal aPlot As IPlot, ByVal atree As ITree, ByVal StatusType As TreeTrackingType, ByVal whichCalc As String, ByVal whichHgt As String, ByRef report As VALSAVIKTextReport, ByVal PlotCount As Long, ByVal TreeCount As Long, ByVal swRefFile As System.IO.StreamWriter, ByVal swTxtFile As System.IO.StreamWriter, ByVal bwFile As System.IO.BinaryWriter) 'regional version of tree export
        Dim BizFacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        Dim BinaryRecordData As New TreeRecordFill
        Dim iMsmtKey As Integer
        Dim s0 As String
        Dim blnUseSoundness As Boolean = False
        whichCalc = "Calc"
        Dim EastIFields(11) As String
        Dim EastCFields(11) As String

        GetEastFields(EastIFields, EastCFields, whichCalc, blnUseSoundness)
        Dim CurPeriodYear As Integer = BizFacade.CurrentMeasurementPeriod.PeriodYear
        Dim MsmtCount As Integer = atree.Measurements.Count
        ' The two extra Int16 slots hold the tree number and the species code ahead of the
        ' per-measurement blocks.
        Dim TotalIFields As Integer = (EastIFields.Length * MsmtCount) + 2
        Dim TotalCFields As Integer = (EastCFields.Length * MsmtCount)
        Dim msmtCounter As Integer
        Dim iFieldCounter As Integer
        Dim rFieldCounter As Integer
        Dim s As String
        BinaryRecordData.Initialize(TotalIFields, TotalCFields)
        For iFieldCounter = 0 To TotalIFields - 1
            BinaryRecordData.iData(iFieldCounter) = 0
        Next
        For rFieldCounter = 0 To (TotalCFields - 1)
            BinaryRecordData.cData(rFieldCounter) = 0
        Next
        ' This reallocates the arrays and discards the ones just zeroed by the loops; the new
        ' arrays also start at zero.
        BinaryRecordData.Initialize(TotalIFields, TotalCFields)
        BinaryRecordData.itPlot = atree.PlotNumber
        ' Slot 0 stays 0 unless the tree number is non-negative.
        If (Not String.IsNullOrEmpty(atree.TreeNumber.ToString) And atree.TreeNumber > -1) Then
            BinaryRecordData.iData(0) = atree.TreeNumber
        End If
        BinaryRecordData.iData(1) = atree.SpeciesCode
        ' Starting at 1 and -1 lets the counters, which are incremented before use, land first on
        ' Int16 slot 2 and Single slot 0. Measurement k, in key enumeration order, fills Int16
        ' slots 2+12k to 13+12k and Single slots 12k to 12k+11.
        iFieldCounter = 1
        rFieldCounter = -1
        For Each iMsmtKey In atree.Measurements.Keys
            For msmtCounter = 0 To EastIFields.Length - 1
                iFieldCounter = iFieldCounter + 1
                Console.WriteLine(msmtCounter.ToString)
                s = EastIFields(msmtCounter)
                ' An integer field missing from the measurement keeps its zero. Values that are
                ' empty or not above -1 are written as 0. CShort rounds a fractional string, so
                ' "3.6" becomes 4.
                If atree.Measurements(iMsmtKey).ContainsKey(s) Then
                    If (Not String.IsNullOrEmpty(atree.Measurements(iMsmtKey).Item(s)) AndAlso CSng(atree.Measurements(iMsmtKey).Item(s)) > -1) Then
                        BinaryRecordData.iData(iFieldCounter) = CShort(atree.Measurements(iMsmtKey).Item(s))
                    Else
                        BinaryRecordData.iData(iFieldCounter) = 0
                    End If
                End If
            Next
            For msmtCounter = 0 To EastCFields.Length - 1
                rFieldCounter = rFieldCounter + 1
                s = EastCFields(msmtCounter)
                ' For PerAcreExpansion only a value of exactly -1 is mapped to 0, so any other
                ' negative value is written as it is, unlike the > -1 test used for the other
                ' fields.
                If (s = "PerAcreExpansion") Then
                    If Not String.IsNullOrEmpty(atree.CalculatedPeriods(iMsmtKey).Item(s)) AndAlso CSng(atree.CalculatedPeriods(iMsmtKey).Item(s)) <> -1 Then
                        BinaryRecordData.cData(rFieldCounter) = CSng(atree.CalculatedPeriods(iMsmtKey).Item(s))
                    Else
                        BinaryRecordData.cData(rFieldCounter) = 0
                    End If
                ElseIf atree.CalculatedPeriods(iMsmtKey).ContainsKey(s) Then
                    ' Positions 6 and 10 of EastCFields are scaled by 0.01, so a stored 450 is
                    ' written as 4.5.
                    If msmtCounter = 6 Or msmtCounter = 10 Then 'cuft , bdft topdob divide by 100
                        ' blnUseSoundness is False in this method, so the else branch runs. There
                        ' a value at or below -1 leaves the slot at its initial 0.
                        If blnUseSoundness Then
                            If Not String.IsNullOrEmpty(atree.CalculatedPeriods(iMsmtKey).Item(s)) AndAlso CSng(atree.CalculatedPeriods(iMsmtKey).Item(s)) > -1 Then
                                BinaryRecordData.cData(rFieldCounter) = (100 - CSng(atree.CalculatedPeriods(iMsmtKey).Item(s))) * 0.01
                            Else
                                BinaryRecordData.cData(rFieldCounter) = 0
                            End If
                        Else
                            If atree.CalculatedPeriods(iMsmtKey).ContainsKey(s) Then
                                If Not String.IsNullOrEmpty(atree.CalculatedPeriods(iMsmtKey).Item(s)) AndAlso CSng(atree.CalculatedPeriods(iMsmtKey).Item(s)) > -1 Then
                                    BinaryRecordData.cData(rFieldCounter) = CSng(atree.CalculatedPeriods(iMsmtKey).Item(s)) * 0.01
                                End If
                            End If
                        End If
                    Else
                        ' Every other real field is copied as it is when above -1, and is
                        ' otherwise written as 0.
                        If Not String.IsNullOrEmpty(atree.CalculatedPeriods(iMsmtKey).Item(s)) AndAlso CSng(atree.CalculatedPeriods(iMsmtKey).Item(s)) > -1 Then
                            BinaryRecordData.cData(rFieldCounter) = CSng(atree.CalculatedPeriods(iMsmtKey).Item(s))
                        Else
                            BinaryRecordData.cData(rFieldCounter) = 0
                        End If

                    End If
                Else
                    BinaryRecordData.cData(rFieldCounter) = 0 'Add 20080103 for those fields not required for the period being messed with
                End If
            Next
        Next
        ' BinaryWriter emits the Integer plot as 4 bytes, each Int16 as 2 bytes and each Single as
        ' 4 bytes, little-endian, with no separators or length prefix. A reader therefore needs
        ' the measurement count to split records.
        bwFile.Write(BinaryRecordData.itPlot)
        For iFieldCounter = 0 To TotalIFields - 1
            bwFile.Write(BinaryRecordData.iData(iFieldCounter))
        Next
        For rFieldCounter = 0 To TotalCFields - 1
            bwFile.Write(BinaryRecordData.cData(rFieldCounter))
        Next
        s0 = ""
        ' Text line: plot, each Int16 with a trailing comma, the marker ":C:", then each Single
        ' with a trailing comma. Single values use the invariant culture's format.
        s0 = s0 & BinaryRecordData.itPlot & ","
        For iFieldCounter = 0 To TotalIFields - 1
            s0 = s0 & BinaryRecordData.iData(iFieldCounter) & ","
        Next
        s0 = s0 & ":C:"
        For rFieldCounter = 0 To TotalCFields - 1
            s0 = s0 & BinaryRecordData.cData(rFieldCounter).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Next
        swTxtFile.WriteLine(s0)
    End Sub

    ''' <summary>
    ''' Writes one regeneration item as a record the same size as a tree record, but fills only the
    ''' current period's block. The count comes from the plot's measurements, not from the item. The
    ''' block index is the period's Number taken as 1-based, so Number must lie between 1 and that
    ''' count or the computed slots fall outside the arrays.
    ''' </summary>
    Public Sub EasternTUN_Regen(ByVal controller As IModuleController, ByVal aPlot As IPlot, ByVal currentRegenItem As IRegen, ByVal StatusType As TreeTrackingType, ByVal whichCalc As String, ByVal whichHgt As String, ByRef report As VALSAVIKTextReport, ByVal PlotCount As Long, ByVal TreeCount As Long, ByVal swRefFile As System.IO.StreamWriter, ByVal swTxtFile As System.IO.StreamWriter, ByVal bwFile As System.IO.BinaryWriter)
        Dim BizFacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        Dim blnDoSoundness As Boolean = False
        Dim s As String

        Dim msmtCounter As Integer = BizFacade.CurrentMeasurementPeriod.Number
        Dim EastRegenIFields(11) As String
        Dim EastRegenCFields(11) As String
        GetEastFields(EastRegenIFields, EastRegenCFields, whichCalc, blnDoSoundness)
        Dim CurPeriodYear As Integer = BizFacade.CurrentMeasurementPeriod.PeriodYear
        Dim MsmtCount As Integer = aPlot.Measurements.Count
        Dim TotalIFields As Integer = (EastRegenIFields.Length * MsmtCount) + 2
        Dim TotalCFields As Integer = (EastRegenCFields.Length * MsmtCount)
        Dim BinaryRecordData As New TreeRecordFill

        Dim iFieldCounter As Integer
        Dim rFieldCounter As Integer
        Dim s0 As String
        BinaryRecordData.Initialize(TotalIFields, TotalCFields)
        For iFieldCounter = 0 To TotalIFields - 1
            BinaryRecordData.iData(iFieldCounter) = 0
        Next
        For rFieldCounter = 0 To TotalCFields - 1
            BinaryRecordData.cData(rFieldCounter) = 0
        Next
        BinaryRecordData.itPlot = currentRegenItem.PlotNumber
        ' Regeneration items carry no tree number, so slot 0 is 0.
        BinaryRecordData.iData(0) = 0
        s = "SpeciesCode"
        If currentRegenItem.LogElements.ContainsKey(s) Then
            If (Not String.IsNullOrEmpty(currentRegenItem.LogElements.Item(s))) Then
                BinaryRecordData.iData(1) = CShort(currentRegenItem.LogElements.Item(s))
            End If
        End If
        s = "StemCount"
        If currentRegenItem.LogElements.ContainsKey(s) Then
            If (Not String.IsNullOrEmpty(currentRegenItem.LogElements.Item(s))) Then
                ' Offset 3 is the 2 leading slots plus StemCount's position 1 in the integer field
                ' list. For period Number 2 this gives slot 12 + 3 = 15, the same slot a tree's
                ' StemCount takes for its second measurement.
                BinaryRecordData.iData(((msmtcounter - 1) * EastRegenIFields.Length) + 3) = CShort(currentRegenItem.LogElements.Item(s))
            End If
        End If


        ' Real offsets 0, 1 and 2 match PerAcreExpansion, CalcDBH and CalcBA at positions 0 to 2
        ' of the real field list when whichCalc is "Calc". These key names are fixed, whatever
        ' whichCalc holds, and the values are not tested for empty or -1.
        s = "PerAcreExpansion"
        If currentRegenItem.CalcElements.ContainsKey(s) Then
            BinaryRecordData.cData(((msmtcounter - 1) * EastRegenCFields.Length) + 0) = CSng(currentRegenItem.CalcElements.Item(s))
        End If
        s = "CalcDBH"
        If currentRegenItem.CalcElements.ContainsKey(s) Then
            BinaryRecordData.cData(((msmtcounter - 1) * EastRegenCFields.Length) + 1) = CSng(currentRegenItem.CalcElements.Item(s))
        End If
        s = "CalcBA"
        If currentRegenItem.CalcElements.ContainsKey(s) Then
            BinaryRecordData.cData(((msmtcounter - 1) * EastRegenCFields.Length) + 2) = CSng(currentRegenItem.CalcElements.Item(s))
        End If
        ' The binary and text output repeats EasternTUN_Tree's format, so tree and regeneration
        ' records share one layout.
        bwFile.Write(BinaryRecordData.itPlot)
        For iFieldCounter = 0 To TotalIFields - 1
            bwFile.Write(BinaryRecordData.iData(iFieldCounter))
        Next
        For rFieldCounter = 0 To TotalCFields - 1
            bwFile.Write(BinaryRecordData.cData(rFieldCounter))
        Next
        s0 = ""
        s0 = s0 & BinaryRecordData.itPlot & ","
        For iFieldCounter = 0 To TotalIFields - 1
            s0 = s0 & BinaryRecordData.iData(iFieldCounter) & ","
        Next
        s0 = s0 & ":C:"
        For rFieldCounter = 0 To TotalCFields - 1
            s0 = s0 & BinaryRecordData.cData(rFieldCounter).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Next
        swTxtFile.WriteLine(s0)
    End Sub

    ''' <summary>
    ''' Writes an all-zero record that carries only the plot number. It is sized from the plot's
    ''' measurement count exactly as the tree and regeneration writers size theirs. GetEastFields is
    ''' called only so that the arrays have their lengths; the field names themselves are not read.
    ''' </summary>
    Public Sub EasternTUN_Empty(ByVal controller As IModuleController, ByVal aPlot As IPlot, ByRef report As VALSAVIKTextReport, ByVal PlotCount As Long, ByVal TreeCount As Long, ByVal swRefFile As System.IO.StreamWriter, ByVal swTxtFile As System.IO.StreamWriter, ByVal bwFile As System.IO.BinaryWriter)
        Dim EastIFields(11) As String
        Dim EastCFields(11) As String
        Dim whichCalc As String = "Calc"
        Dim blnDoSoundness As Boolean = False
        Dim BizFacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade

        GetEastFields(EastIFields, EastCFields, whichCalc, blnDoSoundness)
        Dim CurPeriodYear As Integer = BizFacade.CurrentMeasurementPeriod.PeriodYear
        Dim MsmtCount As Integer = aPlot.Measurements.Count
        Dim TotalIFields As Integer = (EastIFields.Length * MsmtCount) + 2
        Dim TotalCFields As Integer = (EastCFields.Length * MsmtCount)
        Dim BinaryRecordData As New TreeRecordFill
        Dim iFieldCounter As Integer
        Dim rFieldCounter As Integer
        Dim s0 As String
        BinaryRecordData.Initialize(TotalIFields, TotalCFields)
        For iFieldCounter = 0 To TotalIFields - 1
            BinaryRecordData.iData(iFieldCounter) = 0
        Next
        For rFieldCounter = 0 To TotalCFields - 1
            BinaryRecordData.cData(rFieldCounter) = 0
        Next
        BinaryRecordData.itPlot = aPlot.PlotNumber
        bwFile.Write(BinaryRecordData.itPlot)
        For iFieldCounter = 0 To TotalIFields - 1
            bwFile.Write(BinaryRecordData.iData(iFieldCounter))
        Next
        For rFieldCounter = 0 To TotalCFields - 1
            bwFile.Write(BinaryRecordData.cData(rFieldCounter))
        Next
        s0 = ""
        s0 = s0 & BinaryRecordData.itPlot & ","
        For iFieldCounter = 0 To TotalIFields - 1
            s0 = s0 & BinaryRecordData.iData(iFieldCounter) & ","
        Next
        s0 = s0 & ":C:"
        For rFieldCounter = 0 To TotalCFields - 1
            s0 = s0 & BinaryRecordData.cData(rFieldCounter).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Next
        swTxtFile.WriteLine(s0)
    End Sub

    ''' <summary>
    ''' Fills the integer field names (measurement keys) and the real field names (calculated-period
    ''' keys) in the order that fixes slot positions in every record. Both arrays must have an upper
    ''' bound of at least 11. whichCalc prefixes every real name except PerAcreExpansion, and
    ''' blnDoSoundness swaps Defect for Soundness at positions 5 and 9. Either way each list stays
    ''' at twelve names, so record length does not depend on these arguments. Reordering entries
    ''' moves data between slots and also moves which fields EasternTUN_Tree scales by 0.01 at
    ''' positions 6 and 10.
    ''' </summary>
    Public Sub GetEastFields(ByRef EastIFields() As String, ByRef EastCFields() As String, ByVal whichCalc As String, ByVal blnDoSoundness As Boolean) 'notice this is an 'eastern not a FM field count



        EastIFields(0) = "TreeStatus"
        EastIFields(1) = "StemCount"
        EastIFields(2) = "CrownClass"
        EastIFields(3) = "CrownRatio"
        EastIFields(4) = "Age"
        EastIFields(5) = "MortalityKind"
        EastIFields(6) = "Vigor"
        EastIFields(7) = "TreeGrade"
        EastIFields(8) = "TreeGradePot"
        EastIFields(9) = "Problem1"
        EastIFields(10) = "Severity1"
        EastIFields(11) = "CutLeave"


        EastCFields(0) = "PerAcreExpansion"
        EastCFields(1) = whichCalc & "DBH"
        EastCFields(2) = whichCalc & "BA"
        EastCFields(3) = whichCalc & "TotalHeight"
        EastCFields(4) = whichCalc & "CUFTHeight"
        If blnDoSoundness = True Then
            EastCFields(5) = whichCalc & "CUFTSoundness"
        Else
            EastCFields(5) = whichCalc & "CUFTDefect"
        End If
        EastCFields(6) = whichCalc & "CUFTTopDOB"
        EastCFields(7) = whichCalc & "CUFTGrossVol"

        EastCFields(8) = whichCalc & "BDFTHeight"
        If blnDoSoundness = True Then
            EastCFields(9) = whichCalc & "BDFTSoundness"
        Else
            EastCFields(9) = whichCalc & "BDFTDefect"
        End If
        EastCFields(10) = whichCalc & "BDFTTopDOB"
        EastCFields(11) = whichCalc & "BDFTGrossVol"

    End Sub

#Region "Print Report Items"
    ''' <summary>
    ''' Writes one fixed-width reference line for the plot. Example: plot 42 with periods 2015
    ''' (status 1, GMP 3) and 2020 (status 5, GMP 7) gives "0000000042 00000 2015 0000 0001 0005
    ''' 0007". With P periods the line is 16 + 5P + 5P + 5(P-1) characters long.
    ''' </summary>
    Public Sub GenTunWriteFirstTree(ByVal controller As IModuleController, ByVal Currentplot As IPlot, ByVal CFIPlotReferenceDataFile As System.IO.StreamWriter)
        Dim BizFacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        Dim Percluster As String = ""
        Dim ZeroCnt As Integer
        ZeroCnt = 0
        Percluster = Percluster & Currentplot.PlotNumber.ToString("0000000000")
        ' The custom format " 00000" puts a literal space before five zero-padded digits.
        Percluster = Percluster & ZeroCnt.ToString(" 00000")

        For Each Period As IProjectPeriod In BizFacade.MeasurementPeriods
            Dim PerY As Integer = Period.PeriodYear
            Dim PerStatus As Integer
            PerStatus = CInt(Currentplot.GetMeasurementForPeriod(PerY, "PlotStatus"))
            ' A status above 3 blanks the year to 0000 but keeps that period's slot, so the line
            ' width does not change.
            If PerStatus > 3 Then PerY = 0
            Percluster = Percluster & PerY.ToString(" 0000")
        Next
        For Each Period As IProjectPeriod In BizFacade.MeasurementPeriods
            Dim PerY As Integer = Period.PeriodYear
            Dim PerStatus As Integer
            PerStatus = CInt(Currentplot.Measurements(PerY).Item("PlotStatus"))
            ' Negative statuses are written as 0000, since the format would otherwise print a
            ' minus sign and widen the field.
            If PerStatus < 0 Then PerStatus = 0
            Percluster = Percluster & PerStatus.ToString(" 0000")
        Next

        Dim First As Boolean = True

        For Each Period As IProjectPeriod In BizFacade.MeasurementPeriods
            Dim PerY As Integer = Period.PeriodYear
            Dim PerStatus As Integer
            PerStatus = CInt(Currentplot.Measurements(PerY).Item("GMP"))
            If PerStatus < 0 Then PerStatus = 0

            ' The first period's GMP is skipped, so this part holds one value fewer than there are
            ' periods.
            If First Then
                First = False
            Else
                Percluster = Percluster & PerStatus.ToString(" 0000")
            End If
        Next

        CFIPlotReferenceDataFile.WriteLine(Percluster)


    End Sub

#End Region


End Module
