' Writes one fixed-length record for each tree, regeneration item or empty plot, to both a binary
' writer and a comma-separated text writer. GetWestFields supplies 11 coded field names and 8
' calculated field names, and each record reserves one block of those per plot measurement: an
' Integer plot number, then 11*M+2 Shorts (tree number, species, then the coded blocks), then 8*M
' Singles. The three Western routines share this layout, so regen and empty records have the same
' length and slot positions as a tree record for the same plot. Every slot starts at zero and
' stays zero unless a usable value is found.
Imports Quarara.Core.UI
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Core
Imports System.IO

Public Module mod14b_GenerateWTU
    ''' <summary>
    ''' Holds one record before it is written: ITPlot is the plot number, IData the coded values as
    ''' Shorts and CData the calculated values as Singles.
    ''' </summary>
    Private Structure TreeRecordFill
        Dim ITPlot As Integer
        Dim IData() As Short
        Dim CData() As Single

        ''' <summary>
        ''' ReDim takes an upper bound, so each array gets one element more than the count passed;
        ''' the writers emit only ParmCount and CalcCount entries, so that extra element never
        ''' reaches the output.
        ''' </summary>
        Public Sub Initialize(ByVal iFieldcount As Integer, ByVal rFieldcount As Integer)
            ReDim IData(iFieldcount)
            ReDim CData(rFieldcount)
        End Sub
    End Structure

    ''' <summary>
    ''' Builds and writes the record for one tree. Coded measurement values go to IData and
    ''' calculated period values go to CData, each in blocks that follow the tree's measurement
    ''' years.
    ''' </summary>
    Public Sub WesternTUN_Tree(controller As Quarara.Core.UI.IModuleController, aPlot As IPlot, _
         atree As ITree, StatusType As TreeTrackingType, whichCalc As String, _
         whichHgt As String, ByRef report As VALSAVIKTextReport, PlotCount As Long, TreeCount As Long, _
         swRefFile As StreamWriter, swTxtFile As StreamWriter, bwFile As BinaryWriter)

        Dim blnDoSoundness As Boolean = False
        Dim fld As String

        Dim ShortTestAgainst As Integer

        Dim BiggerWestIFields(), BiggerWestCFields() As String

        Dim VALSAVIK As IValsavikBusinessFacade
        ' The controller must be a VALSAVIKController, or the cast throws.
        VALSAVIK = CType(controller, VALSAVIKController).BusinessFacade

        ' Upper bounds 10 and 7 give the 11 and 8 elements that GetWestFields fills; smaller
        ' arrays would not hold its indexes.
        ReDim BiggerWestIFields(10)
        ReDim BiggerWestCFields(7)
        ' blnDoSoundness is False here, so slots 4 and 6 of the calculated names are the Defect
        ' fields and the percent branch below takes the divide-by-100 path.
        GetWestFields(BiggerWestIFields, BiggerWestCFields, whichCalc, blnDoSoundness)

        Dim iYear As Integer = VALSAVIK.CurrentMeasurementPeriod.PeriodYear
        ' Record length follows the plot's measurement count, as regen and empty records do.
        Dim MeasureCount As Integer = aPlot.Measurements.Count

        'loop through the possible historic tree measurements
        Dim ParmCount As Integer = BiggerWestIFields.Length * MeasureCount + 2
        ' With 3 plot measurements, ParmCount is 11*3+2 = 35 Shorts and CalcCount is 8*3 = 24
        ' Singles, so the binary record is 4 + 35*2 + 24*4 = 170 bytes.
        Dim CalcCount As Integer = BiggerWestCFields.Length * MeasureCount

        Dim CurrentRecord As mod14b_GenerateWTU.TreeRecordFill
        Dim I As Integer

        CurrentRecord.Initialize(ParmCount, CalcCount)
        For I = 0 To ParmCount - 1
            CurrentRecord.IData(I) = 0
        Next
        For I = 0 To CalcCount - 1
            CurrentRecord.CData(I) = 0
        Next

        CurrentRecord.ITPlot = atree.PlotNumber

        ' Slots 0 and 1 hold the tree number and species; a negative value leaves the slot at 0.
        If Not String.IsNullOrEmpty(atree.TreeNumber.ToString) And atree.TreeNumber > -1 Then
            CurrentRecord.IData(0) = atree.TreeNumber
        End If
        If Not String.IsNullOrEmpty(atree.SpeciesCode.ToString) And atree.SpeciesCode > -1 Then
            CurrentRecord.IData(1) = atree.SpeciesCode
        End If

        ' position starts at 1 and is incremented before each use, so the first year's coded
        ' fields fill IData(2) to IData(12), the second year's fill 13 to 23, and field i of year
        ' k lands at 2 + 11*k + i.
        Dim position As Integer = 1
        Dim calcPosition As Integer = -1

        ' Blocks follow the enumeration order of the tree's own measurement keys; a tree with
        ' fewer years than the plot leaves the later blocks at zero.
        For Each measureYr As Integer In atree.Measurements.Keys

            For i = 0 To BiggerWestIFields.Length - 1
                ' position advances even when the field is absent, which keeps each field at a
                ' fixed offset within its block.
                position += 1
                fld = BiggerWestIFields(i)

                If atree.Measurements(measureYr).ContainsKey(fld) Then

                    ShortTestAgainst = -1

                    If atree.Measurements(measureYr).ContainsKey(fld) Then
                        If Not String.IsNullOrEmpty(atree.Measurements(measureYr)(fld)) Then
                            ' Only values above -1 are kept, so -1 and lower become 0. The string
                            ' is then assigned to a Short by implicit conversion, which rounds a
                            ' fraction and throws on non-numeric text or values outside the Short
                            ' range.
                            If CSng(atree.Measurements(measureYr)(fld)) > ShortTestAgainst Then
                                CurrentRecord.IData(position) = atree.Measurements(measureYr)(fld)
                            Else
                                CurrentRecord.IData(position) = 0
                            End If
                        Else
                            CurrentRecord.IData(position) = 0
                        End If
                    Else
                        CurrentRecord.IData(position) = 0
                    End If
                End If
            Next

            For i = 0 To BiggerWestCFields.Length - 1
                ' calcPosition starts at -1, so the first calculated field is CData(0), and field
                ' i of year k lands at 8*k + i.
                calcPosition += 1
                fld = BiggerWestCFields(i)
                ' PerAcreExpansion is read without a ContainsKey check, and only exactly -1 is
                ' rejected, so other negative values pass through, unlike the other calculated
                ' fields.
                If fld = "PerAcreExpansion" Then
                    '***** THIS CALCULATION IS DIFFERENT***********************************************************
                    If Not String.IsNullOrEmpty(atree.CalculatedPeriods(measureYr)(fld)) AndAlso _
                        CSng(atree.CalculatedPeriods(measureYr)(fld)) <> -1 Then
                        CurrentRecord.CData(calcPosition) = CSng(atree.CalculatedPeriods(measureYr)(fld))
                    Else
                        CurrentRecord.CData(calcPosition) = 0
                    End If
                    '***** TO HERE *******************************************************************************

                ElseIf atree.CalculatedPeriods(measureYr).ContainsKey(fld) Then

                    ' Indexes 4 and 6 are the CUFT and BDFT Defect or Soundness names set by
                    ' GetWestFields; these hold percentages and are stored as fractions.
                    If i = 4 Or i = 6 Then
                        '***************** MUST COMBINE CRZSOIL and DEFECT Issue
                        If blnDoSoundness Then
                            If Not String.IsNullOrEmpty(atree.CalculatedPeriods(measureYr)(fld)) AndAlso _
                                CSng(atree.CalculatedPeriods(measureYr)(fld)) > -1 Then

                                ' Soundness is stored as its complement fraction: a value of 20
                                ' becomes (100 - 20) * 0.01 = 0.8.
                                CurrentRecord.CData(calcPosition) = ((100 - CSng(atree.CalculatedPeriods(measureYr)(fld))) * 0.01)
                            Else
                                CurrentRecord.CData(calcPosition) = 0
                            End If
                        Else
                            '***************** MUST DIVIDE BY 100 to return it back to the way GABRIEL did it
                            If atree.CalculatedPeriods(measureYr).ContainsKey(fld) Then

                                If Not String.IsNullOrEmpty(atree.CalculatedPeriods(measureYr)(fld)) AndAlso _
                                    CSng(atree.CalculatedPeriods(measureYr)(fld)) > -1 Then

                                    ' A defect of 15 becomes 0.15. Because there is no Else
                                    ' branch, an empty or -1 value leaves the slot at its initial
                                    ' 0.
                                    CurrentRecord.CData(calcPosition) = (CSng(atree.CalculatedPeriods(measureYr)(fld)) * 0.01)
                                End If
                            End If
                        End If
                    Else

                        ' Other calculated fields are copied as Singles when they are present and
                        ' above -1.
                        If Not String.IsNullOrEmpty(atree.CalculatedPeriods(measureYr)(fld)) AndAlso _
                        CSng(atree.CalculatedPeriods(measureYr)(fld)) > -1 Then

                            CurrentRecord.CData(calcPosition) = CSng(atree.CalculatedPeriods(measureYr)(fld))
                        Else
                            CurrentRecord.CData(calcPosition) = 0
                        End If
                    End If
                Else
                    ' A missing calculated field stays 0, so the number of slots in each year's
                    ' block does not change.
                    CurrentRecord.CData(calcPosition) = 0
                End If
            Next
        Next

        ' BinaryWriter writes the Integer as 4 bytes, each Short as 2 bytes and each Single as 4
        ' bytes, little-endian, with no separators, so a reader must know MeasureCount to split
        ' the records.
        bwFile.Write(CurrentRecord.ITPlot)
        For I = 0 To ParmCount - 1
            bwFile.Write(CurrentRecord.IData(I))
        Next
        For I = 0 To CalcCount - 1
            bwFile.Write(CurrentRecord.CData(I))
        Next

        Dim TextOut As String = ""

        ' Every value is followed by a comma, so ":C:" comes after a trailing comma and separates
        ' coded from calculated values. Calculated values use the invariant culture's format.
        TextOut = TextOut & CurrentRecord.ITPlot & ","
        For I = 0 To ParmCount - 1
            TextOut = TextOut & CurrentRecord.IData(I) & ","
        Next
        TextOut = TextOut & ":C:"
        For I = 0 To CalcCount - 1
            TextOut = TextOut & CurrentRecord.CData(I).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Next

        swTxtFile.WriteLine(TextOut)

    End Sub


    ''' <summary>
    ''' Writes the record for one regeneration item in the tree layout. Only the slots for the
    ''' item's own period are filled: species, stem count, per-acre expansion, DBH and basal area.
    ''' </summary>
    Public Sub WesternTUN_Regen(controller As Quarara.Core.UI.IModuleController, aPlot As IPlot, _
                                currentRegenItem As IRegen, StatusType As TreeTrackingType, _
                                whichCalc As String, whichHgt As String, ByRef report As VALSAVIKTextReport, _
                                PlotCount As Long, TreeCount As Long, swRefFile As StreamWriter, _
                                swTxtFile As StreamWriter, bwFile As BinaryWriter)

        Dim blnDoSoundness As Boolean = False
        Dim fld As String
        Dim ParmCount As Integer
        Dim CalcCount As Integer
        Dim IArraySize As Integer
        Dim CArraySize As Integer
        Dim RP As Short = 0
        Dim CurrentRecord As mod14b_GenerateWTU.TreeRecordFill

        Dim iYear As Integer
        Dim MeasureCount As Integer
        Dim I As Integer
        Dim TextOut As String

        Dim VALSAVIK As IValsavikBusinessFacade
        VALSAVIK = CType(controller, VALSAVIKController).BusinessFacade

        Dim BiggerWestIFields(), BiggerWestCFields() As String

        ReDim BiggerWestIFields(10)
        ReDim BiggerWestCFields(7)

        GetWestFields(BiggerWestIFields, BiggerWestCFields, whichCalc, blnDoSoundness)
        iYear = VALSAVIK.CurrentMeasurementPeriod.PeriodYear
        MeasureCount = aPlot.Measurements.Count
        ParmCount = BiggerWestIFields.Length * MeasureCount + 2
        CalcCount = BiggerWestCFields.Length * MeasureCount

        ' The arrays are allocated two and four times larger than the counts, but only the first
        ' ParmCount and CalcCount entries are written, so the output length matches tree and empty
        ' records.
        IArraySize = ParmCount * 2
        CArraySize = CalcCount * 4

        CurrentRecord.Initialize(IArraySize, CArraySize)
        For I = 0 To ParmCount - 1
            CurrentRecord.IData(I) = 0
        Next
        For I = 0 To CalcCount - 1
            CurrentRecord.CData(I) = 0
        Next

        CurrentRecord.ITPlot = currentRegenItem.PlotNumber
        ' Slot 0, which holds the tree number in tree records, stays 0 for regeneration.
        CurrentRecord.IData(0) = 0

        ' RP is the period Number for the item's RegenPeriodID and selects which measurement block
        ' receives the values; the (RP - 1) offsets treat it as starting at 1.
        RP = VALSAVIK.GetPeriod(currentRegenItem.RegenPeriodID).Number

        fld = "SpeciesCode"
        If currentRegenItem.LogElements.ContainsKey(fld) Then
            If Not String.IsNullOrEmpty(currentRegenItem.LogElements(fld)) Then
                CurrentRecord.IData(1) = currentRegenItem.LogElements(fld)
            End If
        End If

        fld = "StemCount"
        If currentRegenItem.LogElements.ContainsKey(fld) Then
            If Not String.IsNullOrEmpty(currentRegenItem.LogElements(fld)) Then
                ' (RP - 1) * 11 + 3 is the StemCount slot of block RP-1 in the tree layout (2 +
                ' 11*k + 1), so for RP = 2 it is IData(14). The text is converted to Short
                ' implicitly.
                CurrentRecord.IData((RP - 1) * 11 + 3) = currentRegenItem.LogElements(fld)
            End If
        End If

        fld = "PerAcreExpansion"
        If currentRegenItem.CalcElements.ContainsKey(fld) Then
            ' Calculated slots use the tree layout's 8 per block: for RP = 2, per-acre expansion
            ' goes to CData(8), DBH to 9 and BA to 10. These three names carry the fixed Calc
            ' prefix and do not use whichCalc, and no -1 filtering is applied.
            CurrentRecord.CData((RP - 1) * 8) = currentRegenItem.CalcElements(fld)
        End If

        fld = "CalcDBH"
        If currentRegenItem.CalcElements.ContainsKey(fld) Then
            CurrentRecord.CData((RP - 1) * 8 + 1) = currentRegenItem.CalcElements(fld)
        End If

        fld = "CalcBA"
        If currentRegenItem.CalcElements.ContainsKey(fld) Then
            CurrentRecord.CData((RP - 1) * 8 + 2) = currentRegenItem.CalcElements(fld)
        End If

        ' Serialization is the same as for the tree record, so a value placed at an index at or
        ' beyond ParmCount or CalcCount does not appear in either output.
        bwFile.Write(CurrentRecord.ITPlot)
        For I = 0 To ParmCount - 1
            bwFile.Write(CurrentRecord.IData(I))
        Next
        For I = 0 To CalcCount - 1
            bwFile.Write(CurrentRecord.CData(I))
        Next

        TextOut = ""

        TextOut = TextOut & CurrentRecord.ITPlot & ","
        For I = 0 To ParmCount - 1
            TextOut = TextOut & CurrentRecord.IData(I) & ","
        Next
        TextOut = TextOut & ":C:"
        For I = 0 To CalcCount - 1
            TextOut = TextOut & CurrentRecord.CData(I).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Next

        swTxtFile.WriteLine(TextOut)

    End Sub

    ''' <summary>
    ''' Writes a record for a plot with no tree data. Only the plot number is set, every coded and
    ''' calculated slot is 0, and the length follows the plot's measurement count like the other
    ''' records.
    ''' </summary>
    Public Sub WesternTUN_Empty(controller As Quarara.Core.UI.IModuleController, aPlot As IPlot, _
                                ByRef report As VALSAVIKTextReport, PlotCount As Long, TreeCount As Long, _
                                swRefFile As StreamWriter, swTxtFile As StreamWriter, bwFile As BinaryWriter)

        ' whichCalc is fixed to Calc; only the field counts from GetWestFields matter here,
        ' because no values are looked up.
        Dim whichCalc As String = "Calc"
        Dim blnDoSoundness As Boolean = False
        Dim ParmCount As Integer
        Dim CalcCount As Integer
        Dim CurrentRecord As mod14b_GenerateWTU.TreeRecordFill

        Dim iYear As Integer
        Dim MeasureCount As Integer
        Dim I As Integer
        Dim TextOut As String

        Dim VALSAVIK As IValsavikBusinessFacade
        VALSAVIK = CType(controller, VALSAVIKController).BusinessFacade

        Dim BiggerWestIFields(), BiggerWestCFields() As String

        ReDim BiggerWestIFields(10)
        ReDim BiggerWestCFields(7)

        GetWestFields(BiggerWestIFields, BiggerWestCFields, whichCalc, blnDoSoundness)
        iYear = VALSAVIK.CurrentMeasurementPeriod.PeriodYear
        MeasureCount = aPlot.Measurements.Count
        ParmCount = BiggerWestIFields.Length * MeasureCount + 2
        CalcCount = BiggerWestCFields.Length * MeasureCount

        CurrentRecord.Initialize(ParmCount, CalcCount)
        For I = 0 To ParmCount - 1
            CurrentRecord.IData(I) = 0
        Next
        For I = 0 To CalcCount - 1
            CurrentRecord.CData(I) = 0
        Next

        ' The plot number comes from the plot itself, since this record has no tree or regen item.
        CurrentRecord.ITPlot = aPlot.PlotNumber
        bwFile.Write(CurrentRecord.ITPlot)
        For I = 0 To ParmCount - 1
            bwFile.Write(CurrentRecord.IData(I))
        Next
        For I = 0 To CalcCount - 1
            bwFile.Write(CurrentRecord.CData(I))
        Next

        TextOut = ""

        TextOut = TextOut & CurrentRecord.ITPlot & ","
        For I = 0 To ParmCount - 1
            TextOut = TextOut & CurrentRecord.IData(I) & ","
        Next
        TextOut = TextOut & ":C:"
        For I = 0 To CalcCount - 1
            TextOut = TextOut & CurrentRecord.CData(I).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Next

        swTxtFile.WriteLine(TextOut)
    End Sub

    ''' <summary>
    ''' Fills the 11 coded names and 8 calculated names whose positions define the slot offsets
    ''' inside each measurement block; callers must pass arrays with upper bounds of at least 10 and
    ''' 7. The whichCalc prefix is added to calculated names after the first (Calc gives CalcDBH),
    ''' and blnDoSoundness switches slots 4 and 6 between Soundness and Defect names.
    ''' </summary>
    Sub GetWestFields(ByRef WestIFields() As String, ByRef WestCFields() As String, ByVal whichCalc As String, ByVal blnDoSoundness As Boolean)
        WestIFields(0) = "MinorPlot"
        WestIFields(1) = "StemCount"
        WestIFields(2) = "TreeAge"
        WestIFields(3) = "Vigor"
        WestIFields(4) = "TreeClass"

        WestIFields(5) = "CrownRatio"
        WestIFields(6) = "CrownClass"
        WestIFields(7) = "Problem1"
        WestIFields(8) = "Severity1"
        WestIFields(9) = "DMUML"
        WestIFields(10) = "Tree_Grade"

        ' PerAcreExpansion has no prefix, which is why the tree routine matches it by its literal
        ' name.
        WestCFields(0) = "PerAcreExpansion"
        WestCFields(1) = whichCalc & "DBH"
        WestCFields(2) = whichCalc & "BA"
        WestCFields(3) = whichCalc & "Total_Height"
        If blnDoSoundness Then
            WestCFields(4) = whichCalc & "CUFTSoundness"
        Else
            WestCFields(4) = whichCalc & "CUFTDefect"
        End If
        WestCFields(5) = whichCalc & "CUFTGrossVol"
        If blnDoSoundness Then
            WestCFields(6) = whichCalc & "BDFTSoundness"
        Else
            WestCFields(6) = whichCalc & "BDFTDefect"
        End If
        WestCFields(7) = whichCalc & "BDFTGrossVol"
    End Sub
End Module
