' Writes one fixed-layout record per tree, regeneration item or all-zero plot record to both a
' binary stream and a comma-separated text stream. Each writer sizes a TreeRecordFill from the
' arrays GetNWROFields fills: 2 leading Short slots plus 11 per measurement period, and 13 Single
' slots per period, so records with the same period count have the same width. Within a period
' block, the Short and Single slots follow the order of the key names from GetNWROFields. Each
' record is written as the plot number, then the Short slots, then the Single slots; the text form
' puts ":C:" between the two groups.
Imports Quarara.Core.UI
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory

Public Module mod14b_GenerateNWRO

    ''' <summary>
    ''' Fills one period block for each entry in the tree's Measurements, in the order
    ''' Measurements.Keys yields them, so the Nth key lands in the Nth block whatever its period
    ''' number. The period count, and so the record width, comes from the tree's own measurements.
    ''' </summary>
    Public Sub NWRO_TUN_Tree(ByVal controller As IModuleController, ByVal aPlot As IPlot, ByVal atree As ITree, ByVal StatusType As Inventory.TreeTrackingType, ByVal whichCalc As String, ByVal whichHgt As String, ByRef report As VALSAVIKTextReport, ByVal PlotCount As Long, ByVal TreeCount As Long, ByVal swRefFile As System.IO.StreamWriter, ByVal swTxtFile As System.IO.StreamWriter, ByVal bwFile As System.IO.BinaryWriter)
        Dim blnDoSoundness As Boolean = False
        Dim strKey As String
        ' The controller must be a VALSAVIKController, otherwise this cast throws
        ' InvalidCastException.
        Dim businessFacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        ' The whichCalc argument is overwritten, so tree field names always start with "Calc".
        whichCalc = "Calc"

        Dim NWROIFields(10) As String
        Dim NWROCFields(12) As String
        ' blnDoSoundness is False here and is passed by value, so the Defect key names are chosen
        ' and the soundness branch below is not taken.
        GetNWROFields(NWROIFields, NWROCFields, whichCalc, blnDoSoundness)

        Dim intYear As Integer = businessFacade.CurrentMeasurementPeriod.PeriodYear
        Dim intPeriods As Integer = atree.Measurements.Count
        ' Example: a tree with 2 measured periods gets 11*2+2 = 24 Short slots and 13*2 = 26
        ' Single slots, so its binary record is 4 + 24*2 + 26*4 = 156 bytes.
        Dim iFieldCount As Integer = NWROIFields.Length * intPeriods + 2
        Dim rFieldCount As Integer = NWROCFields.Length * intPeriods

        Dim tmpData As TreeRecordFill
        tmpData.Initialize(iFieldCount, rFieldCount)

        Dim i, j, k As Integer
        Dim tmpStr As String

        'Set data values
        For i = 0 To iFieldCount - 1
            tmpData.IData(i) = 0
        Next i
        For i = 0 To rFieldCount - 1
            tmpData.CData(i) = 0.0!
        Next i

        tmpData.ITPlot = atree.PlotNumber
        ' Slot 0 holds the tree number and slot 1 the species code; negative values leave the slot
        ' at zero.
        If Not String.IsNullOrEmpty(atree.TreeNumber.ToString()) And atree.TreeNumber > -1 Then tmpData.IData(0) = atree.TreeNumber
        If Not String.IsNullOrEmpty(atree.SpeciesCode.ToString()) And atree.SpeciesCode > -1 Then tmpData.IData(1) = atree.SpeciesCode

        ' j starts at 1 and is incremented before use, so the first period's fields go to
        ' IData(2)..IData(12) and the second period's go to IData(13)..IData(23); k does the same
        ' for CData, starting at 0.
        j = 1
        k = -1
        For Each period As Integer In atree.Measurements.Keys
            For i = 0 To NWROIFields.Length - 1
                j = j + 1
                strKey = NWROIFields(i)
                If atree.Measurements(period).ContainsKey(strKey) Then
                    ' Blank text or a value at or below -1 is written as 0, and a missing key
                    ' leaves the initialized zero. CSng on non-numeric text throws
                    ' InvalidCastException.
                    If Not String.IsNullOrEmpty(atree.Measurements(period)(strKey)) AndAlso CSng(atree.Measurements(period)(strKey)) > -1 Then
                        tmpData.IData(j) = atree.Measurements(period)(strKey)
                    Else
                        tmpData.IData(j) = 0
                    End If
                End If
            Next i
            For i = 0 To NWROCFields.Length - 1
                k = k + 1
                strKey = NWROCFields(i)
                If strKey = "PerAcreExpansion" Then
                    ' Unlike the other fields, expansion is rejected only when it equals -1
                    ' exactly, so other negative values pass through.
                    If atree.CalculatedPeriods(period).ContainsKey(strKey) AndAlso Not String.IsNullOrEmpty(atree.CalculatedPeriods(period)(strKey)) AndAlso Not CSng(atree.CalculatedPeriods(period)(strKey)) = -1 Then
                        tmpData.CData(k) = CSng(atree.CalculatedPeriods(period)(strKey))
                    Else
                        tmpData.CData(k) = 0.0
                    End If
                Else
                    If atree.CalculatedPeriods(period).ContainsKey(strKey) Then
                        ' Indices 5 and 9 are the Defect/Soundness slots that GetNWROFields sets,
                        ' so the two places must stay in step.
                        If (i = 5 Or i = 9) Then      'Only CUFTDefect and BDFTDefect are affected by DoSoundness
                            If blnDoSoundness Then
                                If Not String.IsNullOrEmpty(atree.CalculatedPeriods(period)(strKey)) AndAlso CSng(atree.CalculatedPeriods(period)(strKey)) > -1.0! Then
                                    ' Example: a stored value of 25 becomes (100 - 25) * 0.01 =
                                    ' 0.75.
                                    tmpData.CData(k) = CSng((100.0! - CSng(atree.CalculatedPeriods(period)(strKey))) * 0.01) 'cast to single 'nwro files use soundness = 100- defect
                                Else
                                    tmpData.CData(k) = 0.0!
                                End If
                            Else    'CUFTDefect is expected to be as printed
                                If Not String.IsNullOrEmpty(atree.CalculatedPeriods(period)(strKey)) AndAlso CSng(atree.CalculatedPeriods(period)(strKey)) > -1.0! Then
                                    ' Example: 25 is written as 0.25. An invalid value leaves the
                                    ' slot at its initialized zero.
                                    tmpData.CData(k) = CSng(CSng(atree.CalculatedPeriods(period)(strKey)) * 0.01)
                                End If
                            End If
                        Else
                            If Not String.IsNullOrEmpty(atree.CalculatedPeriods(period)(strKey)) AndAlso CSng(atree.CalculatedPeriods(period)(strKey)) > -1.0! Then
                                tmpData.CData(k) = CSng(atree.CalculatedPeriods(period)(strKey))
                            Else
                                tmpData.CData(k) = 0.0!
                            End If
                        End If
                    Else
                        tmpData.CData(k) = 0.0!
                    End If
                End If
            Next i
        Next period

        'Write to the Binary file
        bwFile.Write(tmpData.ITPlot)
        ' BinaryWriter writes ITPlot as 4 bytes, each Short as 2 and each Single as 4, with no
        ' separators or length prefix, so a reader must know the period count to find record
        ' boundaries.
        For i = 0 To iFieldCount - 1
            bwFile.Write(tmpData.IData(i))
        Next i
        For i = 0 To rFieldCount - 1
            bwFile.Write(tmpData.CData(i))
        Next i

        'write to the ascii file
        tmpStr = ""
        ' Every value is followed by a comma, so the line has a comma just before ":C:" and a
        ' trailing comma at the end, e.g. "101,7,...,0,:C:12.5,...,".
        tmpStr += CStr(tmpData.ITPlot) + ","
        For i = 0 To iFieldCount - 1
            tmpStr += CInt(tmpData.IData(i)) & ","
        Next i
        tmpStr += ":C:"
        For i = 0 To rFieldCount - 1
            ' Invariant culture keeps the decimal separator a period whatever the machine's
            ' regional settings.
            tmpStr += tmpData.CData(i).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Next
        swTxtFile.WriteLine(tmpStr)

    End Sub

    ''' <summary>
    ''' Fills only the block for the item's own period and leaves the other periods zero; the tree
    ''' number slot is always 0. Widths come from the plot's measurement count, not the item's.
    ''' </summary>
    Public Sub NWROTUN_Regen(ByVal controller As IModuleController, ByVal aPlot As IPlot, ByVal currentRegenItem As IRegen, ByVal StatusType As Inventory.TreeTrackingType, ByVal whichCalc As String, ByVal whichHgt As String, ByRef report As VALSAVIKTextReport, ByVal PlotCount As Long, ByVal TreeCount As Long, ByVal swRefFile As System.IO.StreamWriter, ByVal swTxtFile As System.IO.StreamWriter, ByVal bwFile As System.IO.BinaryWriter)
        Dim blnDoSoundness = False
        Dim tmpPeriod As String
        Dim strKey As String
        Dim intPeriod As Short = 0
        Dim businessFacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade

        Dim NWROIFields(10) As String
        Dim NWROCFields(12) As String
        ' Only the lengths of the two arrays are used here; the key names built from whichCalc are
        ' never read.
        GetNWROFields(NWROIFields, NWROCFields, whichCalc, blnDoSoundness)

        Dim intYear As Integer = businessFacade.CurrentMeasurementPeriod.PeriodYear
        Dim intPeriods As Integer = aPlot.Measurements.Count
        Dim iFPeriodCount As Integer = NWROIFields.Length * intPeriods + 2
        Dim rFPeriodCount As Integer = NWROCFields.Length * intPeriods
        Dim iFieldCount As Integer = iFPeriodCount * 2
        ' The arrays are sized two and four times larger, but only the first iFPeriodCount and
        ' rFPeriodCount slots are zeroed and written, so the record is as wide as a tree record
        ' with the same period count.
        Dim rFieldCount As Integer = rFPeriodCount * 4

        Dim tmpData As TreeRecordFill
        tmpData.Initialize(iFieldCount, rFieldCount)
        Dim i As Integer

        Dim rDbh As Single = 0.0!
        Dim rBA As Single = 0.0!
        Dim iSC As Short = 0
        Dim rEx As Single = 0.0!
        Dim iMJP As Short = 0
        Dim iFCP As Integer = 0

        'Set data values
        For i = 0 To iFPeriodCount - 1
            tmpData.IData(i) = 0
        Next i
        For i = 0 To rFPeriodCount - 1
            tmpData.CData(i) = 0.0!
        Next i

        ' Period numbers are treated as 1-based; a Number of 0 gives a negative index below and
        ' throws IndexOutOfRangeException.
        intPeriod = businessFacade.GetPeriod(currentRegenItem.RegenPeriodID).Number

        tmpData.ITPlot = currentRegenItem.PlotNumber
        tmpData.IData(0) = 0

        strKey = "SpeciesCode"
        If currentRegenItem.LogElements.ContainsKey(strKey) Then
            If Not String.IsNullOrEmpty(currentRegenItem.LogElements(strKey)) Then tmpData.IData(1) = currentRegenItem.LogElements(strKey)
        End If
        strKey = "MinorPlot"
        If currentRegenItem.LogElements.ContainsKey(strKey) Then
            ' If the key exists but is blank, iMJP keeps 0, and 0 is still written.
            If Not String.IsNullOrEmpty(currentRegenItem.LogElements(strKey)) Then iMJP = currentRegenItem.LogElements(strKey)
            ' (intPeriod - 1) * 11 + 2 is that period's MinorPlot slot, matching the tree layout;
            ' for period 3 it is IData(24), and StemCount goes to IData(25).
            tmpData.IData(((intPeriod - 1) * 11) + 2) = iMJP
        End If
        strKey = "StemCount"
        If currentRegenItem.LogElements.ContainsKey(strKey) Then
            If Not String.IsNullOrEmpty(currentRegenItem.LogElements(strKey)) Then iSC = currentRegenItem.LogElements(strKey)
            tmpData.IData(((intPeriod - 1) * 11) + 3) = iSC
        End If
        strKey = "PerAcreExpansion"
        If currentRegenItem.CalcElements.ContainsKey(strKey) AndAlso Not String.IsNullOrEmpty(currentRegenItem.CalcElements(strKey)) Then rEx = CSng(currentRegenItem.CalcElements(strKey))
        iFCP = (intPeriod - 1) * 13
        ' Single-slot blocks start at (intPeriod - 1) * 13, with expansion, DBH and BA at +0, +1
        ' and +2, the same order as NWROCFields; for period 2, expansion goes to CData(13).
        tmpData.CData((intPeriod - 1) * 13) = rEx
        strKey = "IDBH"
        If currentRegenItem.LogElements.ContainsKey(strKey) AndAlso Not String.IsNullOrEmpty(currentRegenItem.LogElements(strKey)) Then
            ' IDBH is scaled by 0.1, so a logged 35 becomes 3.5.
            rDbh = CSng(CSng(currentRegenItem.LogElements(strKey)) * 0.1)
            tmpData.CData(((intPeriod - 1) * 13) + 1) = rDbh
        End If
        strKey = "IDBH"
        If currentRegenItem.LogElements.ContainsKey(strKey) AndAlso Not String.IsNullOrEmpty(currentRegenItem.LogElements(strKey)) Then
            ' Uses the same scaled diameter: for a logged 35 this gives 0.005454 * 3.5^2 =
            ' 0.005454 * 12.25 ≈ 0.0668. All remaining slots in the block stay zero.
            rBA = CSng(0.005454 * (CSng(currentRegenItem.LogElements(strKey)) * 0.1) ^ 2)
            tmpData.CData(((intPeriod - 1) * 13) + 2) = rBA
        End If

        'Write to the Binary file
        bwFile.Write(tmpData.ITPlot)
        For i = 0 To iFPeriodCount - 1
            bwFile.Write(tmpData.IData(i))
        Next i
        For i = 0 To rFPeriodCount - 1
            bwFile.Write(tmpData.CData(i))
        Next i

        tmpPeriod = ""
        tmpPeriod += CStr(tmpData.ITPlot) + ","
        For i = 0 To iFPeriodCount - 1
            tmpPeriod += CInt(tmpData.IData(i)) & ","
        Next i
        tmpPeriod += ":C:"
        For i = 0 To rFPeriodCount - 1
            tmpPeriod += tmpData.CData(i).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Next
        swTxtFile.WriteLine(tmpPeriod)
    End Sub

    ''' <summary>
    ''' Writes a record whose data slots are all zero, sized from the plot's measurement count so
    ''' that it has the same width as the plot's regeneration records.
    ''' </summary>
    Public Sub NWROTUN_Empty(ByVal controller As IModuleController, ByVal aPlot As IPlot, ByRef report As VALSAVIKTextReport, ByVal PlotCount As Long, ByVal TreeCount As Long, ByVal swRefFile As System.IO.StreamWriter, ByVal swTxtFile As System.IO.StreamWriter, ByVal bwFile As System.IO.BinaryWriter)
        'Local Variables
        Dim whichCalc As String = "Calc"
        Dim blnDoSoundness As Boolean = False

        '*************************************************
        '206 - Begin WriteRecord subroutine
        '*************************************************

        Dim businessFacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade

        Dim NWROIFields(10) As String
        Dim NWROCFields(12) As String
        GetNWROFields(NWROIFields, NWROCFields, whichCalc, blnDoSoundness)

        Dim intYear As Integer = businessFacade.CurrentMeasurementPeriod.PeriodYear
        Dim intPeriods As Integer = aPlot.Measurements.Count
        Dim iFieldCount As Integer = NWROIFields.Length * intPeriods + 2
        Dim rFieldCount As Integer = NWROCFields.Length * intPeriods

        Dim tmpData As TreeRecordFill
        tmpData.Initialize(iFieldCount, rFieldCount)
        Dim i As Integer
        Dim tmpStr As String

        'Set data values
        For i = 0 To iFieldCount - 1
            tmpData.IData(i) = 0
        Next i
        For i = 0 To rFieldCount - 1
            tmpData.CData(i) = 0.0!
        Next i

        ' Only the plot number is set; the tree number in IData(0) and every other slot stay zero.
        tmpData.ITPlot = aPlot.PlotNumber

        'Write to the Binary file
        bwFile.Write(tmpData.ITPlot)
        For i = 0 To iFieldCount - 1
            bwFile.Write(tmpData.IData(i))
        Next i
        For i = 0 To rFieldCount - 1
            bwFile.Write(tmpData.CData(i))
        Next i

        'write to the ascii file
        tmpStr = ""
        tmpStr += CStr(tmpData.ITPlot) + ","
        For i = 0 To iFieldCount - 1
            tmpStr += CInt(tmpData.IData(i)) & ","
        Next i
        tmpStr += ":C:"
        For i = 0 To rFieldCount - 1
            tmpStr += tmpData.CData(i).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Next
        swTxtFile.WriteLine(tmpStr)

    End Sub

    ''' <summary>
    ''' Fills the arrays in place, so they must already hold at least 11 and 13 elements; the order
    ''' here fixes the slot order inside every period block. blnDoSoundness switches indices 5 and 9
    ''' between the Soundness and Defect key names.
    ''' </summary>
    Public Sub GetNWROFields(ByRef NWROIFields() As String, ByRef NWROCFields() As String, ByVal whichCalc As String, ByVal blnDoSoundness As Boolean)

        NWROIFields(0) = "MinorPlot" ' 10
        NWROIFields(1) = "StemCount" '11
        NWROIFields(2) = "TreeAge" '30
        NWROIFields(3) = "DMRating" '2
        NWROIFields(4) = "TreeHistory" '31
        NWROIFields(5) = "CrownRatio" '32
        NWROIFields(6) = "Problem1" '40
        NWROIFields(7) = "Severity1" '41
        NWROIFields(8) = "Problem2" '42
        NWROIFields(9) = "Severity2" '43
        NWROIFields(10) = "SnagCondition" '99

        NWROCFields(0) = "PerAcreExpansion" '29
        NWROCFields(1) = whichCalc & "DBH" '1
        NWROCFields(2) = whichCalc & "BA" '3
        NWROCFields(3) = whichCalc & "TotalHeight" '6
        NWROCFields(4) = whichCalc & "CalcCUFTHeight" '4
        If blnDoSoundness Then
            NWROCFields(5) = whichCalc & "CUFTSoundness" '3
        Else
            NWROCFields(5) = whichCalc & "CUFTDefect" '3
        End If
        NWROCFields(6) = whichCalc & "CUFTTopDOB" '5
        NWROCFields(7) = whichCalc & "CUFTGrossVol" '6
        ' TotalHeight is requested at both index 3 and index 8, so the same value appears twice in
        ' each period block.
        NWROCFields(8) = whichCalc & "TotalHeight" '6
        If blnDoSoundness Then
            NWROCFields(9) = whichCalc & "BDFTSoundness" '6
        Else
            NWROCFields(9) = whichCalc & "BDFTDefect" '6
        End If
        NWROCFields(10) = whichCalc & "BDFTTopDOB" '13
        NWROCFields(11) = whichCalc & "BDFTGrossVol" '6
        NWROCFields(12) = whichCalc & "FormClass" '7

    End Sub

    ''' <summary>
    ''' Holds one record. IData and CData are Nothing until Initialize is called, so callers must
    ''' call it before filling.
    ''' </summary>
    Private Structure TreeRecordFill
        Public ITPlot As Integer
        Public IData() As Short
        Public CData() As Single
        Public Sub Initialize(ByVal iFieldcount As Integer, ByVal rFieldcount As Integer)
            ' ReDim takes an upper bound, so each array gets one element beyond the count passed;
            ' the write loops stop at count - 1 and never emit that extra element.
            ReDim IData(iFieldcount)
            ReDim CData(rFieldcount)
        End Sub
    End Structure

End Module
