' Computes gross cubic-foot and board-foot volume for each measurement period of a tree and writes
' the results back onto the tree. TreeVol_Main reads the period's diameter, heights, form class,
' age and stem count. It then picks a routine by the species' volume-equation name, stores the
' rounded results through ChangeCalculatedField and writes one line per period to the report. Most
' routines are closed-form formulas. NC250 and CompVol read their coefficients from database
' tables, and NatVolEq calls the native VOLUMELIBRARY routine. The NatVolEq path needs
' GetNatVolParameters to fill the module-level fields for the species before the period loop, so
' those fields are state shared by every call into the module.
Imports System.Data.OleDb
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI

Public Module mod10_Volumes

    Private Const VolLibPath As String = "..\lib\Vollib.dll"

    ''' <summary>
    ''' Module-level National Volume Library parameters for one species. GetNatVolParameters
    ''' overwrites all of them for each tree whose equation starts with NatVolEq, and
    ''' VolEq_NationalLib copies them into locals before calling VOLUMELIBRARY. Because they live in
    ''' the module, the values of the last species loaded persist between trees until the next load.
    ''' </summary>
    Private AVGZ1 As Single
    Private AVGZ2 As Single
    Private BA As Integer
    Private BFPFLG As Integer
    Private BTR As Single
    Private CDPFLG As Integer
    Private CONSPEC As String
    ''' <summary>
    ''' Product code handed to VOLUMELIBRARY. TreeVol_Main passes this field directly as strProduct,
    ''' so its value comes only from the last GetNatVolParameters load.
    ''' </summary>
    Private PROD As String
    Private CUPFLG As Integer
    Private CUTFLG As Integer
    Private DBTBH As Single
    Private ERRFLAG As Integer
    ''' <summary>
    ''' Also read by TreeVol_Main as the form-class fallback, and reassigned by VolEq_NationalLib
    ''' whenever a positive form class is passed. A later period of the same tree can therefore
    ''' inherit the earlier period's value: period 1 with form class 78 sets FCLASS to 78, and
    ''' period 2 with 0 then uses 78.
    ''' </summary>
    Private FCLASS As Integer
    Private FORST As String
    Private Const HT1PRD As Single = 0
    Private Const HT2PRD As Single = 0
    Private HTLOG As Integer
    Private HTREF As Integer
    Private HTTFLL As Integer
    Private HTTYPE As String
    Private LIVE As String
    Private MTOPP As Single
    Private MTOPS As Single
    Private REGN As String
    Private sCTYPE As String
    Private SI As Integer
    Private SPFLG As Integer
    Private STUMP As Single
    Private UPSD1 As Single
    Private UPSD2 As Single
    Private UPSHT1 As Single
    Private UPSHT2 As Single
    Private CUSFLG As Integer
    Private CDSFLG As Integer

    ''' <summary>
    ''' Binds the native VOLUMELIBRARY export. Each string goes ByVal and is followed by an explicit
    ''' length integer, because the native signature takes string lengths as separate arguments.
    ''' ByRef numerics are passed by address, so the library can write to them. Argument order and
    ''' types must match the export exactly; reordering or retyping any parameter shifts every later
    ''' argument.
    ''' </summary>
    Public Declare Sub VOLUMELIBRARY Lib "Vollib.dll" Alias "VOLUMELIBRARY" (ByRef REGN As Integer, ByVal FORST As String, ByVal FORST_LEN As Integer, _
                                                                              ByVal VOLEQ As String, ByVal VOLEQ_LEN As Integer, ByRef MTOPP As Single, ByRef MTOPS As Single, ByRef STUMP As Single, ByRef DBHOB As Single, ByRef DRCOB As Single, ByVal HTTYPE As String, _
                                                                              ByVal HTTYPE_LEN As Integer, ByRef HTTOT As Single, ByRef HTLOG As Integer, ByRef HT1PRD As Single, ByRef HT2PRD As Single, ByRef UPSHT1 As Single, ByRef UPSHT2 As Single, ByRef UPSD1 As Single, _
                                                                              ByRef UPSD2 As Single, ByRef HTREF As Integer, ByRef AVGZ1 As Single, ByRef AVGZ2 As Single, ByRef FCLASS As Integer, ByRef DBTBH As Single, ByRef BTR As Single, ByRef I3 As Integer, ByRef I7 As Integer, _
                                                                              ByRef I15 As Integer, ByRef I20 As Integer, ByRef I21 As Integer, ByRef VOL As Single, ByRef LOGVOL As Single, ByRef LOGDIA As Single, ByRef LOGLEN As Single, ByRef BOLHT As Single, _
                                                                              ByRef TLOGS As Integer, ByRef NOLOGP As Single, ByRef NOLOGS As Single, ByRef CUTFLG As Integer, ByRef BFPFLG As Integer, ByRef CUPFLG As Integer, ByRef CDPFLG As Integer, ByRef SPFLG As Integer, ByVal CONSPEC As String, _
                                                                              ByVal CONSPEC_LEN As Integer, ByVal PROD As String, ByVal PROD_LEN As Integer, ByRef HTTFLL As Integer, ByVal LIVE As String, ByVal LIVE_LEN As Integer, ByRef BA As Integer, ByRef SI As Integer, ByVal _
                                                                              sCTYPE As String, ByVal CTYPE_LEN As Integer, ByRef ERRFLAG As Integer)


    '****************************************************************
    '*  TreeVol_Main
    '*  Calls subroutines to compute volume based on the species'
    '*  volume equation.
    '****************************************************************
    Public Sub TreeVol_Main(cn As OleDbConnection, _
                            controller As IModuleController, _
                            aplot As IPlot, _
                            currentTree As ITree, _
                            whichStatus As TreeTrackingType, _
                            whichCalc As String, _
                            TreeMerchSpecs As SpeciesMerchSpecs, _
                            ByRef report As VALSAVIKTextReport, _
                            ByRef ErrorReport As VALSAVIKTextReport)

        ' TreeVol_Main: for every period key of currentTree.Measurements, it parses the inputs,
        ' runs the routine chosen by the equation name and stores CalcBDFTGrossVol and
        ' CalcCUFTGrossVol. i holds the species code, or -1 for a negative error code. Routines
        ' then receive -1 as the species: NC250 falls back to its 990 row, CompVol finds no row
        ' and flags an error, the woodland routines hit Case Else and Honer uses its default
        ' column.
        Dim i As Integer
        ' Declared once per call and never reset inside the period loop, so once any routine sets
        ' it, it stays True for the remaining periods of this tree.
        Dim CalcError As Boolean = False
        Dim dbh As Single
        Dim s_dbh As Single
        Dim ht As Single
        Dim bdftHt As Single
        Dim cuftHt As Single
        Dim FormClass As Single
        Dim iage As Integer
        Dim iStemCount As Integer
        Dim sVolEq As String = Nothing
        Dim isFound As Boolean = False
        Dim error_found As Boolean = False
        ' Minimums from the species' merchandising specs. CFtopmindia is loaded from BDFT_Min_DBH
        ' and is the board-foot DBH threshold used below; CUtopmindia is the cubic-foot one.
        ' tMinTopDOBB and tMinTopDOBC are the board and cubic merchantable top diameters passed
        ' into the equations.
        Dim equation As String = TreeMerchSpecs.Volume_Equation
        Dim CFtopmindia As Single = TreeMerchSpecs.BDFT_Min_DBH
        Dim CUtopmindia As Single = TreeMerchSpecs.CUFT_Min_DBH
        Dim tMinTopDOBB As Single = TreeMerchSpecs.BDFT_Top_DOB
        Dim tMinTopDOBC As Single = TreeMerchSpecs.CUFT_Top_DOB
        Dim TotalBFVolume As Single = 0.0
        Dim TotalCUVolume As Single = 0.0
        Dim TotalCWVolume As Single = 0.0
        Dim veq As String = ""

        ' The argument is overwritten, so every field key below is built with the prefix Calc, for
        ' example CalcDBH, CalcTotalHeight and CalcBDFTGrossVol.
        whichCalc = "Calc"
        If currentTree.SpeciesCode < 0 Then   ' is an error species
            isFound = True
            i = -1
        Else
            i = currentTree.SpeciesCode
        End If
        ' The national-library parameters depend only on species, so they are loaded once per tree
        ' before the period loop rather than once per period.
        If Mid(equation, 1, 8) = "NatVolEq" Then
            GetNatVolParameters(cn, controller, i)
        End If
        'loop thru each period
        With currentTree
            ' Each period is computed independently: both totals start at zero, so a routine that
            ' leaves a total unassigned yields 0 for that product.
            For Each p As Integer In .Measurements.Keys
                TotalBFVolume = 0.0
                TotalCUVolume = 0.0
                TotalCWVolume = 0.0

                isFound = False

                ' Missing, empty or negative age becomes -1. Only VolEq_CompVol reads the age, for
                ' its species 122 swap. A non-numeric string makes CInt throw
                ' InvalidCastException.
                If .Measurements(p).ContainsKey("TreeAge") Then
                    If String.IsNullOrEmpty(.Measurements(p)("TreeAge")) OrElse CInt(.Measurements(p)("TreeAge")) < 0 Then  'process error, old code wrote -1 here
                        iage = -1
                    Else
                        iage = CInt(.Measurements(p)("TreeAge"))
                    End If
                Else
                    iage = -1
                End If

                ' Missing, empty, zero or negative stem counts all become 1, so routines that pick
                ' multi-stem coefficients with iStemCount > 1 treat such trees as single-stemmed.
                If .Measurements(p).ContainsKey("StemCount") Then
                    If String.IsNullOrEmpty(.Measurements(p)("StemCount")) OrElse CInt(.Measurements(p)("StemCount")) <= 0 Then
                        iStemCount = 1
                    Else
                        iStemCount = CInt(.Measurements(p)("StemCount"))
                    End If
                Else
                    iStemCount = 1   'legacy code set it to 1 if there was a problem
                End If

                dbh = 0
                s_dbh = 0

                ' The one diameter field feeds exactly one of two variables. With Woodland_key 0
                ' it goes into s_dbh and dbh stays 0; otherwise the reverse. Woodland equations
                ' receive dbh, the other routines receive s_dbh, and NatVolEq receives both as
                ' dbhob and drcob. The report line prints s_dbh, so woodland-keyed trees show DBH
                ' 0 there.
                If TreeMerchSpecs.Woodland_key = 0 Then
                    If String.IsNullOrEmpty(.CalculatedPeriods(p).Item(whichCalc & "DBH")) OrElse CSng(.CalculatedPeriods(p).Item(whichCalc & "DBH")) < 0 Then  'process error, old code wrote -1.0 here
                        s_dbh = 0.0
                    Else
                        s_dbh = CSng(.CalculatedPeriods(p).Item(whichCalc & "DBH"))
                    End If
                    dbh = 0.0
                Else
                    If String.IsNullOrEmpty(.CalculatedPeriods(p).Item(whichCalc & "DBH")) OrElse CSng(.CalculatedPeriods(p).Item(whichCalc & "DBH")) < 0 Then   'process error, old code wrote -1.0 here
                        dbh = 0.0
                    Else
                        dbh = CSng(.CalculatedPeriods(p).Item(whichCalc & "DBH"))
                    End If
                    s_dbh = 0.0
                End If

                ' The sign test converts with CInt, which rounds first, while the stored value
                ' uses CSng, so a height such as "45.6" keeps its decimals. A non-numeric string
                ' throws in CInt.
                If String.IsNullOrEmpty(.CalculatedPeriods(p).Item(whichCalc & "TotalHeight")) OrElse CInt(.CalculatedPeriods(p).Item(whichCalc & "TotalHeight")) < 0 Then  'this should never happen
                    ht = 0
                Else
                    ht = CSng(.CalculatedPeriods(p).Item(whichCalc & "TotalHeight"))
                End If

                ' bdftHt and cuftHt are read only by the two NC250 calls; every other routine uses
                ' the total height ht.
                If String.IsNullOrEmpty(.CalculatedPeriods(p).Item(whichCalc & "BDFTHeight")) OrElse CInt(.CalculatedPeriods(p).Item(whichCalc & "BDFTHeight")) < 0 Then 'this should never happen
                    bdftHt = 0
                Else
                    bdftHt = CSng(.CalculatedPeriods(p).Item(whichCalc & "BDFTHeight"))
                End If

                If String.IsNullOrEmpty(.CalculatedPeriods(p).Item(whichCalc & "CUFTHeight")) OrElse CInt(.CalculatedPeriods(p).Item(whichCalc & "CUFTHeight")) < 0 Then 'this should never happen
                    cuftHt = 0
                Else
                    cuftHt = CSng(.CalculatedPeriods(p).Item(whichCalc & "CUFTHeight"))
                End If

                ' FormClass is kept as a whole-number percentage. Behres and Johnson receive it
                ' times 0.01 (78 becomes 0.78), and NatVolEq receives it unchanged.
                If String.IsNullOrEmpty(.CalculatedPeriods(p).Item(whichCalc & "FormClass")) OrElse CInt(.CalculatedPeriods(p).Item(whichCalc & "FormClass")) < 0 Then  'this should never happen
                    FormClass = 0
                Else
                    FormClass = CSng(.CalculatedPeriods(p).Item(whichCalc & "FormClass"))
                End If

                ' Defaults sVolEq to the full equation name, so the Select below matches names
                ' like Honer or Kemps directly. Only NatVolEq names are reduced to their prefix.
                sVolEq = equation    'just so we won't error later when testing SVolEq value
                Dim LogLength As Single = TreeMerchSpecs.Log_Length
                ' When neither diameter is positive, no equation runs and both volumes are 0. veq
                ' then keeps the previous period's value, or "" on the first period, in the report
                ' line.
                If s_dbh > 0 Or dbh > 0 Then
                    If Mid(equation, 1, 8) = "NatVolEq" Then
                        ' veq takes the last ten characters, which is the library equation code
                        ' the native call receives. For an 18-character name that is everything
                        ' after "NatVolEq"; longer names skip the characters in between.
                        veq = Right(equation, 10)
                        sVolEq = Mid(equation, 1, 8)
                    Else
                        veq = equation
                    End If
                    Select Case sVolEq
                        Case "NC250"
                            ' NC250 runs once per product, with the product's own height, top
                            ' diameter and minimum-DBH gate, and writes into the matching total.
                            If s_dbh >= CUtopmindia Then     'min dbh for vol calc
                                VolEq_NC250(cn, controller, i, s_dbh, cuftHt, tMinTopDOBC, equation, "CUFT", TotalCUVolume, CalcError)
                            Else
                                TotalCUVolume = 0
                            End If
                            If s_dbh >= CFtopmindia Then
                                VolEq_NC250(cn, controller, i, s_dbh, bdftHt, tMinTopDOBB, equation, "BDFT", TotalBFVolume, CalcError)
                            Else
                                TotalBFVolume = 0
                            End If
                        Case "1109"
                        Case "NatVolEq"
                            ' A missing form class falls back to the module FCLASS value, which is
                            ' either the species default just loaded or the value left by the
                            ' previous period's library call.
                            If FormClass <= 0 Then FormClass = FCLASS
                            ' Cubic and board volumes come back from one library call. Only board
                            ' feet is then gated by the board-foot minimum DBH; the cubic result
                            ' is not checked against CUtopmindia here.
                            VolEq_NationalLib(controller, i, PROD, s_dbh, dbh, ht, tMinTopDOBC, tMinTopDOBB, FormClass, veq, "CUFT", TotalCUVolume, TotalBFVolume, report, CalcError)
                            If s_dbh < CFtopmindia Then
                                TotalBFVolume = 0
                            End If

                        Case "Behres"
                            'CUFT first
                            VolEq_Johnson(i, s_dbh, ht, FormClass * 0.01, LogLength, CUtopmindia, tMinTopDOBC, equation, TotalCUVolume, CalcError)
                            VolEq_Behres_Hyperobla(i, s_dbh, ht, FormClass * 0.01, LogLength, CFtopmindia, tMinTopDOBB, equation, TotalBFVolume, report, CalcError)

                        Case "Woodland339"
                            ' The woodland routines produce cubic volume only and read dbh, which
                            ' is nonzero only for Woodland_key species, so board feet is forced to
                            ' 0.
                            VolEq_Woodlands339(i, dbh, ht, iStemCount, CUtopmindia, tMinTopDOBC, equation, TotalCUVolume, CalcError)
                            TotalBFVolume = 0

                        Case "Woodland363"
                            VolEq_Woodlands363(i, dbh, ht, iStemCount, CUtopmindia, tMinTopDOBC, equation, TotalCUVolume, CalcError)
                            TotalBFVolume = 0

                        Case "Woodland379"
                            VolEq_Woodlands379(i, dbh, ht, iStemCount, CUtopmindia, tMinTopDOBC, equation, TotalCUVolume, CalcError)
                            TotalBFVolume = 0

                        Case "Woodland391"
                            VolEq_Woodlands391(i, dbh, ht, iStemCount, CUtopmindia, tMinTopDOBC, equation, TotalCUVolume, CalcError)
                            TotalBFVolume = 0

                        Case "Woodland471"
                            VolEq_Woodlands471(i, dbh, ht, iStemCount, CUtopmindia, tMinTopDOBC, equation, TotalCUVolume, CalcError)
                            TotalBFVolume = 0

                        Case "CompVol-SantaFe", "CompVol-Carson", "CompVol-Lincoln"
                            ' VolEq_CompVol takes the forest name from the equation after its
                            ' first eight characters, so "CompVol-Carson" looks up coefficients
                            ' for forest "Carson".
                            Call VolEq_CompVol(cn, controller, i, s_dbh, ht, iage, CUtopmindia, tMinTopDOBC, CFtopmindia, tMinTopDOBB, equation, TotalCUVolume, TotalBFVolume, CalcError)

                        Case "SWHardwoods"
                            VolEq_Hardwoods(i, s_dbh, ht, iStemCount, CUtopmindia, tMinTopDOBC, equation, TotalCUVolume, CalcError)
                            TotalBFVolume = 0

                        Case "Kemps"
                            ' VolEq_Kemps fills both totals, but only its cubic result is kept for
                            ' this equation.
                            VolEq_Kemps(i, s_dbh, ht, CUtopmindia, tMinTopDOBC, equation, TotalCUVolume, TotalBFVolume, CalcError)
                            TotalBFVolume = 0

                        Case "Honer"
                            Call Voleq_Honer(i, s_dbh, ht, CUtopmindia, tMinTopDOBC, CFtopmindia, tMinTopDOBB, equation, TotalCUVolume, TotalBFVolume, CalcError)

                        Case Else
                            ' An unrecognised equation name flags the error and logs the tree;
                            ' both volumes stay at their period-start value of 0.
                            CalcError = True
                            ErrorReport.WriteLine($"Plot: {currentTree.PlotNumber} Tree: {currentTree.TreeNumber} Couldn't find Volume Equation {sVolEq} for species {i} {TreeMerchSpecs.Spec_SpeciesName}")
                    End Select
                Else
                    TotalBFVolume = 0
                    TotalCUVolume = 0
                End If
                ' Several formulas have negative intercepts and go below zero for small trees. For
                ' example, Kemps board feet at DBH 5 and height 20 gives 1.046 × 500 / 100 −
                ' 15.966 ≈ −10.7, which is stored as 0.
                If TotalBFVolume < 0 Then TotalBFVolume = 0
                If TotalCUVolume < 0 Then TotalCUVolume = 0
                ' One comma-separated line per tree and period. It always prints s_dbh as DBH, and
                ' the equation shown is veq, which is empty for non-NatVolEq names until a period
                ' with a positive diameter sets it.
                report.WriteLine("Plot:" & aplot.PlotNumber & ", Tree:" & currentTree.TreeNumber & ", species:" & currentTree.SpeciesCode & ", Meas:" & p & ", DBH:" & s_dbh.ToString & ", Hgt:" & ht.ToString & " FC:" & FormClass.ToString & ", Equation: " & veq & ", Calulations:, Cubic:, " & TotalCUVolume.ToString & ", Board:, " & TotalBFVolume.ToString)
                ' MsgBox is modal, and because CalcError is not reset, the message appears again
                ' for every later period of the same tree.
                If CalcError = True Then
                    MsgBox("Error in calculating tree using equation: " & sVolEq & ". See Dump file for details.  Processing stopped")
                End If
                ' Volumes are stored even when an error was flagged, rounded to two decimals
                ' through Double and saved as strings in the period's calculated fields.
                .ChangeCalculatedField(p, whichCalc & "BDFTGrossVol", Math.Round(CDbl(TotalBFVolume), 2).ToString)
                .ChangeCalculatedField(p, whichCalc & "CUFTGrossVol", Math.Round(CDbl(TotalCUVolume), 2).ToString)

            Next
        End With
    End Sub

    ''' <summary>
    ''' VolEq_NC250 computes one product per call. The cubic formula uses only fixed constants, dbh,
    ''' height and top diameter. Board feet additionally needs the species' Int2Scrib coefficients
    ''' from table VolumeNC250.
    ''' </summary>
    Private Sub VolEq_NC250(cn As OleDbConnection, _
                                controller As IModuleController, _
                                ByVal ispc As Integer, _
                                ByVal dbh As Single, _
                                ByVal ht As Single, _
                                ByVal MinTopDOB As Single, _
                                strVolEq As String, _
                                strDoVol As String, _
                                ByRef TreeVolume As Single, _
                                ByRef Calcerror As Boolean)

        ' DobCalc is the same value as dbh; the cubic polynomial uses DobCalc and the Scribner
        ' polynomial uses dbh.
        Dim DobCalc As Single = dbh
        Dim Stone(1) As Single
        Dim Int2Scrib(3) As Single
        Dim MerchVolume As Single
        Dim Params() As Single

        ' The species code is bound as a positional OleDb parameter. Only the first matching row
        ' is read, and each column must be a non-null Double for GetDouble to succeed.
        Using cmd_cn As OleDbCommand = cn.CreateCommand
            cmd_cn.CommandType = CommandType.Text
            cmd_cn.CommandText = "Select * from VolumeNC250 where SpeciesCode = ?"
            cmd_cn.Parameters.AddWithValue("SpeciesCode", ispc)
            Using rdr As OleDbDataReader = cmd_cn.ExecuteReader
                If rdr.HasRows Then
                    rdr.Read()
                    Stone(0) = CSng(rdr.GetDouble(rdr.GetOrdinal("Stone1")))
                    Stone(1) = CSng(rdr.GetDouble(rdr.GetOrdinal("Stone2")))

                    Int2Scrib(0) = CSng(rdr.GetDouble(rdr.GetOrdinal("Int2Scrib1")))
                    Int2Scrib(1) = CSng(rdr.GetDouble(rdr.GetOrdinal("Int2Scrib2")))
                    Int2Scrib(2) = CSng(rdr.GetDouble(rdr.GetOrdinal("Int2Scrib3")))
                    Int2Scrib(3) = CSng(rdr.GetDouble(rdr.GetOrdinal("Int2Scrib4")))
                Else
                    ' With no row for the species, coefficients come from the row with SpeciesCode
                    ' 990, so species without their own row, including the -1 error species, share
                    ' those coefficients.
                    Using cmd_cn2 As OleDbCommand = cn.CreateCommand
                        cmd_cn2.CommandType = CommandType.Text
                        cmd_cn2.CommandText = "Select * from VolumeNC250 where SpeciesCode = 990"
                        Using rdr2 As OleDbDataReader = cmd_cn2.ExecuteReader
                            If rdr2.HasRows Then
                                rdr2.Read()
                                Stone(0) = CSng(rdr2.GetDouble(rdr2.GetOrdinal("Stone1")))
                                Stone(1) = CSng(rdr2.GetDouble(rdr2.GetOrdinal("Stone2")))

                                Int2Scrib(0) = CSng(rdr2.GetDouble(rdr2.GetOrdinal("Int2Scrib1")))
                                Int2Scrib(1) = CSng(rdr2.GetDouble(rdr2.GetOrdinal("Int2Scrib2")))
                                Int2Scrib(2) = CSng(rdr2.GetDouble(rdr2.GetOrdinal("Int2Scrib3")))
                                Int2Scrib(3) = CSng(rdr2.GetDouble(rdr2.GetOrdinal("Int2Scrib4")))
                            Else
                                ' If neither row exists, the coefficients stay 0. Cubic volume is
                                ' still computed normally because it does not use them, but board
                                ' feet becomes 0 through the zero Int2Scrib polynomial.
                                Calcerror = True
                            End If
                        End Using
                    End Using

                End If
            End Using
        End Using

        ReDim Params(8)

        ' Each Params term is one term of the merchantable cubic polynomial in DBH, height and top
        ' diameter; index 0 is left unused.
        Params(1) = 0.0020355 * DobCalc
        Params(2) = -0.0030017999999999998 * MinTopDOB
        Params(3) = 6.2381E-05 * DobCalc ^ 2
        Params(4) = 2.5705E-05 * DobCalc ^ 2 * ht
        Params(5) = -7.0089999999999999E-06 * ht ^ 2
        Params(6) = 3.6707999999999999E-05 * ht * MinTopDOB ^ 2
        Params(7) = 8.1399999999999999E-10 * DobCalc ^ 2 * ht ^ 3
        Params(8) = -1.9000000000000001E-09 * DobCalc ^ 2 * ht ^ 2 * MinTopDOB

        ' The polynomial sum is scaled by 79. Worked example with DBH 10, height 50 and top 4: the
        ' terms plus 0.0030086 sum to about 0.16624, so MerchVolume is about 13.13 cubic feet.
        MerchVolume = (0.0030086 + Params(1) + Params(2) + Params(3) + Params(4) + Params(5) + Params(6) + Params(7) + Params(8)) * 79.0#
        TreeVolume = MerchVolume

        ' For board feet the cubic volume is turned into a converter. Continuing the example:
        ' 17.7488 + 7.3846 × 13.13 − 2.3523 × 10 − 0.89945 × 50 + 2.0726 × 4 ≈ 54.52, which then
        ' multiplies the species' cubic Int2Scrib polynomial in DBH.
        If strDoVol = "BDFT" Then
            ' first calculated the Stone Internal 2 Scribner factor
            Dim Stoneconverter As Single = (17.7488 + (7.3845999999999998 * MerchVolume) + (-2.3523 * DobCalc) + (-0.89944999999999997 * ht) + (2.0726 * MinTopDOB))
            TreeVolume = (Int2Scrib(0) + Int2Scrib(1) * dbh + Int2Scrib(2) * dbh ^ 2 + Int2Scrib(3) * dbh ^ 3) * Stoneconverter
        End If


        Return

    End Sub
    ''' <summary>
    ''' VolEq_CompVol computes merchantable cubic volume as total stem volume minus the volume above
    ''' the merchantable top. It derives board feet from the same pair of formulas evaluated at the
    ''' board top, multiplied by two ratio polynomials in 1/DBH. All coefficients come from one
    ''' tlkpHannBareVolumeCoefficients row chosen by species and forest.
    ''' </summary>
    Private Sub VolEq_CompVol(cn As OleDbConnection, _
                              controller As IModuleController, _
                              ByVal ispc As Integer, _
                              ByVal dbh As Single, _
                              ByVal ht As Single, _
                              ByVal iage As Integer, _
                              ByVal MinCUFTDBH As Single, _
                              ByVal MinCUFTTop As Single, _
                              ByVal MinBDFTDBH As Single, _
                              ByVal MinBDFTTop As Single, _
                              ByVal strVolEq As String, _
                              ByRef CalcCUFTVolume As Single, _
                              ByRef CalcBDFTVolume As Single, _
                              ByRef Calcerror As Boolean)

        ' compute volume using Hann equations

        Dim dVTCoef1 As Double
        Dim dVTCoef2 As Double
        Dim dVUCoef1 As Double
        Dim dVUCoef2 As Double
        Dim dVUCoef3 As Double
        Dim dVUDBHn As Double
        Dim dRIC01 As Double
        Dim dRIC02 As Double
        Dim dRIC03 As Double
        Dim dRIC04 As Double
        Dim dRSI01 As Double
        Dim dRSI02 As Double
        Dim dRSI03 As Double
        Dim dRSI04 As Double

        Dim dCUVTotal As Double = 0.0
        Dim dCUVUpper As Double = 0.0
        ' Everything after the first eight characters names the forest; "CompVol-SantaFe" gives
        ' "SantaFe".
        Dim Forest As String = Mid(strVolEq, 9, Len(strVolEq) - 8)
        'check for aspen swap
        If ispc = 122 Then
            ' Species 122 is looked up under 136 only for ages 1 and 2. Every other age, including
            ' the -1 that marks a missing or invalid age, uses 137.
            If iage >= 1 And iage <= 2 Then
                ispc = 136
            Else
                ispc = 137
            End If
        End If

        ' Only the first row for the species and forest pair is read. A missing row flags the
        ' error and leaves all coefficients at 0, which makes both volumes 0.
        Using cmd_cn As OleDbCommand = cn.CreateCommand
            cmd_cn.CommandType = CommandType.Text
            cmd_cn.CommandText = "Select * from tlkpHannBareVolumeCoefficients where Species_Code = ? AND Forest = ?"
            cmd_cn.Parameters.AddWithValue("Species_Code", ispc)
            cmd_cn.Parameters.AddWithValue("Forest", Forest)
            Using rdr As OleDbDataReader = cmd_cn.ExecuteReader
                If rdr.HasRows Then
                    rdr.Read()
                    dVTCoef1 = rdr.GetDouble(rdr.GetOrdinal("dVTCoef1"))
                    dVTCoef2 = rdr.GetDouble(rdr.GetOrdinal("dVTCoef2"))

                    dVUCoef1 = rdr.GetDouble(rdr.GetOrdinal("dVUCoef1"))
                    dVUCoef2 = rdr.GetDouble(rdr.GetOrdinal("dVUCoef2"))
                    dVUCoef3 = rdr.GetDouble(rdr.GetOrdinal("dVUCoef3"))
                    dVUDBHn = rdr.GetDouble(rdr.GetOrdinal("dVUDBHn"))

                    dRIC01 = rdr.GetDouble(rdr.GetOrdinal("dRIC01"))
                    dRIC02 = rdr.GetDouble(rdr.GetOrdinal("dRIC02"))
                    dRIC03 = rdr.GetDouble(rdr.GetOrdinal("dRIC03"))
                    dRIC04 = rdr.GetDouble(rdr.GetOrdinal("dRIC04"))

                    dRSI01 = rdr.GetDouble(rdr.GetOrdinal("dRSI01"))
                    dRSI02 = rdr.GetDouble(rdr.GetOrdinal("dRSI02"))
                    dRSI03 = rdr.GetDouble(rdr.GetOrdinal("dRSI03"))
                    dRSI04 = rdr.GetDouble(rdr.GetOrdinal("dRSI04"))
                Else
                    Calcerror = True
                End If
            End Using
        End Using

        'begin calculations
        'CU FT Calculation 
        If dbh < MinCUFTDBH Then
            ' Board feet is not assigned on this path and keeps the caller's period-start 0,
            ' because board volume is only computed inside the cubic branch.
            CalcCUFTVolume = 0.0
        Else
            ' Total volume is VTCoef1 + VTCoef2·DBH²·height. The upper-stem volume removed grows
            ' with the cube of the top diameter and with height, and falls with DBH raised to the
            ' table's dVUDBHn.
            dCUVTotal = dVTCoef1 + dVTCoef2 * (dbh ^ 2) * ht
            dCUVUpper = dVUCoef1 + dVUCoef2 * ((MinCUFTTop ^ 3) * ht / (dbh ^ dVUDBHn)) + dVUCoef3 * (dbh ^ 2)
            CalcCUFTVolume = dCUVTotal - dCUVUpper
            'Bft volume
            If dbh < MinBDFTDBH Then 'below dbh min for bdft
                CalcBDFTVolume = 0.0
            Else
                dCUVTotal = 0.0
                dCUVUpper = 0.0
                Dim db2m3 As Double = 0.0
                ' The same two formulas are re-evaluated with the board-foot top diameter to get
                ' the cubic volume of the board-foot section.
                dCUVTotal = dVTCoef1 + dVTCoef2 * (dbh ^ 2) * ht
                dCUVUpper = dVUCoef1 + dVUCoef2 * ((MinBDFTTop ^ 3) * ht / (dbh ^ dVUDBHn)) + dVUCoef3 * (dbh ^ 2)
                db2m3 = dCUVTotal - dCUVUpper
                Dim dbft_rat_avg As Double = 0.0
                Dim db6m1 As Double = 0.0
                ' The RIC polynomial in 1/DBH converts that cubic volume to an intermediate
                ' board-foot measure; the RSI factor, with its fixed −1.177748 exponent, converts
                ' it to the final board feet.
                dbft_rat_avg = dRIC01 - dRIC02 * (dbh ^ -1) - dRIC03 * (dbh ^ -2) - dRIC04 * (dbh ^ -3)
                Dim db2m2 As Double = db2m3 * dbft_rat_avg
                db6m1 = dRSI01 - dRSI02 * (dbh ^ -1) - dRSI03 * (dbh ^ -1.177748) - dRSI04 * (dbh ^ -2)
                CalcBDFTVolume = db2m2 * db6m1
                ' Small DBH makes the negative 1/DBH terms dominate, so the product can go
                ' negative; it is clamped to 0.
                If CalcBDFTVolume < 0 Then CalcBDFTVolume = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' VolEq_Behres_Hyperobla builds board feet log by log. The first log uses the butt diameter
    ''' (DBH times form class). Segments of 16.3 ft up the stem get a diameter from a hyperbolic
    ''' taper of that butt diameter. A final pass in steps of 1.01875 ft handles the top. Each log's
    ''' board feet comes from a cubic polynomial in diameter below 8 in and a quadratic at 8 in or
    ''' more, times the log length.
    ''' </summary>
    Private Sub VolEq_Behres_Hyperobla(ByVal ispc As Integer, _
                                   ByVal dbh As Single, _
                                   ByVal ht As Single, _
                                   ByVal formclass As Single, _
                                   ByVal LogLength As Single, _
                                   ByVal MinBDFTDBH As Single, _
                                   ByVal MinBDFTTop As Single, _
                                   ByVal strVolEq As String, _
                                   ByRef CalcBDFTVolume As Single, _
                                   ByRef report As VALSAVIKTextReport, _
                                   ByRef Calcerror As Boolean)

        ' Behres Board Foot volumes
        Dim forebodysegments As Integer
        Dim maxforebodysegments As Integer
        Dim orgheight As Single = ht
        Dim orgFormclass = formclass

        CalcBDFTVolume = 0.0
        Dim bottomdiameter As Single
        Dim newtopdia As Single = 0.0
        bottomdiameter = 0.0

        ' A zero form class defaults to 0.7, and the butt diameter is capped at DBH, so a form
        ' class above 1 cannot enlarge it.
        If formclass = 0 Then formclass = 0.7
        bottomdiameter = dbh * formclass

        If bottomdiameter > dbh Then bottomdiameter = dbh
        CalcBDFTVolume = 0.0

        Dim TopDIB As Single
        Dim thislogbft3 As Single
        Dim forebodybdft As Double
        Dim ForebodyRatiolot As Single
        Dim thissegtop As Single
        Dim ForebodyHt As Single
        Dim actualtotalht As Single = 0.0

        TopDIB = bottomdiameter
        thislogbft3 = 0.0
        forebodybdft = 0.0
        thissegtop = 0.0

        ' When the butt diameter is already below the board-foot top, the tree has no board volume
        ' and the routine returns 0.
        If TopDIB < MinBDFTTop Then Exit Sub

        If TopDIB < 8 Then
            thislogbft3 = (-0.083714 + (0.018569 * TopDIB) + (0.059009 * TopDIB ^ 2) + (-0.003894 * TopDIB ^ 3)) * LogLength
            CalcBDFTVolume = thislogbft3
        Else
            ' Worked example: butt diameter 15.6 (DBH 20, form class 0.78) with LogLength 16 gives
            ' (−0.26875 − 1.9305 + 12.0159) × 16 ≈ 157.1 board feet for the first log.
            forebodybdft = (-0.26875 - (0.12375 * TopDIB) + (0.049375 * (TopDIB ^ 2))) * LogLength
            CalcBDFTVolume = forebodybdft
        End If

        '+-----------------------------------------------------+
        '| calculates forebody volume in 16.3 ft increments	|
        '+-----------------------------------------------------+

        newtopdia = 17.3
        ' The forebody starts above the first 17.3 ft and is the height over which the taper ratio
        ' runs from 1 down to 0.
        ForebodyHt = orgheight - 17.3
        actualtotalht = 0.0
        ' CInt rounds to the nearest integer with ties to even. Height 80 gives a forebody of 62.7
        ' ft, 62.7 / 16.3 ≈ 3.85 and 4 segments. Heights of 17.3 ft or less give no segments.
        maxforebodysegments = CInt(ForebodyHt / 16.3)

        Dim ForebodyRatio As Single
        Dim actualcalcvollog As Single

        For forebodysegments = 1 To maxforebodysegments
            actualtotalht = actualtotalht + 16.3
            forebodybdft = 0.0
            thislogbft3 = 0.0
            ' thissegtop is the remaining forebody height above this segment's top. A segment
            ' whose top reaches or passes the tip adds nothing.
            thissegtop = ForebodyHt - actualtotalht
            If thissegtop > 0 Then
                ' Taper: r = remaining / forebody height, and the diameter factor is r / (0.49r +
                ' 0.51), which is 1 at the base and 0 at the tip. Example: 46.4 of 62.7 ft gives r
                ' ≈ 0.740, factor ≈ 0.848 and top diameter ≈ 13.2 from 15.6.
                ForebodyRatio = thissegtop / ForebodyHt
                ForebodyRatiolot = ForebodyRatio / (0.49 * ForebodyRatio + 0.51)
                actualcalcvollog = TopDIB * ForebodyRatiolot    'top dib
                If actualcalcvollog >= MinBDFTTop Then
                    If actualcalcvollog <= 8 Then
                        thislogbft3 = (-0.083714 + (0.018569 * actualcalcvollog) + (0.059009 * actualcalcvollog ^ 2) + (-0.003894 * actualcalcvollog ^ 3)) * LogLength
                        CalcBDFTVolume = CalcBDFTVolume + thislogbft3
                    Else
                        forebodybdft = (-0.26875 - (0.12375 * actualcalcvollog) + (0.049375 * (actualcalcvollog ^ 2))) * LogLength
                        CalcBDFTVolume = CalcBDFTVolume + forebodybdft
                    End If

                    newtopdia = newtopdia + (forebodysegments * 16.3)
                Else  'below topdib
                    ' Adds the segment length back so thissegtop marks the start of the segment
                    ' that failed the top test. The short-step pass below then walks down from
                    ' there.
                    thissegtop = thissegtop + 16.3
                    Exit For
                End If
            End If
        Next

        'top segments in short increments
        Dim repeater As Single = 1.01875

        ' LogLength is reused as a counter of short steps, so each step's log length is the number
        ' of 1.01875-ft steps taken so far.
        LogLength = 0
        thislogbft3 = 0.0
        forebodybdft = 0.0

        ' When the forebody loop ends without an early exit, thissegtop can be zero or negative.
        ' CInt then gives 0 or less and no short steps run.
        maxforebodysegments = CInt(thissegtop / repeater)
        For forebodysegments = 1 To maxforebodysegments
            thissegtop = thissegtop - repeater
            LogLength = LogLength + 1

            ForebodyRatio = thissegtop / ForebodyHt
            ForebodyRatiolot = ForebodyRatio / (0.49 * ForebodyRatio + 0.51)

            Dim segment_top_dia As Single = TopDIB * ForebodyRatiolot

            ' Only the first step whose diameter falls below the board top adds volume, using the
            ' accumulated step count as its length. The routine then logs the step and stops;
            ' steps still at or above the top add nothing.
            If segment_top_dia < MinBDFTTop Then
                If segment_top_dia < 8.0 Then
                    thislogbft3 = (-0.083714 + (0.018569 * segment_top_dia) + (0.059009 * segment_top_dia ^ 2) + (-0.003894 * segment_top_dia ^ 3)) * LogLength
                    CalcBDFTVolume = CalcBDFTVolume + thislogbft3
                ElseIf segment_top_dia >= 8.0 Then
                    forebodybdft = (-0.26875 - (0.12375 * segment_top_dia) + (0.049375 * (segment_top_dia ^ 2))) * LogLength
                    CalcBDFTVolume = CalcBDFTVolume + forebodybdft
                End If
                ' Diagnostic line: step number, diameter, length, both log volumes, running total,
                ' forebody height and remaining height.
                report.WriteLine("Top Seg" & forebodysegments & Space(15) & segment_top_dia & Space(5) & LogLength & Space(5) & thislogbft3 & Space(5) & forebodybdft & Space(5) & CalcBDFTVolume & Space(5) & ForebodyHt & Space(5) & thissegtop)

                newtopdia = newtopdia + (forebodysegments * repeater)
                Exit For
            End If
        Next


    End Sub

    '*******************************************************************
    ' Volume Equation 605214
    ' Volume Equation 605207
    ' Volume Equation 605832
    Private Sub VolEq_Johnson(ByVal ispc As Integer, _
                                    ByVal dbh As Single, _
                                    ByVal ht As Single, _
                                    ByVal formclass As Single, _
                                    ByVal LogLength As Single, _
                                    ByVal MinCUFTDBH As Single, _
                                    ByVal MinCUFTTop As Single, _
                                    ByVal strVolEq As String, _
                                    ByRef CalcCUFTVolume As Single, _
                                    ByRef Calcerror As Boolean)

        ' VolEq_Johnson: cubic volume is a butt-section volume plus, for trees taller than 17 ft
        ' with a butt diameter of at least 4 in, an upper-stem volume. The upper part is a
        ' cylinder over height − 17 corrected by taper and log-ratio terms.
        Dim top_cuft As Single
        Dim bottom_volume As Single
        Dim logratio As Single
        Dim taperratio As Single
        Dim diaratio As Single
        Dim total_cuft As Single
        Dim orgFormclass = formclass

        ' define needed variables
        CalcCUFTVolume = 0.0

        Dim bottomdiameter As Single
        bottomdiameter = 0.0

        ' A zero form class defaults to 0.72, and the butt diameter is capped at DBH as in the
        ' board-foot routine.
        If formclass = 0 Then formclass = 0.72
        bottomdiameter = dbh * formclass
        If bottomdiameter > dbh Then bottomdiameter = dbh

        Dim topcorrection As Single
        CalcCUFTVolume = 0.0

        ' Below the cubic minimum DBH the volume stays 0.
        If dbh < MinCUFTDBH Then
            CalcCUFTVolume = 0.0
        Else
            ' Trees under 6 in scale linearly from DBH 4. DBH 5 with form class 0.72 gives 1 × 0.5
            ' × (−4.683 + 13.512 − 6.314) ≈ 1.26; DBH below 4 turns negative, and the caller
            ' clamps negatives to 0.
            If dbh < 6 Then
                bottom_volume = (dbh - 4.0) * 0.5 * (-4.68329 + 18.7668 * formclass - 12.18 * formclass ^ 2)
            Else
                ' Example: DBH 20 and form class 0.78 (butt 15.6) gives 8.436 − 52.16 + 28.10 +
                ' 48.79 − 7.41 ≈ 25.76.
                bottom_volume = 8.436 - 2.608 * dbh + 0.070242 * dbh ^ 2 + 3.1278 * bottomdiameter - 12.18 * formclass ^ 2
            End If
            ' A butt diameter under 4 makes the log of the taper ratio and the 4-in top terms
            ' meaningless, and height 17 or less leaves no upper section, so only the butt volume
            ' counts.
            If bottomdiameter < 4.0 Or ht <= 17 Then
                CalcCUFTVolume = bottom_volume
            Else
                ' Continuing with height 80: the cylinder term is 63 × 243.36 × 0.022716 ≈ 348.3,
                ' and the bracketed correction is about 0.107. That adds ≈ 37.4 for a total of ≈
                ' 63.2 cubic feet.
                total_cuft = (ht - 17.0) * bottomdiameter ^ 2 * 0.022716
                diaratio = (bottomdiameter - 4.0) / (bottomdiameter - 1.96)
                taperratio = (bottomdiameter - 1.96) ^ 2 / bottomdiameter ^ 2
                logratio = Math.Log(taperratio)
                topcorrection = 0.51 * (bottomdiameter - 4.0) / bottomdiameter
                top_cuft = total_cuft * (diaratio - 1.401656 - 1.040816 * logratio + topcorrection)

                'full calc volumes
                CalcCUFTVolume = bottom_volume + top_cuft
            End If
        End If
    End Sub

    ''' <summary>
    ''' VolEq_Kemps uses linear functions of DBH²·height with separate coefficients below and above
    ''' DBH 21; the minimums and species are not used.
    ''' </summary>
    Private Sub VolEq_Kemps(ByVal ispc As Integer, _
                            ByVal dbh As Single, _
                            ByVal ht As Single, _
                            ByVal MinDBH As Single, _
                            ByVal MinTop As Single, _
                            ByVal strVolEq As String, _
                            ByRef CalcCUFTVolume As Single, _
                            ByRef CalcBDFTVolume As Single, _
                            ByRef Calcerror As Boolean)

        ' Example: DBH 10 and height 50 give 0.204 × 5000 / 100 − 0.749 ≈ 9.45 cubic feet. At DBH
        ' 21 and above, the second line applies.
        CalcCUFTVolume = 0
        If dbh < 21 Then
            CalcCUFTVolume = (0.204 * ((dbh ^ 2) * ht)) / 100 - 0.749
        ElseIf dbh >= 21 Then
            CalcCUFTVolume = (0.194 * ((dbh ^ 2) * ht)) / 100 + 4.285
        End If

        If dbh < 21 Then
            CalcBDFTVolume = (1.046 * ((dbh ^ 2) * ht)) / 100 - 15.966
        ElseIf dbh >= 21 Then
            CalcBDFTVolume = (1.14 * ((dbh ^ 2) * ht)) / 100 - 46.735
        End If


    End Sub

    ''' <summary>
    ''' VolEq_Woodlands379: cubic volume from IB = DBH²·height / 1000, quadratic below IB 5 and B0 +
    ''' B1·IB − B2/IB from IB 5 upward. Coefficients are chosen by species group and, for two
    ''' groups, by single or multiple stems. No minimum-DBH test is applied here.
    ''' </summary>
    Private Sub VolEq_Woodlands379(ByVal ispc As Integer, _
                                ByVal dbh As Single, _
                                ByVal ht As Single, _
                                ByVal iStemCount As Integer, _
                                ByVal MinDBH As Single, _
                                ByVal MinTop As Single, _
                                ByVal strVolEq As String, _
                                ByRef CalcCUFTVolume As Single, _
                                ByRef CalcError As Boolean)

        CalcCUFTVolume = 0
        Dim B0 As Double
        Dim B1 As Double
        Dim B2 As Double
        ' Example: DBH 12 and height 20 give IB = 2.88. Species 106 then gets −0.073 + 2.1608 ×
        ' 2.88 + 0.0804 × 8.29 ≈ 6.82 cubic feet.
        Dim IB As Double = dbh * dbh * ht / 1000

        Select Case ispc

            Case 106 'Western Redcedar
                If IB < 5.0 Then
                    B0 = -0.073
                    B1 = 2.1608
                    B2 = 0.0804
                    CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                Else
                    B0 = 5.961
                    B1 = 2.1608
                    B2 = 20.112
                    CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                End If

            ' These species choose multi-stem coefficients when iStemCount exceeds 1; the caller
            ' maps missing or invalid counts to 1, the single-stem set.
            Case 63, 65, 66, 69

                If iStemCount > 1 Then
                    If IB < 5.0 Then
                        B0 = -0.169
                        B1 = 1.9246
                        B2 = 0.053
                        CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                    Else
                        B0 = 3.805
                        B1 = 1.9246
                        B2 = 13.249
                        CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                    End If
                Else
                    If IB < 5.0 Then
                        B0 = -0.002
                        B1 = 1.7385
                        B2 = 0.181
                        CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                    Else
                        B0 = 13.5725
                        B1 = 1.7385
                        B2 = 45.246
                        CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                    End If
                End If

            Case 803, 810, 814, 842, 843
                If iStemCount > 1 Then
                    If IB < 5.0 Then
                        B0 = -0.181
                        B1 = 2.1917
                        B2 = 0.0208
                        CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                    Else
                        B0 = -1.742
                        B1 = 2.1917
                        B2 = 5.205
                        CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                    End If
                Else
                    If IB < 5.0 Then
                        B0 = -0.02
                        B1 = 2.1896
                        B2 = 0.127
                        CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                    Else
                        B0 = 9.502
                        B1 = 2.1896
                        B2 = 31.74
                        CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                    End If
                End If

            ' Species outside the listed groups flag an error and keep 0 volume.
            Case Else
                CalcError = True

        End Select


    End Sub

    ''' <summary>
    ''' VolEq_Woodlands363: same two-piece form as Woodlands379, with the break at IB ≤ 5 instead of
    ''' &lt; 5 and no stem-count split.
    ''' </summary>
    Private Sub VolEq_Woodlands363(ByVal ispc As Integer, _
                                ByVal dbh As Single, _
                                ByVal ht As Single, _
                                ByVal iStemCount As Integer, _
                                ByVal MinDBH As Single, _
                                ByVal MinTop As Single, _
                                ByVal strVolEq As String, _
                                ByRef CalcCUFTVolume As Single, _
                                ByRef Calcerror As Boolean)

        Dim B0 As Double
        Dim B1 As Double
        Dim B2 As Double
        Dim IB As Double = (dbh ^ 2) * ht / 1000.0
        CalcCUFTVolume = 0

        ' Uses a fixed 5-in diameter floor instead of the MinDBH argument; smaller trees keep 0.
        If dbh < 5.0 Then Exit Sub
        Select Case ispc

            Case 106 'Western Redcedar
                If IB <= 5.0 Then
                    B0 = -0.07
                    B1 = 2.51
                    B2 = 0.098
                    CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                Else
                    B0 = 7.29
                    B1 = 2.51
                    B2 = 24.53
                    CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                End If
            ' The range covers codes 60 through 69 inclusive.
            Case 60 To 69 'Spruce-Fir/Lodgepole Pine
                If IB <= 5.0 Then
                    B0 = -0.05
                    B1 = 2.48
                    B2 = 0.057
                    CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                Else
                    B0 = 4.24
                    B1 = 2.48
                    B2 = 14.29
                    CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                End If

            Case Else

                Calcerror = True
        End Select

    End Sub

    Private Sub VolEq_Woodlands339(ByVal ispc As Integer, _
                                ByVal dbh As Single, _
                                ByVal ht As Single, _
                                ByVal iStemCount As Integer, _
                                ByVal MinDBH As Single, _
                                ByVal MinTop As Single, _
                                ByVal strVolEq As String, _
                                ByRef CalcCUFTVolume As Single, _
                                ByRef Calcerror As Boolean)

        Calcerror = True

    End Sub
    ''' <summary>
    ''' VolEq_Woodlands391: two-piece IB equations whose breakpoint depends on species group and
    ''' stem count. Trees below MinDBH keep 0.
    ''' </summary>
    Private Sub VolEq_Woodlands391(ByVal ispc As Integer, _
                                ByVal dbh As Single, _
                                ByVal ht As Single, _
                                ByVal iStemCount As Integer, _
                                ByVal MinDBH As Single, _
                                ByVal MinTop As Single, _
                                ByVal strVolEq As String, _
                                ByRef CalcCUFTVolume As Single, _
                                ByRef CalcError As Boolean)

        Dim B0 As Double
        Dim B1 As Double
        Dim B2 As Double
        Dim IB As Double = (dbh ^ 2) * ht / 1000.0

        CalcCUFTVolume = 0

        If dbh < MinDBH Then Exit Sub

        Select Case ispc

            ' For species 106 both stem-count branches use identical coefficients, so stem count
            ' does not change the result.
            Case 106 'Western Redcedar
                If iStemCount > 1 Then
                    If IB <= 3.0 Then
                        B0 = -0.06
                        B1 = 2.5139
                        B2 = 0.1466
                        CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                    Else
                        B0 = 3.898
                        B1 = 2.5139
                        B2 = 7.917
                        CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                    End If
                Else
                    If IB <= 3.0 Then
                        B0 = -0.06
                        B1 = 2.5139
                        B2 = 0.1466
                        CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                    Else
                        B0 = 3.898
                        B1 = 2.5139
                        B2 = 7.917
                        CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                    End If

                End If
            Case 60 To 69 'Spruce-Fir/Lodgepole Pine
                If iStemCount > 1 Then
                    If IB <= 6.0 Then
                        B0 = -0.129
                        B1 = 2.0255
                        B2 = 0.1011
                        CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                    Else
                        B0 = 10.786
                        B1 = 2.0255
                        B2 = 43.663
                        CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                    End If
                Else
                    If IB <= 6.0 Then
                        B0 = -0.032
                        B1 = 2.1076
                        B2 = 0.1454
                        CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                    Else
                        B0 = 15.675
                        B1 = 2.1076
                        B2 = 62.827
                        CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                    End If

                End If
            Case 755
                If iStemCount > 1 Then
                    If IB <= 2.0 Then
                        B0 = 0.02
                        B1 = 1.8972
                        B2 = 0.5756
                        CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                    Else
                        B0 = 6.927
                        B1 = 1.8972
                        B2 = 9.21
                        CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                    End If
                Else
                    If IB <= 2.0 Then
                        B0 = -0.043
                        B1 = 2.3378
                        B2 = 0.8024
                        CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                    Else
                        B0 = 9.586
                        B1 = 2.3378
                        B2 = 12.839
                        CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                    End If

                End If
            ' Any code from 800 to 899 matches. Multi-stem trees switch formulas at IB 4,
            ' single-stem trees at IB 2.
            Case 800 To 899
                If iStemCount > 1 Then
                    If IB <= 4.0 Then
                        B0 = -0.028
                        B1 = 1.9545
                        B2 = 0.14
                        CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                    Else
                        B0 = 6.691
                        B1 = 1.9545
                        B2 = 17.918
                        CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                    End If
                Else
                    If IB <= 2.0 Then
                        B0 = -0.068
                        B1 = 2.4048
                        B2 = 0.1383
                        CalcCUFTVolume = B0 + (B1 * IB) + (B2 * (IB ^ 2))
                    Else
                        B0 = 6.571
                        B1 = 2.4048
                        B2 = 17.704
                        CalcCUFTVolume = B0 + (B1 * IB) - (B2 / IB)
                    End If

                End If
            Case Else

                CalcError = True

        End Select

    End Sub

    ''' <summary>
    ''' VolEq_Woodlands471: a quadratic in IB up to a species breakpoint ibcrit, then a branch whose
    ''' b2 term tends to 3·ibcrit² as IB grows.
    ''' </summary>
    Private Sub VolEq_Woodlands471(ByVal ispc As Integer, _
                            ByVal dbh As Single, _
                            ByVal ht As Single, _
                            ByVal iStemCount As Integer, _
                            ByVal MinDBH As Single, _
                            ByVal MinTop As Single, _
                            ByVal strVolEq As String, _
                            ByRef CalcCUFTVolume As Single, _
                            ByRef Calcerror As Boolean)

        Dim b0 As Double
        Dim b1 As Double
        Dim b2 As Double
        Dim ib As Double = (dbh ^ 2) * ht / 1000.0
        CalcCUFTVolume = 0.0

        If dbh < MinDBH Then Exit Sub

        Dim ibcrit As Single

        Select Case ispc

            Case 106
                b0 = -0.1231
                b1 = 2.0741
                b2 = 0.1831
                ibcrit = 3.5503
                ' The two branches meet smoothly: at IB = ibcrit the second gives b2·(3c² − 2c²) =
                ' b2·c², and its slope 2·b2·c³/IB² also equals 2·b2·c there.
                If ib <= ibcrit Then
                    CalcCUFTVolume = b0 + (b1 * ib) + (b2 * ib ^ 2)
                Else
                    CalcCUFTVolume = b0 + (b1 * ib) + (b2 * (3.0 * ibcrit ^ 2 - 2.0 * ibcrit ^ 3 / ib))
                End If
            Case 63, 66
                b0 = -0.0601
                b1 = 1.3846
                b2 = 0.1566
                ibcrit = 5.2101
                If ib <= ibcrit Then
                    CalcCUFTVolume = b0 + (b1 * ib) + (b2 * ib ^ 2)
                Else
                    CalcCUFTVolume = b0 + (b1 * ib) + (b2 * (3.0 * ibcrit ^ 2 - 2.0 * ibcrit ^ 3 / ib))
                End If
            Case 65, 69
                b0 = -0.1063
                b1 = 1.4373
                b2 = 0.1324
                ibcrit = 4.0243
                If ib <= ibcrit Then
                    CalcCUFTVolume = b0 + (b1 * ib) + (b2 * ib ^ 2)
                Else
                    CalcCUFTVolume = b0 + (b1 * ib) + (b2 * (3.0 * ibcrit ^ 2 - 2.0 * ibcrit ^ 3 / ib))
                End If
            Case Else
                Calcerror = True
        End Select

    End Sub

    ''' <summary>
    ''' VolEq_Hardwoods: cubic volume is the cube of a linear function of the cube root of
    ''' DBH²·height, with a bonus term ab for single-stem or small trees.
    ''' </summary>
    Private Sub VolEq_Hardwoods(ByVal ispc As Integer, _
                                ByVal dbh As Single, _
                                ByVal ht As Single, _
                                ByVal iStemcount As Integer, _
                                ByVal MinDBH As Single, _
                                ByVal MinTop As Single, _
                                ByVal strVolEq As String, _
                                ByRef CalcCUFTVolume As Single, _
                                ByRef Calcerror As Boolean)


        '*  Volume Equation:  "SWHardwoods"
        Dim ab As Single

        ' DBH from 3 to 5 takes ab = 1 before the stem count is checked, so multi-stem trees in
        ' that range get the single-stem term when MinDBH allows them.
        If dbh >= 3.0 And dbh <= 5.0 Then
            ab = 1.0
        ElseIf dbh >= MinDBH Then
            If iStemcount = 1 Then ab = 1.0
            If iStemcount > 1 Then ab = 0.0
        End If


        ' Below MinDBH, CalcCUFTVolume is never assigned and keeps the caller's zero.
        If dbh >= MinDBH Then
            Dim BV As Single = dbh ^ 2 * ht
            ' Example: DBH 10, height 20, single stem gives BV 2000 with cube root ≈ 12.60, so
            ' (−0.29013 + 1.5889 + 0.14489)³ ≈ 1.444³ ≈ 3.01 cubic feet.
            CalcCUFTVolume = (-0.29013 + 0.126114 * (BV ^ 0.333333) + 0.14489 * ab) ^ 3
        End If

    End Sub

    ''' <summary>
    ''' Voleq_Honer: cubic and board-foot volume from one form factor, DBH² / (c0 + c1/height). That
    ''' factor is scaled by a quadratic in a top-diameter ratio; the cubic quadratic uses
    ''' per-species coefficients, and the board-foot one uses the shared rx set.
    ''' </summary>
    Private Sub Voleq_Honer(ByVal ispc As Integer, _
                            ByVal dbh As Single, _
                            ByVal ht As Single, _
                            ByVal MinCUFTDBH As Single, _
                            ByVal MinCUFTTop As Single, _
                            ByVal MinBDFTDBH As Single, _
                            ByVal MinBDFTTop As Single, _
                            ByVal strVolEq As String, _
                            ByRef CalcCUFTVolume As Single, _
                            ByRef CalcBDFTVolume As Single, _
                            ByRef Calcerror As Boolean)

        '****************************************************************
        '* Honer individual tree cubic and board foot equations
        '****************************************************************

        Dim ispcsub As Integer
        Dim dbhx As Single
        Dim topd As Single
        Dim smallend As Single
        Dim htx As Single
        Dim cubicsoftwood(4) As Single
        dbhx = dbh
        htx = ht
        Dim SFBoard As Single
        Dim SFCubic As Single
        Dim formfactor As Single
        Dim bdvol As Single
        Dim vol As Single

        '*  Cubic foot coefficients by species subscript.
        Dim xx(,) As Single = {
            {2.139, 2.139, 1.44, 1.588, 1.226, 0.897, 0.71, 0.691, 4.167, 1.112, 1.046, 1.046, 1.046, 1.046, 1.046, 1.449, 2.222, 2.222, 0.959, 0.033, 0.033, -0.312, -0.312, -0.312, 0.033, 1.512, 0.948, 1.046, 1.046},
            {301.634, 301.634, 342.175, 333.364, 315.832, 348.53, 355.623, 363.676, 244.906, 350.092, 383.972, 383.972, 383.972, 383.972, 383.972, 344.754, 300.373, 300.373, 334.829, 393.336, 393.336, 436.683, 436.683, 436.683, 393.336, 336.972, 401.456, 383.972, 383.972},
            {0.9352, 0.9352, 0.9611, 0.9644, 0.9644, 0.9635, 0.9672, 0.9735, 0.9645, 0.9645, 0.9057, 0.9057, 0.9057, 0.9057, 0.9057, 0.8778, 0.9087, 0.9087, 0.9057, 0.9057, 0.9057, 0.9354, 0.9354, 0.9354, 0.9057, 0.9057, 0.9057, 0.9057, 0.9057},
            {-0.0395, -0.0395, -0.2456, -0.0995, -0.0995, -0.15, -0.0393, -0.2346, -0.1616, -0.1616, -0.0708, -0.0708, -0.0708, -0.0708, -0.0708, -0.2417, -0.3049, -0.3049, -0.0708, -0.0708, -0.0708, 0.0957, 0.0957, 0.0957, -0.0708, -0.0708, -0.0708, -0.0708, -0.0708},
            {-0.8147, -0.8147, -0.6801, -0.7658, -0.7658, -0.8081, -1.0523, -0.7378, -0.7945, -0.7945, -0.8375, -0.8375, -0.8375, -0.8375, -0.8375, -0.5247, -0.5107, -0.5107, -0.8375, -0.8375, -0.8375, -1.1613, -1.1613, -1.1613, -0.8375, -0.8375, -0.8375, -0.8375, -0.8375}
        }
        ' Board-foot quadratic coefficients shared by all species, paired with the species' c0 and
        ' c1 form-factor terms.
        Dim rx() As Single = {5.4332, -1.6281, -4.471}   '*  board foot coefficients
        ' g adds a small height correction to the top ratio: (top / DBH)² × (1 + 0.5 / height).
        Dim g As Single = 0.5

        '* Translate inventory species code to species subscript ispcsub.
        Dim spc As String = "xxxx"
        ' Maps the inventory code to a column of xx; any code not listed uses column 15.
        Select Case ispc

            Case 12
                ispcsub = 1
                spc = "BFir"

            Case 89 To 100
                ispcsub = 2
                spc = "Spr"

            Case 105
                ispcsub = 3
                spc = "Spr"

            Case 129
                ispcsub = 4
                spc = "WP"

            Case 241
                ispcsub = 5
                spc = "Cedr"

            Case 261
                ispcsub = 6
                spc = "HEM"

            Case 316
                ispcsub = 7
                spc = "RED"

            Case 319
                spc = "MAP"

            Case 371
                ispcsub = 8
                spc = "YB"

            Case 375
                ispcsub = 9
                spc = "WB"

            Case 531
                ispcsub = 10
                spc = "BEE"

            Case 540 To 545
                ispcsub = 12
                spc = "ASH"

            Case 740 To 747
                ispcsub = 13
                spc = "POP"

            Case 762
                ispcsub = 14
                spc = "ASH"

            Case 751, 990, 999
                ispcsub = 16
                spc = "MISC"

            Case Else
                ispcsub = 15
                spc = "MISC"

        End Select

        '  assign coefficients to array by species
        cubicsoftwood(0) = xx(0, ispcsub)
        ' Row k of xx supplies coefficient k, so all five coefficients for the species come from
        ' the same column.
        cubicsoftwood(1) = xx(1, ispcsub)
        cubicsoftwood(2) = xx(2, ispcsub)
        cubicsoftwood(3) = xx(3, ispcsub)
        cubicsoftwood(4) = xx(4, ispcsub)

        topd = MinCUFTTop
        ' Example: species 12 (column 1), DBH 10, height 60, top 4 give form factor 100 / 7.166 ≈
        ' 13.95 and ratio 0.16 × 1.0083 ≈ 0.1613. Cubic is then 13.95 × (0.9352 − 0.0064 − 0.0212)
        ' ≈ 12.67.
        If htx > 0 Then      'cubic equation 
            formfactor = dbhx ^ 2 / (cubicsoftwood(0) + (cubicsoftwood(1) / htx))
            SFCubic = (topd / dbhx) ^ 2 * (1 + (g / htx))
            vol = formfactor * (cubicsoftwood(2) + cubicsoftwood(3) * SFCubic + cubicsoftwood(4) * SFCubic ^ 2)
        Else
            vol = 0
        End If
        CalcCUFTVolume = CSng(Math.Round(CDbl(vol), 2))

        smallend = MinBDFTTop
        ' Board feet needs DBH strictly above the board minimum, plus a positive height and top;
        ' otherwise it is 0. Both results are rounded to two decimals.
        If dbhx > MinBDFTDBH Then
            If htx > 0 And smallend > 0 Then
                formfactor = dbhx ^ 2 / (cubicsoftwood(0) + (cubicsoftwood(1) / htx))
                SFBoard = (smallend / dbhx) ^ 2 * (1 + (g / htx))
                bdvol = formfactor * (rx(0) + rx(1) * SFBoard + rx(2) * SFBoard ^ 2)
            Else
                bdvol = 0
            End If
        Else
            bdvol = 0
        End If
        CalcBDFTVolume = CSng(Math.Round(CDbl(bdvol), 2))

    End Sub

    ''' <summary>
    ''' VolEq_NationalLib: fills the VOLUMELIBRARY argument list from the module parameters, the
    ''' tree's diameters and height, and the two merchantable tops. It then reads cubic and board
    ''' volume from the output array and flags an error when the library returns a nonzero error
    ''' code.
    ''' </summary>
    Private Sub VolEq_NationalLib(controller As IModuleController, _
                                  ByVal ispc As Integer, _
                                  ByVal strProduct As String, _
                                  ByVal dbhob As Single, _
                                  ByVal drcob As Single, _
                                  ByVal HTTot As Single, _
                                  ByVal MinTopCuft As Single, _
                                  ByVal MinTopBdft As Single, _
                                  ByVal CalcFormClass As Double, _
                                  ByVal VolEq As String, _
                                  ByVal strDoVol As String, _
                                  ByRef CalcCUFTVolume As Single, _
                                  ByRef CalcBDFTVolume As Single, _
                                  ByRef report As VALSAVIKTextReport, _
                                  ByRef Calcerror As Boolean)

        ' The module fields are copied into locals so the ByRef arguments point at locals rather
        ' than module fields, except FCLASS, which is passed directly.
        Dim Iavgz1 As Single = AVGZ1
        Dim Iavgz2 As Single = AVGZ2
        Dim Iba As Integer = BA
        Dim Ibfpflg As Integer = BFPFLG
        Dim Ibtr As Single = BTR
        Dim Icdpflg As Integer = CDPFLG
        Dim Iconspec As String = CONSPEC
        Dim Icupflg As Integer = CUPFLG
        Dim Icutflg As Integer = CUTFLG
        Dim Idbtbh As Single = DBTBH
        Dim Ifclass As Integer = FCLASS
        Dim Iforst As String = FORST
        Dim Ihtlog As Integer = HTLOG
        Dim Ihtref As Integer = HTREF
        Dim Ihttfll As Integer = HTTFLL
        Dim Ihttype As String = HTTYPE
        Dim Ilive As String = LIVE
        Dim Imtopp As Single = MTOPP
        Dim Imtops As Single = MTOPS
        Dim Iregn As String = REGN
        Dim Ictype As String = sCTYPE
        Dim Isi As Integer = SI
        Dim Ispflg As Integer = SPFLG
        Dim Istump As Single = STUMP
        Dim Iupsd1 As Single = UPSD1
        Dim Iupsd2 As Single = UPSD2
        Dim Iupsht1 As Single = UPSHT1
        Dim Iupsht2 As Single = UPSHT2
        Dim Icussflg As Integer = CUSFLG
        Dim Icdsflg As Integer = CDSFLG

        ' String lengths for the native call. Len of an unassigned string is 0. The product length
        ' comes from strProduct, the value actually passed.
        Dim Irconspec As Integer = Len(CONSPEC)
        Dim Irctype As Integer = Len(sCTYPE)
        Dim Irforst As Integer = Len(FORST)
        Dim Irhttype As Integer = Len(HTTYPE)
        Dim Irlive As Integer = Len(LIVE)
        Dim Irprod As Integer = Len(strProduct)
        Dim Irvoleq As Integer = Len(VolEq)

        ' Fixed sizes passed in the library's I3, I7, I15, I20 and I21 positions. They must stay
        ' consistent with the array sizes declared below.
        Dim Maxlogs As Integer = 11
        Dim Maxpcfplgfps As Integer = 15
        Dim Nspcsizes As Integer = 20
        Dim Vol_R_dim As Integer = 21
        Dim Maxsitesp As Integer = 3
        Dim Maxpcts As Integer = 7

        ' Output arrays are passed by their first element, and Baa is bound to the library's VOL
        ' argument.
        Dim Pcint1(2, 20) As Single
        Dim Pctcord(19) As Single
        Dim Pcti2s(19, 6) As Single
        Dim Volume(20) As Single
        Dim Baa(14) As Single

        Dim Spklnft As Single = 0.0
        Dim Spklndia As Single = 0.0
        Dim iRegion As Integer = 0
        Dim Itlogs As Integer = 0
        Dim Ierrflag As Integer = 0


        Dim i As Integer

        For i = 0 To 14
            Baa(i) = 0.0
        Next

        HTLOG = 0

        '***********************************************************************
        'find region number for tree

        If IsNumeric(REGN) Then
            ' The region is stored as text; a non-numeric or empty value is passed as region 0.
            iRegion = CInt(REGN)
        Else
            iRegion = 0
        End If


        ' A positive form class is rounded to an integer and replaces the module FCLASS; otherwise
        ' the loaded species value is kept.
        If CalcFormClass > 0.0 Then
            FCLASS = CInt(CalcFormClass)
        Else
            FCLASS = Ifclass
        End If

        ' The literal zeros fill the HT1PRD and HT2PRD positions.
        VOLUMELIBRARY(iRegion, Iforst, Irforst, VolEq, Irvoleq, MinTopCuft, MinTopBdft, Istump, dbhob, drcob, Ihttype, Irhttype, HTTot, Ihtlog, 0, 0, Iupsht1, Iupsht2, Iupsd1, Iupsd2, Ihtref, Iavgz1, Iavgz2, FCLASS, Idbtbh, Ibtr, Maxsitesp, Maxpcts, Maxpcfplgfps, Nspcsizes, Vol_R_dim, Baa(0), Pcti2s(0, 0), Pcint1(0, 0), Pctcord(0), Volume(0), _
                      Itlogs, Spklnft, Spklndia, Icutflg, Ibfpflg, Icupflg, Icdpflg, Ispflg, Iconspec, Irconspec, strProduct, Irprod, Ihttfll, Ilive, Irlive, Iba, Isi, Ictype, Irctype, Ierrflag)


        '        Calc Cubic and Bdft Volume from returned arrays
        CalcCUFTVolume = Baa(3)
        ' Baa was passed as the VOL output; index 3 is taken as cubic volume and index 1 as board
        ' feet. Both are returned even when the library reports an error.
        CalcBDFTVolume = Baa(1)

        ' Only the report receives the error code. CalcError then makes TreeVol_Main show its
        ' message box.
        If Ierrflag <> 0 Then
            report.WriteLine("There was an error processing your data.  The error code is " & Ierrflag & " DBH=" & dbhob.ToString & " Ht " & HTTot.ToString)
            Calcerror = True
        End If

    End Sub

    '*****************************************
    'This sub is to get NationVolumeParameters
    '*****************************************
    Public Sub GetNatVolParameters(cn As OleDbConnection, _
                                            controller As IModuleController, _
                                            ByVal ispc As Integer)
        ' Each column is aliased to the name of the module field it fills, so the reads below use
        ' the same names as the fields.
        Dim sql As String = "SELECT SpeciesNationalVolumeParms.Region as REGN, " & _
        "        SpeciesNationalVolumeParms.Forest as FORST, " & _
        "        SpeciesNationalVolumeParms.MerchDBHPrimary, " & _
        "        SpeciesNationalVolumeParms.MerchDBHSecondary, " & _
        "        SpeciesNationalVolumeParms.HeightMinTopDOBPrimary as UPSHT1, " & _
        "        SpeciesNationalVolumeParms.HeightMinTopDOBSecondary as UPSHT2, " & _
        "        SpeciesNationalVolumeParms.HeightType as HTTYPE, " & _
        "        SpeciesNationalVolumeParms.UpperStemHeight1 as HT1PRD, " & _
        "        SpeciesNationalVolumeParms.UpperStemHeight2 as HT2PRD, " & _
        "        SpeciesNationalVolumeParms.UpperStemDiameter1 as UPSD1, " & _
        "        SpeciesNationalVolumeParms.UpperStemDiameter2 as UPSD2, " & _
        "        SpeciesNationalVolumeParms.Referenceheight as HTREF, " & _
        "        SpeciesNationalVolumeParms.FlewellingAVGZ1 as AVGZ1, " & _
        "        SpeciesNationalVolumeParms.FlewellingAVGZ2 as AVGZ2, " & _
        "        SpeciesNationalVolumeParms.GirardFormClass as FCLASS, " & _
        "        SpeciesNationalVolumeParms.DBTDBH as DBTBH, " & _
        "        SpeciesNationalVolumeParms.DBTRatio as BTR, " & _
        "        SpeciesNationalVolumeParms.ContractSpecies as CONSPEC, " & _
        "        SpeciesNationalVolumeParms.HeightFirstLiveLimb as HTTFLL, " & _
        "        SpeciesNationalVolumeParms.MerchTopPrimary as MTOPP, " & _
        "        SpeciesNationalVolumeParms.MerchTopSecondary as MTOPS, " & _
        "        SpeciesNationalVolumeParms.StumpHeight as STUMP, " & _
        "       SpeciesNationalVolumeParms.TotalCUFTVolumeFlag as CUTFLG, " & _
        "        SpeciesNationalVolumeParms.BoardFootVolumeFlag as BFPFLG, " & _
        "        SpeciesNationalVolumeParms.MerchCUFTVolumeFlag as CUPFLG, " & _
        "        SpeciesNationalVolumeParms.CordwoodVolumeFlag as CDPFLG, " & _
        "        SpeciesNationalVolumeParms.MerchCUFTSecondaryFlag as CUSFLG, " & _
        "        SpeciesNationalVolumeParms.CordwoodSecondaryFlag as CDSFLG, " & _
        "        SpeciesNationalVolumeParms.SecondaryProductFlag as SPFLG, " & _
        "        SpeciesNationalVolumeParms.PROD, " & _
        "        SpeciesNationalVolumeParms.LiveFlag as LIVE, " & _
        "        SpeciesNationalVolumeParms.BasalAreaAcre as BA, " & _
        "        SpeciesNationalVolumeParms.SiteIndex as SI, " & _
        "        SpeciesNationalVolumeParms.sCTYPE as sCTYPE" & _
        "        FROM SpeciesNationalVolumeParms " & _
        "        WHERE SpeciesNationalVolumeParms.SpeciesCode=?;"

        ' OleDb binds the ? placeholder by position, so the single parameter fills the SpeciesCode
        ' test.
        Using cmd_cn As OleDbCommand = cn.CreateCommand
            cmd_cn.CommandType = CommandType.Text
            cmd_cn.CommandText = sql
            cmd_cn.Parameters.AddWithValue("SpeciesCode", ispc)
            Using rdr As OleDbDataReader = cmd_cn.ExecuteReader
                ' With no matching row, every module field is set to its default, 0 or "".
                ' With several rows, the last one read wins.
                If rdr.HasRows Then
                    While rdr.Read
                        ' DBNull.Value.ToString() returns an empty string, so this test maps NULL
                        ' columns, as well as empty strings, to the field's default.
                        If Not String.IsNullOrEmpty(rdr("AVGZ1").ToString) Then
                            AVGZ1 = CSng(rdr("AVGZ1"))
                        Else
                            AVGZ1 = 0.0
                        End If

                        If Not String.IsNullOrEmpty(rdr("AVGZ2").ToString) Then
                            AVGZ2 = CSng(rdr("AVGZ2"))
                        Else
                            AVGZ2 = 0.0
                        End If

                        If Not String.IsNullOrEmpty(rdr("BA").ToString) Then
                            BA = CInt(rdr("BA"))
                        Else
                            BA = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("BFPFLG").ToString) Then
                            BFPFLG = CInt(rdr("BFPFLG"))
                        Else
                            BFPFLG = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("BTR").ToString) Then
                            BTR = CSng(rdr("BTR"))
                        Else
                            BTR = 0.0
                        End If

                        If Not String.IsNullOrEmpty(rdr("CDPFLG").ToString) Then
                            CDPFLG = CInt(rdr("CDPFLG"))
                        Else
                            CDPFLG = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("CONSPEC").ToString) Then
                            CONSPEC = CStr(rdr("CONSPEC"))
                        Else
                            CONSPEC = ""
                        End If

                        If Not String.IsNullOrEmpty(rdr("PROD").ToString) Then
                            PROD = CStr(rdr("PROD"))
                        Else
                            PROD = ""
                        End If

                        If Not String.IsNullOrEmpty(rdr("CUPFLG").ToString) Then
                            CUPFLG = CInt(rdr("CUPFLG"))
                        Else
                            CUPFLG = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("CUTFLG").ToString) Then
                            CUTFLG = CInt(rdr("CUTFLG"))
                        Else
                            CUTFLG = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("DBTBH").ToString) Then
                            DBTBH = CSng(rdr("DBTBH"))
                        Else
                            DBTBH = 0.0
                        End If

                        If Not String.IsNullOrEmpty(rdr("FCLASS").ToString) Then
                            FCLASS = CInt(rdr("FCLASS"))
                        Else
                            FCLASS = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("FORST").ToString) Then
                            FORST = CStr(rdr("FORST"))
                        Else
                            FORST = ""
                        End If

                        If Not String.IsNullOrEmpty(rdr("FCLASS").ToString) Then
                            FCLASS = CInt(rdr("FCLASS"))
                        Else
                            FCLASS = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("HTREF").ToString) Then
                            HTREF = CInt(rdr("HTREF"))
                        Else
                            HTREF = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("HTTFLL").ToString) Then
                            HTTFLL = CInt(rdr("HTTFLL"))
                        Else
                            HTTFLL = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("HTTYPE").ToString) Then
                            HTTYPE = CStr(rdr("HTTYPE"))
                        Else
                            HTTYPE = ""
                        End If

                        If Not String.IsNullOrEmpty(rdr("LIVE").ToString) Then
                            LIVE = CStr(rdr("LIVE"))
                        Else
                            LIVE = ""
                        End If

                        If Not String.IsNullOrEmpty(rdr("MTOPP").ToString) Then
                            MTOPP = CSng(rdr("MTOPP"))
                        Else
                            MTOPP = 0.0
                        End If

                        If Not String.IsNullOrEmpty(rdr("MTOPS").ToString) Then
                            MTOPS = CSng(rdr("MTOPS"))
                        Else
                            MTOPS = 0.0
                        End If

                        If Not String.IsNullOrEmpty(rdr("REGN").ToString) Then
                            REGN = CStr(rdr("REGN"))
                        Else
                            REGN = ""
                        End If

                        If Not String.IsNullOrEmpty(rdr("sCTYPE").ToString) Then
                            sCTYPE = CStr(rdr("sCTYPE"))
                        Else
                            sCTYPE = ""
                        End If

                        If Not String.IsNullOrEmpty(rdr("SI").ToString) Then
                            SI = CInt(rdr("SI"))
                        Else
                            SI = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("SPFLG").ToString) Then
                            SPFLG = CInt(rdr("SPFLG"))
                        Else
                            SPFLG = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("STUMP").ToString) Then
                            STUMP = CSng(rdr("STUMP"))
                        Else
                            STUMP = 0.0
                        End If

                        If Not String.IsNullOrEmpty(rdr("UPSD1").ToString) Then
                            UPSD1 = CSng(rdr("UPSD1"))
                        Else
                            UPSD1 = 0.0
                        End If

                        If Not String.IsNullOrEmpty(rdr("UPSD2").ToString) Then
                            UPSD2 = CSng(rdr("UPSD2"))
                        Else
                            UPSD2 = 0.0
                        End If

                        If Not String.IsNullOrEmpty(rdr("UPSHT1").ToString) Then
                            UPSHT1 = CSng(rdr("UPSHT1"))
                        Else
                            UPSHT1 = 0.0
                        End If

                        If Not String.IsNullOrEmpty(rdr("UPSHT2").ToString) Then
                            UPSHT2 = CSng(rdr("UPSHT2"))
                        Else
                            UPSHT2 = 0.0
                        End If

                        If Not String.IsNullOrEmpty(rdr("CUSFLG").ToString) Then
                            CUSFLG = CInt(rdr("CUSFLG"))
                        Else
                            CUSFLG = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("CDSFLG").ToString) Then
                            CDSFLG = CInt(rdr("CDSFLG"))
                        Else
                            CDSFLG = 0
                        End If

                        If Not String.IsNullOrEmpty(rdr("SPFLG").ToString) Then
                            SPFLG = CInt(rdr("SPFLG"))
                        Else
                            SPFLG = 0
                        End If

                    End While
                Else
                    ' No matching row resets every field, so a species without parameters never
                    ' inherits the previous species' values.
                    AVGZ1 = 0.0
                    AVGZ2 = 0.0
                    BA = 0
                    BFPFLG = 0
                    BTR = 0.0
                    CDPFLG = 0
                    CONSPEC = ""
                    PROD = ""
                    CUPFLG = 0
                    CUTFLG = 0
                    DBTBH = 0.0
                    FCLASS = 0
                    FORST = ""
                    HTREF = 0
                    HTTFLL = 0
                    HTTYPE = ""
                    LIVE = ""
                    MTOPP = 0.0
                    MTOPS = 0.0
                    REGN = ""
                    sCTYPE = ""
                    SI = 0
                    SPFLG = 0
                    STUMP = 0.0
                    UPSD1 = 0.0
                    UPSD2 = 0.0
                    UPSHT1 = 0.0
                    UPSHT2 = 0.0
                    CUSFLG = 0
                    CDSFLG = 0
                End If
            End Using
        End Using

    End Sub


    Public Sub GetNatVolParametersnew(cn As OleDbConnection, _
                                            controller As IModuleController, _
                                            ByVal ispc As Integer)
        Dim strFORST(100, 40) As String

        Dim spth As String = ""

        Dim i As Integer = 0
        Dim j As Integer = 0

        If strFORST(i, j) Is Nothing Then
            ispc = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) Is Nothing Then
            AVGZ1 = CSng(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            AVGZ2 = CSng(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            BA = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            BFPFLG = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            BTR = CSng(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            CDPFLG = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            CDSFLG = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            CONSPEC = CStr(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            CUPFLG = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            CUSFLG = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            CUTFLG = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            DBTBH = CSng(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            FCLASS = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            FCLASS = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            FORST = CStr(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            HTREF = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            HTTFLL = CInt(strFORST(i, j))
        End If
        If strFORST(i, j) IsNot Nothing Then
            HTTYPE = CStr(strFORST(i, j))
        End If


        If strFORST(i, j) IsNot Nothing Then
            LIVE = CStr(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            MTOPP = CSng(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            MTOPS = CSng(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            REGN = CStr(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            SI = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            SPFLG = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            SPFLG = CInt(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            STUMP = CSng(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            UPSD1 = CSng(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            UPSD2 = CSng(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            UPSHT1 = CSng(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            UPSHT2 = CSng(strFORST(i, j))
        End If

        If strFORST(i, j) IsNot Nothing Then
            sCTYPE = CStr(strFORST(i, j))
        End If

    End Sub


End Module
