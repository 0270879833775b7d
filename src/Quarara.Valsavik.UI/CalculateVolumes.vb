' Computes board-foot and cubic-foot volume, and for one equation family also component biomass,
' for the trees and calculated periods of the current plot as one processing step. Process walks
' the plot's tree list and looks up each species' merchantability specifications. It picks a
' volume routine by the equation name those specifications carry, then writes the results back to
' the tree and saves it once per period. The routines return volumes through ByRef arguments plus
' a shared error flag. Two read coefficients from database tables, and the national-library
' routine reads CurrentTree itself, so it must run while that tree is current.
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Core
Imports System.Data.OleDb

Public Class CalculateVolumes
  Inherits ProcessingStepBase

  Public Overrides ReadOnly Property Name As String
    Get
      Return "Calculate Tree Volume"
    End Get
  End Property

  Public Overrides ReadOnly Property Description As String
    Get
      Return "Compute Board(BDFT) and Cubic(CUFT) feet for all trees of specified plot(s)."
    End Get
  End Property

  Public Overrides ReadOnly Property ProcessIndex As Short
    Get
      Return 15
    End Get
  End Property

  ''' <summary>
  ''' The controller is later cast to IVALSAVIKController for the NC250 equation and to
  ''' VALSAVIKController for the CompVol equations to get the connection string, so a controller of
  ''' another type fails with an invalid cast when those equations are selected.
  ''' </summary>
  Public Sub New(ByVal controller As Quarara.Core.UI.IModuleController, ByVal processor As IProcessor)
    MyBase.New(controller, processor)
  End Sub

  Public Overrides Sub Process()
    MyBase.Process()
    ' The item count is the plot's tree count; progress advances once per tree through
    ' IncrementProcessedItemCount, not once per period.
    SetItemCount(CurrentPlot.PlotTrees.Count)
    OnStepProcessing()

    ' These working values are declared once for the whole step and are overwritten for each tree
    ' or period before they are used.
    Dim trLocalDBH As Single
    Dim trHt As Single
    Dim trMerchHeight As Single
    Dim trDia As Single
    Dim trFormClass As Single
    Dim trAge As Short
    Dim trStemCount As Integer

    Dim trBDFTMinDBH As Single
    Dim trCUFTMinDBH As Single
    Dim trBDFTMinTop As Single
    Dim trCUFTMinTop As Single

    Dim trMerchLogLength As Single

    Dim MinMerchTopDIBPrimary As Single
    Dim MinMerchTopDIBSecondary As Single

    Dim VolEqused As String

    ' The error flag is shared by every routine call; the routines only ever set it to True, and
    ' it is cleared after each period's message so one failure is not reported again for later
    ' periods or trees.
    Dim ErrorCode As Boolean = False

    ' With no trees the step reports the plot and returns before opening the tree list, so the
    ' detail-clearing calls at the end are not made.
    If ItemCount = Constants.ZERO Then
      OnStepProcessing(String.Format("{0}Plot {1}: No Trees", Space(3), CurrentPlot.PlotNumber.ToString()))
      Exit Sub
    End If

    ' The list is disposed when the loop ends; NextItem is read once to prime the loop and again
    ' after each tree, and a Nothing result ends it.
    Using TreeList As IProcessList = Processor.GetTreeListForPlot(CurrentPlot)
      SetCurrentTree(TreeList.NextItem)
      Do While Not CurrentTree Is Nothing
        ' Cancellation is checked before each tree and before each period; periods already saved
        ' stay saved, and a partly processed tree is still counted before the loop exits at the
        ' next tree.
        If Processor.ProcessingCanceled Then
          Exit Do
        End If
        OnStepProcessing("Tree")
        ' The arrays are sized to hold indexes 0 to 14 for the national-library volumes and 0 to 7
        ' for biomass; they are allocated per tree and filled only on the NatVolEq path.
        Dim trBiomassVolume(15) As Single
        Dim trBiomass(8) As Single
        Dim trBdFtVol As Single = Constants.ZERO
        Dim trCuFtTotVol As Single = Constants.ZERO
        Dim VolEq As String = ""
        ' All equation choices, minimum diameters, minimum tops and the log length for this tree
        ' come from the species specifications fetched here once per tree.
        Dim currentSmcs As ISpeciesMerchSpecs = Processor.GetSpeciesMerchantabilitySpecifications(CurrentTree.SpeciesCode)

        VolEq = currentSmcs.Volume_Equation
        trBDFTMinDBH = currentSmcs.BDFT_Min_DBH
        trCUFTMinDBH = currentSmcs.CUFT_Min_DBH
        trBDFTMinTop = currentSmcs.BDFT_Top_DOB
        trCUFTMinTop = currentSmcs.CUFT_Top_DOB
        Dim trMinLogLength As Single = currentSmcs.Log_Length

        ' Each calculated period is processed independently with its own diameter, heights and
        ' tops, and ends with its own Save.
        For Each Period As Integer In CurrentTree.CalculatedPeriods.Keys
          If Processor.ProcessingCanceled Then
            Exit For
          End If
          ' Both diameters are reset so a species that is neither timber nor woodland keeps zero
          ' and takes the zero-volume branch without an error message.
          trLocalDBH = 0
          trDia = 0

          ' Timber species get the period DBH in trLocalDBH and woodland species in trDia; the two
          ' checks are independent, so a species reported as both fills both.
          If CurrentTree.IsTimberSpecies(currentSmcs) Then
            trLocalDBH = CurrentTree.GetCalculatedDBHForPeriod(Period)
          End If
          If CurrentTree.IsWoodlandSpecies(currentSmcs) Then
            trDia = CurrentTree.GetCalculatedDBHForPeriod(Period)
          End If
          trAge = CurrentTree.GetMeasuredTreeAgeForPeriod(Period)
          trStemCount = CurrentTree.GetMeasuredStemCountForPeriod(Period)
          trHt = CurrentTree.GetCalculatedTotalHeightForPeriod(Period)
          ' The board-foot merchantable height is kept in trMerchLogLength and the cubic-foot one
          ' in trMerchHeight; NC250 passes each as the height for its matching volume type, and
          ' the national-library routine uses them as the primary top heights of its two runs.
          trMerchLogLength = CurrentTree.GetCalculatedBDFTHeightForPeriod(Period)
          trMerchHeight = CurrentTree.GetCalculatedCUFTHeightForPeriod(Period)
          MinMerchTopDIBPrimary = CurrentTree.GetCalculatedBDFTTopDIBForPeriod(Period)
          MinMerchTopDIBSecondary = CurrentTree.GetCalculatedCUFTTopDIBForPeriod(Period)
          trFormClass = CurrentTree.GetCalculatedFormClassForPeriod(Period)

          ' Both outputs are zeroed each period so a routine that writes only one of them leaves
          ' the other at zero instead of the previous period's value.
          trCuFtTotVol = Constants.ZERO
          trBdFtVol = Constants.ZERO
          ' Or evaluates both comparisons; any positive diameter is enough to run the selected
          ' equation.
          If trLocalDBH > Constants.ZERO Or trDia > Constants.ZERO Then

            ' The equation name must match one of these labels exactly; a name not listed reaches
            ' Case Else and is reported as an error with zero volumes.
            Select Case VolEq
              Case "NC250"
                ' A connection is opened for each NC250 period and closed at End Using; both
                ' volume calls below share it.
                Using cn As New OleDbConnection(CType(Controller, IVALSAVIKController).DBConnectionString)
                  cn.Open()
                  ' Each volume type is computed only when the DBH reaches that type's own
                  ' minimum, using the cubic height and top for CUFT and the board-foot height and
                  ' top for BDFT; a tree between the two minimums gets cubic volume only.
                  If trLocalDBH >= trCUFTMinDBH Then
                    Call VolEq_NC250(cn, Controller, CurrentTree.SpeciesCode, trLocalDBH, trMerchHeight, trCUFTMinTop, VolEq, "CUFT", trCuFtTotVol, ErrorCode)
                  End If
                  If trLocalDBH >= trBDFTMinDBH Then
                    Call VolEq_NC250(cn, Controller, CurrentTree.SpeciesCode, trLocalDBH, trMerchLogLength, trBDFTMinTop, VolEq, "BDFT", trBdFtVol, ErrorCode)
                  End If
                End Using
              Case "1109"
              Case "NatVolEq"
                ' The national-library routine fills both arrays; each element is then written to
                ' its own field, with some cubic, stump and tip volumes rounded to one decimal and
                ' the rest, including all biomass values, to whole numbers.
                Call NationalVolumeLibraryEquation(currentSmcs, trLocalDBH, trDia, trHt, trMerchHeight, trMerchLogLength, MinMerchTopDIBPrimary, MinMerchTopDIBSecondary, trBiomassVolume, trBiomass, trStemCount)

                CurrentTree.ChangeCalculatedField(Period, "CalcCuFtTotalVol", Math.Round(trBiomassVolume(0), 1).ToString)
                ' This field and CalcCUFTGrossVol are also written for other equations at the end
                ' of the period; the NatVolEq check there keeps those later writes from replacing
                ' the values set here.
                CurrentTree.ChangeCalculatedField(Period, "CalcBDFTGrossVol", Math.Round(trBiomassVolume(1), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcBDFTNetVol", Math.Round(trBiomassVolume(2), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcCUFTGrossVol", Math.Round(trBiomassVolume(3), 1).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcCUFTNetMerchVol", Math.Round(trBiomassVolume(4), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcMerchCordwoodVol", Math.Round(trBiomassVolume(5), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcCUFTGrossSecondMerchVol", Math.Round(trBiomassVolume(6), 1).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcCUFTNetSecondMerchVol", Math.Round(trBiomassVolume(7), 1).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcSecondCordwoodVol", Math.Round(trBiomassVolume(8), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcGrossInterNatQtrBDFTVol", Math.Round(trBiomassVolume(9), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcNetInterNatQtrBDFTVol", Math.Round(trBiomassVolume(10), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcGrossSecondBDFTVol", Math.Round(trBiomassVolume(11), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcNetSecondBDFTVol", Math.Round(trBiomassVolume(12), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcStumpVol", Math.Round(trBiomassVolume(13), 1).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcTipVol", Math.Round(trBiomassVolume(14), 1).ToString)

                CurrentTree.ChangeCalculatedField(Period, "CalcGrnBioAboveGroundTotLB", Math.Round(trBiomass(0), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcGrnBioMerchStemWoodLB", Math.Round(trBiomass(1), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcGrnBioMerchStemBarkLB", Math.Round(trBiomass(2), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcGrnBioFoliageLB", Math.Round(trBiomass(3), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcGrnBioRootsLB", Math.Round(trBiomass(4), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcGrnBioBranchesLB", Math.Round(trBiomass(5), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcGrnBioCrownLB", Math.Round(trBiomass(6), 0).ToString)
                CurrentTree.ChangeCalculatedField(Period, "CalcGrnBioMerchStemWoodBarkLB", Math.Round(trBiomass(7), 0).ToString)

              Case "Behres"
                ' Form class is stored as a percentage and scaled to a fraction, for example 72
                ' becomes 0.72; cubic volume is attempted for every tree in this case, while board
                ' feet need the DBH to reach the board-foot minimum.
                Call VolEq_Johnson(CurrentTree.SpeciesCode, trLocalDBH, trHt, (trFormClass * 0.01), trMinLogLength, trCUFTMinDBH, trCUFTMinTop, VolEqused, trCuFtTotVol, ErrorCode)
                If trLocalDBH >= trBDFTMinDBH Then
                  Call VolEq_Behres_Hyperobla(CurrentTree.SpeciesCode, trLocalDBH, trHt, (trFormClass * 0.01), trMinLogLength, trBDFTMinDBH, trBDFTMinTop, VolEqused, trBdFtVol, ErrorCode)
                End If

              Case "Woodland339"
                Call VolEq_Woodlands339(CurrentTree.SpeciesCode, trDia, trHt, trStemCount, trCUFTMinDBH, trCUFTMinTop, VolEqused, trCuFtTotVol, ErrorCode)
                ' The woodland equations produce cubic volume only, so board feet are set to zero
                ' explicitly.
                trBdFtVol = Constants.ZERO

              Case "Woodland363"
                Call VolEq_Woodlands363(CurrentTree.SpeciesCode, trDia, trHt, trStemCount, trCUFTMinDBH, trCUFTMinTop, VolEqused, trCuFtTotVol, ErrorCode)
                trBdFtVol = Constants.ZERO
              Case "Woodland379"
                Call VolEq_Woodlands379(CurrentTree.SpeciesCode, trDia, trHt, trStemCount, trCUFTMinDBH, trCUFTMinTop, VolEqused, trCuFtTotVol, ErrorCode)
                trBdFtVol = Constants.ZERO
              Case "Woodland391"
                Call VolEq_Woodlands391(CurrentTree.SpeciesCode, trDia, trHt, trStemCount, trCUFTMinDBH, trCUFTMinTop, VolEqused, trCuFtTotVol, ErrorCode)
                trBdFtVol = Constants.ZERO

              Case "Woodland471"
                Call VolEq_Woodlands471(CurrentTree.SpeciesCode, trDia, trHt, trStemCount, trCUFTMinDBH, trCUFTMinTop, VolEqused, trCuFtTotVol, ErrorCode)
                trBdFtVol = Constants.ZERO
              ' The three forest equations share one routine, which takes the forest name from the
              ' equation text; this path casts the controller to the concrete VALSAVIKController
              ' rather than the interface used for NC250.
              Case "CompVol-SantaFe", "CompVol-Carson", "CompVol-Lincoln"
                Using cn As New OleDbConnection(CType(Controller, VALSAVIKController).DBConnectionString)
                  cn.Open()
                  Call VolEq_CompVol(cn, Controller, CurrentTree.SpeciesCode, trLocalDBH, trHt, trAge, trCUFTMinDBH, trCUFTMinTop, trBDFTMinDBH, trBDFTMinTop, VolEq, trCuFtTotVol, trBdFtVol, ErrorCode)
                End Using

              Case "SWHardwoods"
                Call VolEq_Hardwoods(CurrentTree.SpeciesCode, trLocalDBH, trHt, trStemCount, trCUFTMinDBH, trCUFTMinTop, VolEqused, trCuFtTotVol, ErrorCode)
                trBdFtVol = Constants.ZERO

              Case "Kemps"
                ' Kemps returns both volumes, but only the cubic value is kept because board feet
                ' are zeroed right after the call.
                Call VolEq_Kemps(CurrentTree.SpeciesCode, trLocalDBH, trHt, trCUFTMinDBH, trCUFTMinTop, VolEqused, trCuFtTotVol, trBdFtVol, ErrorCode)
                trBdFtVol = Constants.ZERO

              Case "Honer"
                ' Honer fills both volumes itself and rounds them to two decimals.
                Call Voleq_Honer(CurrentTree.SpeciesCode, trLocalDBH, trHt, trCUFTMinDBH, trCUFTMinTop, trBDFTMinDBH, trBDFTMinTop, VolEqused, trCuFtTotVol, trBdFtVol, ErrorCode)

              Case Else
                ' An unrecognised equation name is flagged so the message below names the
                ' equation, species, tree and plot.
                ErrorCode = True

            End Select
            ' The zero volumes of an equation that failed are reported, and the flag is cleared
            ' for the next period.
            If ErrorCode Then
              OnStepProcessing(ProcessEventArgsMessage.Show, String.Format("{0}Unable to calculate volume with equation {1} for species {2} of tree {3} on plot {4}.", Space(6), VolEq, CurrentTree.SpeciesCode, CurrentTree.TreeNumber, CurrentPlot.PlotNumber))
              ErrorCode = False
            End If
          Else

            ' Without a positive diameter both volumes are zero and no error is reported.
            trBdFtVol = Constants.ZERO
            trCuFtTotVol = Constants.ZERO
          End If

          ' Negative results are floored at zero; for example Kemps with DBH 4 and height 10 gives
          ' 0.204 × 160 / 100 − 0.749 ≈ −0.42 cubic feet, which is stored as 0.
          If trBdFtVol < Constants.ZERO Then trBdFtVol = Constants.ZERO
          If trCuFtTotVol < Constants.ZERO Then trCuFtTotVol = Constants.ZERO
          ' The NatVolEq path has already written its own fields and leaves trBdFtVol and
          ' trCuFtTotVol at zero, so writing them here would overwrite its gross volumes with
          ' zeros.
          If VolEq <> "NatVolEq" Then
            CurrentTree.ChangeCalculatedField(Period, "CalcBDFTGrossVol", Math.Round(trBdFtVol, 2).ToString)
            CurrentTree.ChangeCalculatedField(Period, "CalcCUFTGrossVol", Math.Round(trCuFtTotVol, 2).ToString)
          End If

          ' The tree is saved once per period, after that period's fields have been changed.
          CurrentTree.Save()
        Next
        ' Counted once per tree, after all its periods or after a cancellation inside them.
        IncrementProcessedItemCount()
        SetCurrentTree(TreeList.NextItem)

      Loop
      ' Item detail is cleared when the list runs out or the loop exits on cancellation;
      ' processing detail is cleared only after the list has been disposed.
      ClearProcessedItemDetail()
    End Using
    ClearProcessingDetail()

  End Sub
#Region " Local Procedure - Volume Calculation "
  ''' <summary>
  ''' Looks up the species' two total-volume and four board-foot coefficients in VolumeNC250,
  ''' falling back to the row for species 990 when the species has none. The cubic result is a fixed
  ''' polynomial in DBH, height and top, times 79 and a per-species factor (s1 + s2 × DBH) / 100.
  ''' With strDoVol "BDFT" that cubic value feeds a conversion factor and a cubic polynomial in DBH,
  ''' and TreeVolume ends as board feet instead. With neither row present, Calcerror is set and all
  ''' coefficients stay zero, so the result is zero.
  ''' </summary>
  Private Sub VolEq_NC250(cn As OleDbConnection, controller As Quarara.Core.UI.IModuleController, ByVal ispc As Integer, ByVal dbh As Single, ByVal ht As Single, ByVal MinTopDOB As Single, ByVal strVolEq As String, ByVal strDoVol As String, ByRef TreeVolume As Single, ByRef Calcerror As Boolean)
    Dim DBH2 As Single
    DBH2 = dbh

    Dim vtcoef As Single
    Dim vtcoefs(1) As Single
    Dim binlogs(3) As Single
    'get NC250 VT and log rule coefficients from VolumeNC250 table
    Using cmd As OleDbCommand = cn.CreateCommand
      cmd.CommandType = CommandType.Text
      ' OleDb binds ? placeholders by position, not by the name given to AddWithValue, so
      ' parameter order must follow the placeholders.
      cmd.CommandText = "Select * from VolumeNC250 where SpeciesCode = ?"
      cmd.Parameters.AddWithValue("@SpeciesCode", ispc)
      Using rd As OleDbDataReader = cmd.ExecuteReader
        If rd.HasRows Then
          ' Only the first matching row is read; further rows for the same species are ignored.
          rd.Read()

          ' GetDouble requires the columns to be stored as double precision; the values are
          ' narrowed to Single when stored in the arrays.
          vtcoefs(0) = rd.GetDouble(rd.GetOrdinal("Stone1"))
          vtcoefs(1) = rd.GetDouble(rd.GetOrdinal("Stone2"))
          binlogs(0) = rd.GetDouble(rd.GetOrdinal("Int2Scrib1"))
          binlogs(1) = rd.GetDouble(rd.GetOrdinal("Int2Scrib2"))
          binlogs(2) = rd.GetDouble(rd.GetOrdinal("Int2Scrib3"))
          binlogs(3) = rd.GetDouble(rd.GetOrdinal("Int2Scrib4"))

        Else
          'use cedar if species is not on the list
          Using cmd2 As OleDbCommand = cn.CreateCommand

            cmd2.CommandType = CommandType.Text
            cmd2.CommandText = "Select * from VolumeNC250 where SpeciesCode = 990"
            Using rd2 As OleDbDataReader = cmd2.ExecuteReader
              If rd2.HasRows Then
                rd2.Read()

                vtcoefs(0) = rd2.GetDouble(rd2.GetOrdinal("Stone1"))
                vtcoefs(1) = rd2.GetDouble(rd2.GetOrdinal("Stone2"))
                binlogs(0) = rd2.GetDouble(rd.GetOrdinal("Int2Scrib1"))
                binlogs(1) = rd2.GetDouble(rd.GetOrdinal("Int2Scrib2"))
                binlogs(2) = rd2.GetDouble(rd.GetOrdinal("Int2Scrib3"))
                binlogs(3) = rd2.GetDouble(rd.GetOrdinal("Int2Scrib4"))
              Else
                Calcerror = True
              End If

            End Using

          End Using

        End If

      End Using

    End Using
    'calc total vol
    vtcoef = (vtcoefs(0) + vtcoefs(1) * DBH2) / 100

    ' Element 0 is never set; the eight terms of the polynomial are kept in elements 1 to 8 and
    ' summed with a constant below.
    Dim vuequat(8) As Single
    Dim vuequats As Single
    vuequat(1) = 0.0020355 * DBH2
    vuequat(2) = -0.0030017999999999998 * MinTopDOB
    vuequat(3) = 0.000062381 * (DBH2 ^ 2)
    vuequat(4) = 0.000025705 * (DBH2 ^ 2) * ht
    vuequat(5) = -0.0000070090000000000005 * ht ^ 2
    vuequat(6) = 0.000036708 * ht * MinTopDOB ^ 2
    vuequat(7) = 0.00000000081400000000000014 * DBH2 ^ 2 * ht ^ 3
    vuequat(8) = -0.0000000019 * DBH2 ^ 2 * ht ^ 2 * MinTopDOB

    ' The polynomial plus its constant is scaled by 79 and then by the species factor; for
    ' example, species coefficients of 90 and 1 with DBH 10 give a factor of (90 + 10) / 100 = 1.
    vuequats = (0.0030086 + vuequat(1) + vuequat(2) + vuequat(3) + vuequat(4) + vuequat(5) + vuequat(6) + vuequat(7) + vuequat(8)) * 79
    vuequats = vuequats * vtcoef
    TreeVolume = vuequats

    ' The BDFT call passes the board-foot height and top, so the cubic value used in the
    ' conversion below is the volume to the board-foot top.
    If strDoVol = "BDFT" Then

      Dim BDTBK As Single
      Dim binlog As Single

      ' The conversion factor is linear in that cubic volume, DBH, height and top, and it
      ' multiplies the species' cubic polynomial in DBH to give board feet.
      BDTBK = 17.7488 + 7.3846 * vuequats - 2.3523 * DBH2 - 0.89945 * ht + 2.0726 * MinTopDOB
      'calc board foot volume using coeffecients.
      binlog = (binlogs(0) + binlogs(1) * dbh + binlogs(2) * dbh ^ 2 + binlogs(3) * dbh ^ 3) * BDTBK
      TreeVolume = binlog

    End If
  End Sub
  ''' <summary>
  ''' Cubic volume is total volume b0 + b1 × DBH² × height minus the top volume c0 + c1 × top³ ×
  ''' height / DBH^U + c2 × DBH², with coefficients looked up by species and forest. Board feet
  ''' reuse the same difference with the board-foot top and multiply it by two correction factors
  ''' built from inverse powers of DBH. Only the first matching row is read; with none, Calcerror is
  ''' set and the zero coefficients give zero volumes.
  ''' </summary>
  Private Sub VolEq_CompVol(cn As OleDbConnection, controller As Quarara.Core.UI.IModuleController, ByVal ispc As Integer, ByVal dbh As Single, ByVal ht As Single, ByVal iage As Integer, ByVal MinCUFTDBH As Single, ByVal MinCUFTTop As Single, ByVal MinBDFTDBH As Single, ByVal MinBDFTTop As Single, ByVal strVolEq As String, ByRef CalcCUFTVolume As Single, ByRef CalcBDFTVolume As Single, ByRef Calcerror As Boolean)
    'see Forest Service Hand Book 730 for additional information.
    Dim vt As Double = 0.0 'Total volume
    Dim vu As Double = 0.0 'Unmerchantable top volume
    Dim b0, b1 As Double 'Total Volume Coeff
    Dim BTopSib As Double 'Saw log net merch volume
    Dim c0, c1, c2, U As Double 'Top Volume Coeff
    Dim oto1, oto2, oto3, oto4 As Double 'Board foot rule correction coeff
    Dim X1, X2, X3, X4 As Double 'Board foot rule structural coeff
    Dim CalcVol As Double
    Dim SubTrSBKA1 As Double
    Dim SubTRSBKC1 As Double
    Dim strnochr As String

    'shave 8 characters off the beginning of the string.
    '123456789
    'CompVol-SantaFe
    strnochr = Mid(strVolEq, 9, Len(strVolEq) - 8)
    ' Species 122 is replaced by 136 for ages 1 and 2 and by 137 for every other age, including
    ' zero, before the coefficient lookup.
    If ispc = 122 Then
      If iage >= 1 And iage <= 2 Then
        ispc = 136
      Else
        ispc = 137
      End If
    End If

    'Get Coeffecients from coeffecient table here populate vars above.
    Using cmd As OleDbCommand = cn.CreateCommand
      cmd.CommandType = CommandType.Text
      ' Both placeholders are bound in the order Species_Code then Forest, because OleDb matches
      ' them by position.
      cmd.CommandText = "Select * from VolumeHannBareCoefficients where Species_Code = ? AND Forest = ?"
      cmd.Parameters.AddWithValue("@Species_Code", ispc)
      cmd.Parameters.AddWithValue("@Forest", strnochr)
      Using rd As OleDbDataReader = cmd.ExecuteReader

        If rd.HasRows Then
          rd.Read()

          b0 = rd.GetDouble(rd.GetOrdinal("dVTCoef1"))
          b1 = rd.GetDouble(rd.GetOrdinal("dVTCoef2"))
          c0 = rd.GetDouble(rd.GetOrdinal("dVUCoef1"))
          c1 = rd.GetDouble(rd.GetOrdinal("dVUCoef2"))
          c2 = rd.GetDouble(rd.GetOrdinal("dVUCoef3"))
          U = rd.GetDouble(rd.GetOrdinal("dVUDBHn"))

          X1 = rd.GetDouble(rd.GetOrdinal("dRIC01"))
          X2 = rd.GetDouble(rd.GetOrdinal("dRIC02"))
          X3 = rd.GetDouble(rd.GetOrdinal("dRIC03"))
          X4 = rd.GetDouble(rd.GetOrdinal("dRIC04"))

          oto1 = rd.GetDouble(rd.GetOrdinal("dRSI01"))
          oto2 = rd.GetDouble(rd.GetOrdinal("dRSI02"))
          oto3 = rd.GetDouble(rd.GetOrdinal("dRSI03"))
          oto4 = rd.GetDouble(rd.GetOrdinal("dRSI04"))
        Else
          Calcerror = True
        End If
      End Using
    End Using

    ' Board feet are computed only inside this branch, so a DBH below the cubic minimum leaves
    ' board feet at the zero the caller set, whatever the board-foot minimum is.
    If dbh < MinCUFTDBH Then
      CalcCUFTVolume = Constants.ZERO
    Else
      vt = b0 + (b1 * dbh ^ 2 * ht) 'Volume All UOM Units
      ' The top term grows with the cube of the top diameter, so a larger minimum top leaves less
      ' merchantable volume; U is the DBH exponent read from the table.
      vu = c0 + c1 * (MinCUFTTop ^ 3 * ht / dbh ^ U) + c2 * dbh ^ 2
      CalcCUFTVolume = vt - vu

      If dbh < MinBDFTDBH Then
        CalcBDFTVolume = Constants.ZERO
      Else
        vt = 0.0
        vu = 0.0
        BTopSib = 0.0

        ' Total volume is recomputed unchanged; only the top diameter differs from the cubic
        ' calculation.
        vt = (b0 + (b1 * dbh ^ 2 * ht)) 'Volume All UOM Units
        vu = c0 + c1 * (MinBDFTTop ^ 3 * ht / dbh ^ U) + c2 * dbh ^ 2
        BTopSib = vt - vu

        CalcVol = 0.0
        SubTRSBKC1 = 0.0
        ' The first factor is X1 − X2/DBH − X3/DBH² − X4/DBH³, using the table columns loaded
        ' above.
        CalcVol = X1 - X2 * dbh ^ -1 - X3 * dbh ^ -2 - X4 * dbh ^ -3
        SubTrSBKA1 = BTopSib * CalcVol

        ' The second factor applies the table's four other coefficients to inverse powers of DBH,
        ' one of them with a fixed exponent between the first and second powers.
        SubTRSBKC1 = oto1 - oto2 * dbh ^ -1 - oto3 * dbh ^ -1.177748 - oto4 * dbh ^ -2
        CalcBDFTVolume = SubTrSBKA1 * SubTRSBKC1
        ' A negative product is floored at zero here, before the caller's own clamp.
        If CalcBDFTVolume < Constants.ZERO Then CalcBDFTVolume = Constants.ZERO
      End If
    End If

  End Sub
  ''' <summary>
  ''' Board feet are summed log by log from the form-class diameter. There is a butt log, then upper
  ''' logs in 16.3-foot sections whose diameters follow a hyperbolic taper, then one short top piece
  ''' measured in steps of about a foot. Each log uses a cubic polynomial in its diameter for small
  ''' diameters and a quadratic for larger ones, switching at 8 inches, times the log length. For
  ''' example, DBH 15 with form class 0.8 gives a 12-inch butt diameter and (−0.26875 − 0.12375 × 12
  ''' + 0.049375 × 144) × 16 ≈ 85.7 for a 16-foot log length.
  ''' </summary>
  Private Sub VolEq_Behres_Hyperobla(ByVal ispc As Integer, ByVal dbh As Single, ByVal ht As Single, ByVal formclass As Single, ByVal LogLength As Single, ByVal MinBDFTDBH As Single, ByVal MinBDFTTop As Single, ByVal strVolEq As String, ByRef CalcBDFTVolume As Single, ByRef Calcerror As Boolean)
    'calculates Behres Hyperbola VolEq
    Dim lng As Integer
    Dim fnbok As Integer
    Dim TotalHt As Single = ht
    Dim FormClassDib As Single
    Dim Tb As Single
    Dim LogLngt As Single
    Dim Volume As Double
    Dim fdibx As Single
    Dim fdib As Single
    Dim fdbkA As Single
    Dim fdbkB As Single
    Dim Trim As Single
    Dim Deduction As Single = Constants.ZERO

    ' The result starts at zero so the early exit below returns no volume.
    CalcBDFTVolume = Constants.ZERO

    'Form Class defaults to 0.7 if not given
    If formclass = Constants.ZERO Then formclass = 0.7
    ' A form class above 1 would make the form diameter exceed DBH, so it is capped at DBH.
    FormClassDib = dbh * formclass
    If FormClassDib > dbh Then FormClassDib = dbh

    'Calculates gross board foot Volume of the butt log
    Tb = FormClassDib
    LogLngt = Constants.ZERO
    Volume = Constants.ZERO
    fdibx = Constants.ZERO
    ' A butt diameter below the board-foot top yields zero board feet and no error.
    If Tb < MinBDFTTop Then Exit Sub
    If Tb < 8 Then
      LogLngt = (-0.083714 + 0.018569 * Tb + 0.059009 * Tb ^ 2 - 0.003894 * Tb ^ 3) * LogLength
      CalcBDFTVolume = LogLngt
    Else
      Volume = (-0.26875 - 0.12375 * Tb + (0.049375 * Tb ^ 2)) * LogLength
      CalcBDFTVolume = Volume
    End If

    'Upper logs in 16.3 foot sections
    Trim = TotalHt - 17.3
    Deduction = Constants.ZERO
    ' CInt rounds to the nearest whole number, so a 60-foot tree gives (60 − 17.3) / 16.3 ≈ 2.62
    ' and three sections; heights under 17.3 feet give zero or fewer and skip the loop.
    fnbok = CInt(Trim / 16.3)
    For lng = 1 To fnbok
      Deduction = Deduction + 16.3
      Volume = 0.0
      LogLngt = Constants.ZERO
      ' fdibx is the stem height remaining above the current section, measured within the part of
      ' the tree above the butt log.
      fdibx = Trim - Deduction
      If fdibx > 0 Then
        ' The relative height r gives a taper ratio r / (0.49r + 0.51), which is 1 at r = 1 and 0
        ' at r = 0; for r = 0.5 it is about 0.662, so a 12-inch butt diameter tapers to about 7.9
        ' inches.
        fdib = fdibx / Trim
        fdbkA = fdib / (0.49 * fdib + 0.51)
        fdbkB = Tb * fdbkA
        If fdbkB >= MinBDFTTop Then
          If fdbkB <= 8 Then
            LogLngt = (-0.083714 + 0.018569 * fdbkB + 0.059009 * fdbkB ^ 2 - 0.003894 * fdbkB ^ 3) * LogLength
            CalcBDFTVolume = CalcBDFTVolume + LogLngt
          Else
            Volume = (-0.26875 - 0.12375 * fdbkB + (0.049375 * fdbkB ^ 2)) * LogLength
            CalcBDFTVolume = CalcBDFTVolume + Volume
          End If

        Else

          ' When a section's diameter falls below the top, its length is added back so the
          ' top-piece loop starts from the bottom of that section.
          fdibx = fdibx + 16.3
          Exit For

        End If

      End If

    Next lng

    'Top section in 1.01875 foot steps
    Deduction = 1.01875
    ' LogLength is reused as a counter of steps and Deduction as the step length, so the top
    ' piece's length equals the number of steps taken.
    LogLength = Constants.ZERO
    LogLngt = Constants.ZERO
    Volume = Constants.ZERO
    ' The height remaining after the section loop sets how many steps the top piece may take; when
    ' it is zero or negative, no top piece is added.
    fnbok = CInt(fdibx / Deduction)
    For lng = 1 To fnbok
      fdibx = fdibx - Deduction

      LogLength = LogLength + 1
      fdib = fdibx / Trim
      fdbkA = fdib / (0.49 * fdib + 0.51)
      fdbkB = Tb * fdbkA
      ' The top piece is added once, at the first step where the diameter drops below the
      ' board-foot top, and the loop then stops; if no step drops below it, nothing is added.
      If fdbkB < MinBDFTTop Then
        If fdbkB < 8.0 Then
          LogLngt = (-0.083714 + 0.018569 * fdbkB + 0.059009 * fdbkB ^ 2 - 0.003894 * fdbkB ^ 3) * LogLength
          CalcBDFTVolume = CalcBDFTVolume + LogLngt
        ElseIf fdbkB >= 8.0 Then
          Volume = (-0.26875 - 0.12375 * fdbkB + (0.049375 * fdbkB ^ 2)) * LogLength
          CalcBDFTVolume = CalcBDFTVolume + Volume
        End If
        Exit For
      End If
    Next lng

  End Sub
  ''' <summary>
  ''' Cubic volume is a butt-log volume from DBH and form class, plus an upper-stem volume when the
  ''' form-class diameter is at least 4 inches and the tree is taller than 17 feet. Below 6 inches
  ''' DBH the butt volume is linear in DBH − 4; for example, DBH 5 with form class 0.72 gives 1 ×
  ''' 0.5 × (−4.68329 + 18.7668 × 0.72 − 12.18 × 0.5184) ≈ 1.26 cubic feet. A DBH below the cubic
  ''' minimum returns zero without an error.
  ''' </summary>
  Private Sub VolEq_Johnson(ByVal ispc As Integer, ByVal dbh As Single, ByVal ht As Single, ByVal formclass As Single, ByVal LogLength As Single, ByVal MinCUFTDBH As Single, ByVal MinCUFTTop As Single, ByVal strVolEq As String, ByRef CalcCUFTVolume As Single, ByRef Calcerror As Boolean)

    Dim waDiob As Single 'Form class diameter
    Dim volocfb As Single 'Butt log volume
    Dim logvol As Single 'Upper stem volume
    Dim ratio As Single
    Dim taper As Single
    Dim dibRatio As Single
    Dim logDibRatio As Single
    Dim radial As Single

    'initialize Volume
    CalcCUFTVolume = Constants.ZERO

    'Form Class defaults to 0.72 if not given
    If formclass = Constants.ZERO Then formclass = 0.72
    waDiob = dbh * formclass
    ' Capped so a form class above 1 cannot give a form diameter larger than DBH.
    If waDiob > dbh Then waDiob = dbh

    ' Now calculate the volume
    If dbh < MinCUFTDBH Then
      CalcCUFTVolume = Constants.ZERO
    Else
      If dbh < 6 Then
        volocfb = (dbh - 4.0) * 0.5 * (-4.68329 + 18.7668 * formclass - 12.18 * formclass ^ 2)
      Else
        volocfb = 8.436 - 2.608 * dbh + 0.070242 * dbh ^ 2 + 3.1278 * waDiob - 12.18 * formclass ^ 2
      End If

      ' Short trees and small form diameters keep only the butt-log volume.
      If waDiob < 4.0 Or ht <= 17 Then
        CalcCUFTVolume = volocfb
      Else
        ' The upper-stem term scales with the height above 17 feet times the squared form
        ' diameter; the log of (d − 1.96)² / d² is negative, so its −1.040816 factor adds to the
        ' bracket.
        ratio = (ht - 17.0) * waDiob ^ 2 * 0.022716
        taper = (waDiob - 4.0) / (waDiob - 1.96)
        dibRatio = (waDiob - 1.96) ^ 2 / waDiob ^ 2
        logDibRatio = Math.Log(dibRatio)
        radial = 0.51 * (waDiob - 4.0) / waDiob
        logvol = ratio * (taper - 1.401656 - 1.040816 * logDibRatio + radial)
        CalcCUFTVolume = volocfb + logvol
      End If
    End If

  End Sub
  ''' <summary>
  ''' Both volumes are linear in DBH² × height / 100, with separate coefficients below 21 inches and
  ''' from 21 inches on; for example, DBH 10 and height 50 give 0.204 × 50 − 0.749 ≈ 9.45 cubic
  ''' feet. The outputs are Double while the caller passes Single variables, which Visual Basic
  ''' converts and copies back after the call.
  ''' </summary>
  Private Sub VolEq_Kemps(ByVal ispc As Integer, ByVal dbh As Single, ByVal ht As Single, ByVal MinDBH As Single, ByVal MinTop As Single, ByVal strVolEq As String, ByRef CalcCUFTVolume As Double, ByRef CalcBDFTVolume As Double, ByRef Calcerror As Boolean)

    CalcCUFTVolume = Constants.ZERO
    If dbh < 21 Then
      CalcCUFTVolume = 0.204 * (dbh ^ 2 * ht) / 100 - 0.749
    ElseIf dbh >= 21 Then
      CalcCUFTVolume = 0.194 * (dbh ^ 2 * ht) / 100 + 4.285
    End If

    If dbh < 21 Then
      CalcBDFTVolume = 1.046 * (dbh ^ 2 * ht) / 100 - 15.966
    ElseIf dbh >= 21 Then
      CalcBDFTVolume = 1.14 * (dbh ^ 2 * ht) / 100 - 46.735
    End If

  End Sub
  ''' <summary>
  ''' Cubic volume is a two-piece function of D2h = DBH² × height / 1000: the quadratic a + b·D2h +
  ''' c·D2h² below 5, and a + b·D2h − c/D2h from 5 on. Coefficients are chosen by species and, for
  ''' two species groups, by stem count. For species 106 with DBH 10 and height 20, D2h is 2 and the
  ''' volume is −0.073 + 2.1608 × 2 + 0.0804 × 4 ≈ 4.57. An unlisted species sets the error flag
  ''' with zero volume.
  ''' </summary>
  Private Sub VolEq_Woodlands379(ByVal ispc As Integer, ByVal dbh As Single, ByVal ht As Single, ByVal iStemCount As Integer, ByVal MinDBH As Single, ByVal MinTop As Single, ByVal strVolEq As String, ByRef CalcCUFTVolume As Single, ByRef CalcError As Boolean)

    CalcCUFTVolume = Constants.ZERO

    Dim a As Double 'From the Hand Book Intercept
    Dim b As Double 'From the Hand Book B value
    Dim c As Double 'From the Hand Book C Value
    Dim D2h As Double 'Diameter Squared times Total Ht. Divided by 1000

    D2h = (dbh * dbh * ht) / 1000

    'Now Equation Select Case by SubLine gets the Constants  a,b,c

    Select Case ispc
      Case 106
        If D2h < 5 Then
          a = -0.073
          b = 2.1608
          c = 0.0804
          CalcCUFTVolume = a + b * D2h + c * D2h ^ 2
        Else
          a = 5.961
          b = 2.1608
          c = 20.112
          CalcCUFTVolume = a + b * D2h - c / D2h
        End If
      Case 63, 65, 66, 69

        ' Any stem count above 1 uses the multi-stem coefficients; 0 or 1 uses the single-stem
        ' set.
        If iStemCount > 1 Then
          If D2h < 5 Then
            a = -0.169
            b = 1.9246
            c = 0.053
            CalcCUFTVolume = a + b * D2h + c * D2h ^ 2
          Else
            a = 3.805
            b = 1.9246
            c = 13.249
            CalcCUFTVolume = a + b * D2h - c / D2h
          End If
        Else
          'single stem
          If D2h < 5 Then
            a = -0.002
            b = 1.7385
            c = 0.181
            CalcCUFTVolume = a + b * D2h + c * D2h ^ 2
          Else
            a = 13.5725
            b = 1.7385
            c = 45.246
            CalcCUFTVolume = a + b * D2h - c / D2h
          End If
        End If
      Case 803, 810, 814, 842, 843

        If iStemCount > 1 Then
          If D2h < 5 Then
            a = -0.181
            b = 2.1917
            c = 0.0208
            CalcCUFTVolume = a + b * D2h + c * D2h ^ 2
          Else
            a = -1.742
            b = 2.1917
            c = 5.205
            CalcCUFTVolume = a + b * D2h - c / D2h
          End If
        Else
          'single stem
          If D2h < 5 Then
            a = -0.02
            b = 2.1896
            c = 0.127
            CalcCUFTVolume = a + b * D2h + c * D2h ^ 2
          Else
            a = 9.502
            b = 2.1896
            c = 31.74
            CalcCUFTVolume = a + b * D2h - c / D2h
          End If

        End If

      Case Else
        CalcError = True
    End Select

  End Sub
  ''' <summary>
  ''' Uses the same two-piece form as the other woodland routines, breaking at D2H = 5 inclusive,
  ''' for species 106 and species 60 to 69. Diameters under 5 inches return zero without an error,
  ''' and the stem count plays no part in the coefficients.
  ''' </summary>
  Private Sub VolEq_Woodlands363(ByVal ispc As Integer, ByVal dbh As Single, ByVal ht As Single, ByVal iStemCount As Integer, ByVal MinDBH As Single, ByVal MinTop As Single, ByVal strVolEq As String, ByRef CalcCUFTVolume As Single, ByRef Calcerror As Boolean)
    'this routine calculates Woodland 363 of Handbook
    Dim a As Double 'From the Hand Book Intercept
    Dim b As Double 'From the Hand Book B value
    Dim c As Double 'From the Hand Book C Value
    Dim D2H As Double 'Diameter Squared times Total Ht. Divided by 1000

    D2H = dbh ^ 2 * ht / 1000
    CalcCUFTVolume = Constants.ZERO

    If dbh < 5 Then Exit Sub
    Select Case ispc
      Case 106
        If D2H <= 5 Then
          a = -0.07
          b = 2.51
          c = 0.098
          CalcCUFTVolume = a + b * D2H + c * D2H ^ 2
        Else
          a = 7.29
          b = 2.51
          c = 24.53
          CalcCUFTVolume = a + b * D2H - c / D2H
        End If
      Case 60 To 69
        If D2H <= 5 Then
          a = -0.05
          b = 2.48
          c = 0.057
          CalcCUFTVolume = a + b * D2H + c * D2H ^ 2
        Else
          a = 4.24
          b = 2.48
          c = 14.29
          CalcCUFTVolume = a + b * D2H - c / D2H
        End If
      Case Else
        Calcerror = True

    End Select

  End Sub
  Private Sub VolEq_Woodlands339(ByVal ispc As Integer, ByVal dbh As Single, ByVal ht As Single, ByVal iStemCount As Integer, ByVal MinDBH As Single, ByVal MinTop As Single, ByVal strVolEq As String, ByRef CalcCUFTVolume As Single, ByRef Calcerror As Boolean)
    'this routine calculates Woodland 339 of Handbook

    Calcerror = True

  End Sub
  ''' <summary>
  ''' A DBH below the species minimum returns zero with no error; otherwise the coefficients depend
  ''' on species and stem count. The quadratic piece runs up to a break of 3 for species 106, 6 for
  ''' 60 to 69, 2 for 755, and 4 or 2 for multi- or single-stem trees of 800 to 899. Species 106
  ''' uses the same coefficients for either stem count. For species 755, single-stem, D2H 2 gives
  ''' −0.043 + 2.3378 × 2 + 0.8024 × 4 ≈ 7.84.
  ''' </summary>
  Private Sub VolEq_Woodlands391(ByVal ispc As Integer, ByVal dbh As Single, ByVal ht As Single, ByVal iStemCount As Integer, ByVal MinDBH As Single, ByVal MinTop As Single, ByVal strVolEq As String, ByRef CalcCUFTVolume As Single, ByRef CalcError As Boolean)

    Dim a As Double 'From the Hand Book Intercept
    Dim b As Double 'From the Hand Book B value
    Dim c As Double 'From the Hand Book C Value
    Dim D2H As Double 'Diameter Squared times Total Ht. Divided by 1000

    D2H = dbh ^ 2 * ht / 1000
    CalcCUFTVolume = Constants.ZERO

    If dbh < MinDBH Then Exit Sub

    Select Case ispc
      Case 106

        If iStemCount > 1 Then
          If D2H <= 3 Then
            a = -0.06
            b = 2.5139
            c = 0.1466

            CalcCUFTVolume = a + b * D2H + c * D2H ^ 2

          Else
            a = 3.898
            b = 2.5139
            c = 7.917

            CalcCUFTVolume = a + b * D2H - c / D2H

          End If
        Else
          'single stem
          If D2H <= 3 Then
            a = -0.06
            b = 2.5139
            c = 0.1466
            CalcCUFTVolume = a + b * D2H + c * D2H ^ 2
          Else
            a = 3.898
            b = 2.5139
            c = 7.917
            CalcCUFTVolume = a + b * D2H - c / D2H

          End If
        End If

      Case 60 To 69

        If iStemCount > 1 Then
          If D2H <= 6 Then
            a = -0.129
            b = 2.0255
            c = 0.1011

            CalcCUFTVolume = a + b * D2H + c * D2H ^ 2

          Else
            a = 10.786
            b = 2.0255
            c = 43.663

            CalcCUFTVolume = a + b * D2H - c / D2H
          End If

        Else

          'single stem

          If D2H <= 6 Then
            a = -0.032
            b = 2.1076
            c = 0.1454
            CalcCUFTVolume = a + b * D2H + c * D2H ^ 2

          Else
            a = 15.675
            b = 2.1076
            c = 62.827
            CalcCUFTVolume = a + b * D2H - c / D2H

          End If

        End If
      Case 755
        If iStemCount > 1 Then
          If D2H <= 2 Then
            a = 0.02
            b = 1.8972
            c = 0.5756

            CalcCUFTVolume = a + b * D2H + c * D2H ^ 2
          Else
            a = 6.927
            b = 1.8972
            c = 9.21

            CalcCUFTVolume = a + b * D2H - c / D2H
          End If
        Else
          'single stem
          If D2H <= 2 Then
            a = -0.043
            b = 2.3378
            c = 0.8024
            CalcCUFTVolume = a + b * D2H + c * D2H ^ 2
          Else
            a = 9.586
            b = 2.3378
            c = 12.839
            CalcCUFTVolume = a + b * D2H - c / D2H
          End If

        End If

      Case 800 To 899

        If iStemCount > 1 Then
          If D2H <= 4 Then
            a = -0.028
            b = 1.9545
            c = 0.14

            CalcCUFTVolume = a + b * D2H + c * D2H ^ 2
          Else
            a = 6.691
            b = 1.9545
            c = 17.918

            CalcCUFTVolume = a + b * D2H - c / D2H
          End If
        Else
          'single stem

          If D2H <= 2 Then
            a = -0.068
            b = 2.4048
            c = 0.1383
            CalcCUFTVolume = a + b * D2H + c * D2H ^ 2
          Else
            a = 6.571
            b = 2.4048
            c = 17.704
            CalcCUFTVolume = a + b * D2H - c / D2H
          End If
        End If

      Case Else
        CalcError = True

    End Select

  End Sub
  ''' <summary>
  ''' Below the join point x the volume is a + b·D2H + c·D2H². Above it c·D2H² is replaced by c(3x²
  ''' − 2x³/D2H), which equals c·x² and has the same slope 2cx at D2H = x, so the two pieces meet
  ''' without a step or kink. A DBH below the species minimum returns zero, and unlisted species set
  ''' the error flag.
  ''' </summary>
  Private Sub VolEq_Woodlands471(ByVal ispc As Integer, ByVal dbh As Single, ByVal ht As Single, ByVal iStemCount As Integer, ByVal MinDBH As Single, ByVal MinTop As Single, ByVal strVolEq As String, ByRef CalcCUFTVolume As Single, ByRef Calcerror As Boolean)

    Dim a As Double 'From the Hand Book Intercept
    Dim b As Double 'From the Hand Book B value
    Dim c As Double 'From the Hand Book C Value
    Dim D2H As Double 'Diameter Squared times Total Ht. Divided by 1000
    Dim x As Single 'Join point of the two curve segments

    D2H = dbh ^ 2 * ht / 1000

    'Now Equation Select Case by SubLine gets the Constants  a,b,c

    CalcCUFTVolume = Constants.ZERO
    If dbh < MinDBH Then Exit Sub
    Select Case ispc
      Case 106
        a = -0.1231
        b = 2.0741
        c = 0.1831
        x = 3.5503

        If D2H <= x Then
          CalcCUFTVolume = a + b * D2H + c * D2H ^ 2
        Else
          CalcCUFTVolume = a + b * D2H + c * (3 * x ^ 2 - 2 * (x ^ 3) / D2H)
        End If
      Case 63, 66
        a = -0.0601
        b = 1.3846
        c = 0.1566
        x = 5.2101
        If D2H <= x Then
          CalcCUFTVolume = a + b * D2H + c * D2H ^ 2
        Else
          CalcCUFTVolume = a + b * D2H + c * (3 * x ^ 2 - 2 * (x ^ 3) / D2H)
        End If
      Case 65, 69
        a = -0.1063
        b = 1.4373
        c = 0.1324
        x = 4.0243
        If D2H <= x Then
          CalcCUFTVolume = a + b * D2H + c * D2H ^ 2
        Else
          CalcCUFTVolume = a + b * D2H + c * (3 * x ^ 2 - 2 * (x ^ 3) / D2H)
        End If
      Case Else
        Calcerror = True
    End Select

  End Sub
  Private Sub VolEq_Hardwoods(ByVal ispc As Integer, ByVal dbh As Single, ByVal ht As Single, ByVal iStemcount As Integer, ByVal MinDBH As Single, ByVal MinTop As Single, ByVal strVolEq As String, ByRef CalcCUFTVolume As Single, ByRef Calcerror As Boolean)
    Dim D2H As Single 'variable for diameter squared times Total ht
    Dim x As Single

    'Check for inclusion in equation

    If dbh >= 3 And dbh <= 5 Then
      x = 1
    ElseIf dbh >= MinDBH Then
      If iStemcount = 1 Then x = 1 Else If iStemcount > 1 Then x = 0.0
    End If

    ' Volume is only computed when the DBH reaches the species minimum; otherwise the zero set
    ' by the caller stays. D2H here is not divided by 1000. Example: dbh 10, height 20, x = 1
    ' gives D2H = 2000 with cube root about 12.60, and (−0.29013 + 1.5889 + 0.14489)^3 ≈ 3.01
    ' cubic feet.
    If dbh >= MinDBH Then
      D2H = dbh ^ 2 * ht

      CalcCUFTVolume = (-0.29013 + 0.126114 * (D2H ^ 0.333333) + 0.14489 * x) ^ 3
    End If

  End Sub
  ''' <summary>
  ''' Chooses a species index into five coefficient arrays, then computes cubic volume as Q × (a2 +
  ''' a3·QZ + a4·QZ²), where Q = DBH² / (a0 + a1 / height) and QZ = (top / DBH)² × (1 + 0.5 /
  ''' height). Board feet reuse Q with the three fixed bb coefficients and the board-foot top. For
  ''' example, DBH 10, height 50 and a 4-inch top with index 15 give Q ≈ 11.98, QZ ≈ 0.162 and about
  ''' 9.9 cubic feet. Both results are rounded to two decimals.
  ''' </summary>
  Private Sub Voleq_Honer(ByVal ispc As Integer, ByVal dbh As Single, ByVal ht As Single, ByVal MinCUFTDBH As Single, ByVal MinCUFTTop As Single, ByVal MinBDFTDBH As Single, ByVal MinBDFTTop As Single, ByVal strVolEq As String, ByRef CalcCUFTVolume As Single, ByRef CalcBDFTVolume As Single, ByRef Calcerror As Boolean)

    'NOTE VOLUMES ARE IN FT3 and FBM
    Dim j As Integer 'Species coefficient index
    Dim Diob As Single 'Diameter outside bark at breast height, inches
    Dim pHt As Single 'Total height, feet
    Dim CUFTTop As Single
    Dim BDFTTop As Single
    Dim aa(4) As Single 'Honer coefficients for the species
    Dim Q As Single
    Dim QZ As Single
    Dim TZ As Single
    Dim CUFT As Single
    Dim BDFT As Single

    Diob = dbh
    pHt = ht

    'Honer coefficients by species index
    Dim coefA0 As Single() = {2.139F, 2.139F, 1.44F, 1.588F, 1.226F, 0.897F, 0.71F, 0.691F, 4.167F, 1.112F, 1.046F, 1.046F, 1.046F, 1.046F, 1.046F, 1.449F, 2.222F, 2.222F, 0.959F, 0.033F, 0.033F, -0.312F, -0.312F, -0.312F, 0.033F, 1.512F, 0.948F, 1.046F, 1.046F}
    Dim coefA1 As Single() = {301.634F, 301.634F, 342.175F, 333.364F, 315.832F, 348.53F, 355.623F, 363.676F, 244.906F, 350.092F, 383.972F, 383.972F, 383.972F, 383.972F, 383.972F, 344.754F, 300.373F, 300.373F, 334.829F, 393.336F, 393.336F, 436.683F, 436.683F, 436.683F, 393.336F, 336.972F, 401.456F, 383.972F, 383.972F}
    Dim coefA2 As Single() = {0.9352F, 0.9352F, 0.9611F, 0.9644F, 0.9644F, 0.9635F, 0.9672F, 0.9735F, 0.9645F, 0.9645F, 0.9057F, 0.9057F, 0.9057F, 0.9057F, 0.9057F, 0.8778F, 0.9087F, 0.9087F, 0.9057F, 0.9057F, 0.9057F, 0.9354F, 0.9354F, 0.9354F, 0.9057F, 0.9057F, 0.9057F, 0.9057F, 0.9057F}
    Dim coefA3 As Single() = {-0.0395F, -0.0395F, -0.2456F, -0.0995F, -0.0995F, -0.15F, -0.0393F, -0.2346F, -0.1616F, -0.1616F, -0.0708F, -0.0708F, -0.0708F, -0.0708F, -0.0708F, -0.2417F, -0.3049F, -0.3049F, -0.0708F, -0.0708F, -0.0708F, 0.0957F, 0.0957F, 0.0957F, -0.0708F, -0.0708F, -0.0708F, -0.0708F, -0.0708F}
    Dim coefA4 As Single() = {-0.8147F, -0.8147F, -0.6801F, -0.7658F, -0.7658F, -0.8081F, -1.0523F, -0.7378F, -0.7945F, -0.7945F, -0.8375F, -0.8375F, -0.8375F, -0.8375F, -0.8375F, -0.5247F, -0.5107F, -0.5107F, -0.8375F, -0.8375F, -0.8375F, -1.1613F, -1.1613F, -1.1613F, -0.8375F, -0.8375F, -0.8375F, -0.8375F, -0.8375F}
    'Board foot coefficients
    Dim bb As Single() = {5.4332F, -1.6281F, -4.471F}
    Dim HtAdjust As Single = 0.5F

    Select Case ispc
      Case 12
        'BFir
        j = 1
      Case 89 To 100
        'Spr
        j = 2
      Case 105
        'Spr
        j = 3
      Case 129
        'WP
        j = 4
      Case 241
        'Cedr
        j = 5
      Case 261
        'HEM
        j = 6
      Case 316
        'RED
        j = 7
      Case 319
        'MAP uses the first coefficient set
      Case 371
        'YB
        j = 8
      Case 375
        'WB
        j = 9
      Case 531
        'BEE
        j = 10
      Case 540 To 545
        'ASH
        j = 12
      Case 740 To 747
        'POP
        j = 13
      Case 762
        'ASH
        j = 14
      Case 751, 990, 999
        'MISC
        j = 16
      Case Else
        'MISC
        j = 15
    End Select

    aa(0) = coefA0(j)
    aa(1) = coefA1(j)
    aa(2) = coefA2(j)
    aa(3) = coefA3(j)
    aa(4) = coefA4(j)

    'Cubic foot volume to the minimum cubic top
    CUFTTop = MinCUFTTop
    ' A zero or negative height gives zero cubic volume instead of dividing by zero.
    If pHt > 0 Then
      Q = Diob ^ 2 / (aa(0) + aa(1) / pHt)
      QZ = (CUFTTop / Diob) ^ 2 * (1 + HtAdjust / pHt)
      CUFT = Q * (aa(2) + aa(3) * QZ + aa(4) * QZ ^ 2)
    Else
      CUFT = 0
    End If
    CalcCUFTVolume = Math.Round(CUFT, 2)

    'Board foot volume to the minimum board foot top
    BDFTTop = MinBDFTTop
    ' Board feet need DBH strictly above the minimum, so a tree exactly at the board-foot minimum
    ' gets zero, and a zero board-foot top also gives zero.
    If Diob > MinBDFTDBH Then
      If pHt > 0 And BDFTTop > 0 Then
        Q = Diob ^ 2 / (aa(0) + aa(1) / pHt)
        TZ = (BDFTTop / Diob) ^ 2 * (1 + HtAdjust / pHt)
        BDFT = Q * (bb(0) + bb(1) * TZ + bb(2) * TZ ^ 2)
      Else
        BDFT = 0
      End If
    Else
      BDFT = 0
    End If
    CalcBDFTVolume = Math.Round(BDFT, 2)

  End Sub
  ''' <summary>
  ''' Runs two volume calculations and one biomass calculation on fresh calculators. The first uses
  ''' the board-foot lengths and BDHT as primary top height and copies only the board-foot elements;
  ''' the second uses the cubic settings and CUHT and copies the cubic elements. The cubic total
  ''' then feeds the biomass calculator, whose eight green weights go to BioMass. A failed volume
  ''' run is reported and leaves its array elements unchanged; the method reads CurrentTree and
  ''' CurrentPlot directly.
  ''' </summary>
  Private Sub NationalVolumeLibraryEquation(merchantabilitySpecifications As ISpeciesMerchSpecs, dbh As Single, drc As Single, ht As Single, CUHT As Single, BDHT As Single, MTOPP As Single,
                          MTOPS As Single, ByRef Volumes As Single(), ByRef BioMass As Single(), ByRef iStemCount As Integer)

    'Get current volume library parameters for the tree species

    Dim natParameters = Processor.GetNatVolParameters(CurrentTree.SpeciesCode)

    Dim calculator = GetVolumeCalculator()
    PopulateUSFSVolumeCalculator(calculator, natParameters)
    ' Woodland species replace DBH with the root collar diameter for the rest of the method,
    ' including the board-foot minimum test and the biomass DBH.
    If CurrentTree.IsWoodlandSpecies(merchantabilitySpecifications) Then dbh = drc

    With calculator
      ' The rules value is read, changed and assigned back as a whole, keeping everything
      ' PopulateUSFSVolumeCalculator set except the minimum and merchantable lengths.
      Dim merchRules As MerchantabilityRules = .MerchantabilityRules
      merchRules.minlen = natParameters.MerchantabilityRulesMinimumLengthBdFt  'minimum saw log length for board foot calculation
      merchRules.merchl = natParameters.MerchantabilityRulesMerchantableLengthBdFt  'merchantable log length for board foot calculation
      .MerchantabilityRules = merchRules
      .VolumeEquation = natParameters.VolumeEquation
      .Forest = natParameters.Forest
      .MinimumTopDIBHeightPrimary = BDHT ' height corresponding to the MTOPP minimum top diameter inside bark
      .MinimumTopDIBPrimary = MTOPP 'minimum top diameter inside bark
      .MinimumTopDIBSecondary = MTOPS
      ' If the species is multistemmed change the formclass to Zero
      If iStemCount > 1 And Not .VolumeEquation.Contains("BEHW") Then
        .GirardFormClass = 0
      ElseIf iStemCount = 1 And Not .VolumeEquation.Contains("BEHW") Then
        .GirardFormClass = 1
      End If

      .DBHOutsideBark = dbh
      .DRCOutsidBark = drc
      .TotalTreeHeight = ht

      .Calculate(calculator.MerchantabilityRules)

      If .ErrorCode = 0 Then
        'BdFt only calculations transferred to respective output arrays
        If dbh >= merchantabilitySpecifications.BDFT_Min_DBH Then
          Volumes(1) = .TreeVolumes(1)
          Volumes(2) = .TreeVolumes(2)
          Volumes(9) = .TreeVolumes(9)
          Volumes(10) = .TreeVolumes(10)
          Volumes(11) = .TreeVolumes(11)
          Volumes(12) = .TreeVolumes(12)
        End If
      Else
        OnStepProcessing(String.Format("{0}Board foot volume calculation error: {1}", Space(9), .ErrorCode.ToString))
      End If
    End With

    'Calculate Cubic Foot volume

    Dim CuFTTotVol As Single

    ' A second calculator keeps the board-foot settings of the first run from carrying into the
    ' cubic run.
    Dim calculatorCuFt = GetVolumeCalculator()
    PopulateUSFSVolumeCalculator(calculatorCuFt, natParameters)
    With calculatorCuFt
      ' In region 8 the third character of the equation is replaced by 0, so an equation written
      ' XY1ABC becomes XY0ABC; this needs an equation of at least three characters.
      If .Region.Equals(8) Then
        .VolumeEquation = String.Format("{0}0{1}", natParameters.VolumeEquation.Substring(0, 2) _
                                                                      , natParameters.VolumeEquation.Substring(3))
      Else
        .VolumeEquation = natParameters.VolumeEquation
      End If

      If .Region.Equals(9) Then
        ' For region 9 equations containing "CLKE", a tree below the board-foot minimum is
        ' calculated with product code "02" and a 0.5 stump instead of the parameter values.
        If .VolumeEquation.Contains("CLKE") Then
          If dbh < merchantabilitySpecifications.BDFT_Min_DBH Then
            .ProductCode = "02"
            .Stump = 0.5
          End If
        End If

      ElseIf Not .Region.Equals(8) Then
        .VolumeEquation = natParameters.VolumeEquation
      End If

      'set merch rules to supplied value
      Dim merchRules As MerchantabilityRules = .MerchantabilityRules
      merchRules.minlen = natParameters.MerchantabilityRulesMinimumLengthCuFt  'minimum log length for cubic foot calculation
      merchRules.merchl = natParameters.MerchantabilityRulesMerchantableLengthCuFt  'merchantable log length for cubic foot calculation
      .MerchantabilityRules = merchRules
      ' If the species is multistemmed change the formclass to Zero
      If iStemCount > 1 And Not .VolumeEquation.Contains("BEHW") Then
        .GirardFormClass = 0
      ElseIf iStemCount = 1 And Not .VolumeEquation.Contains("BEHW") Then
        .GirardFormClass = 1
      End If

      .DBHOutsideBark = dbh
      .DRCOutsidBark = drc
      .TotalTreeHeight = ht
      ' The cubic run uses the cubic merchantable height as primary top height where the
      ' board-foot run used BDHT.
      .MinimumTopDIBHeightPrimary = CUHT

      .Calculate(.MerchantabilityRules)
      If .ErrorCode = 0 Then
        ' The total cubic volume is also kept for the biomass calculation; if this run fails it
        ' stays zero and biomass is computed from zero volume.
        Volumes(0) = .TreeVolumes(0)

        CuFTTotVol = .TreeVolumes(0)

        Volumes(3) = .TreeVolumes(3)
        Volumes(4) = .TreeVolumes(4)
        Volumes(5) = .TreeVolumes(5)
        Volumes(6) = .TreeVolumes(6)
        Volumes(7) = .TreeVolumes(7)
        Volumes(8) = .TreeVolumes(8)
        Volumes(13) = .TreeVolumes(13)
        Volumes(14) = .TreeVolumes(14)
      Else
        OnStepProcessing(String.Format("{0}Cubic foot volume calculation error: {1}", Space(9), .ErrorCode.ToString))
      End If
    End With

    ' BioMass calculation
    Dim calculatorBioM = GetBiomassCalculator()
    With calculatorBioM
      .Region = natParameters.Region
      .Forest = natParameters.Forest
      .DBHob = dbh
      .Species = CurrentTree.SpeciesCode
      ' The biomass equation name is the same for all species, while region, forest and species
      ' come from the tree and its parameters.
      .BioMassEquation = "BRN122STT12D"
      .VolumeInput = CuFTTotVol
      .HtTot = ht

      ' A failing biomass calculation is reported with each broken check the calculator lists, and
      ' processing goes on; the BioGreen values are copied afterwards whether or not Calculate
      ' succeeded.
      Try
        .Calculate()
      Catch ex As Exception
        Dim sb As New System.Text.StringBuilder
        For Each brokenErrorCheck As Quarara.Business.Validation.Core.IBrokenErrorCheck In .BrokenErrorChecks
          sb.AppendFormat("{0}{1} - {2}", Space(9), brokenErrorCheck.FieldName, brokenErrorCheck.Description)
          sb.AppendLine()
        Next
        OnStepProcessing(ProcessEventArgsMessage.Show, String.Format("{0}Unable to calculate BioMass for species {1} of tree {2} on plot {3}.{5}{4} ", Space(6), CurrentTree.SpeciesCode, CurrentTree.TreeNumber, CurrentPlot.PlotNumber, sb, Environment.NewLine))
      End Try
      BioMass(0) = .BioGreen(0)
      BioMass(1) = .BioGreen(1)
      BioMass(2) = .BioGreen(2)
      BioMass(3) = .BioGreen(3)
      BioMass(4) = .BioGreen(4)
      BioMass(5) = .BioGreen(5)
      BioMass(6) = .BioGreen(6)
      BioMass(7) = .BioGreen(7)
    End With

  End Sub

  ''' <summary>
  ''' Builds the merchantability rules from the species parameters and sets the calculator's flags
  ''' and tree-level parameters from the same record, so both volume runs start from the same base.
  ''' The minimum and merchantable lengths are not set here; the caller fills them in for each run.
  ''' </summary>
  Private Sub PopulateUSFSVolumeCalculator(calculator As USFSVolumeCalculator, natParameters As ISpeciesNationalVolumeParameters)

    'Set merch rules from NatVol database table
    Dim rules As MerchantabilityRules
    ' rules is declared without New and filled field by field before being assigned to the
    ' calculator at the end.
    With rules
      .cor = natParameters.MerchantabilityRulesCorrectionFactor
      .evod = natParameters.MerchantabilityRulesEvenOdd
      .opt = natParameters.MerchantabilityRulesOptionalVariable
      .maxlen = natParameters.MerchantabilityRulesMaximumLength
      .mtopp = natParameters.MerchantabilityRulesMinimumTopDiaInsideBarkPrimary
      .mtops = natParameters.MerchantabilityRulesMinimumTopDiaInsideBarkSecondary
      .stump = natParameters.MerchantabilityRulesStumpHeight
      .trim = natParameters.MerchantabilityRulesTrimAllowance
      .btr = natParameters.MerchantabilityRulesBarkThicknessRatio
      .minlent = natParameters.MerchantabilityRulesMinimumLengthReqForTopwood 'minimum topwood length
      .dbhtbh = natParameters.MerchantabilityRulesDoubleBarkThicknessBreastHeight 'double bark thickness at breast height
      .minbfd = natParameters.MerchantabilityRulesMinimumDBHtoCalcBoardFoot 'minimum dbh ob to calculate board feet
    End With

    'Volume calculation Flags and misc parameters
    With calculator
      .BoardFootVolumeFlag = natParameters.BoardFootVolumeFlag
      .CordwoodVolumeFlag = natParameters.CordwoodVolumeFlag
      .CubicFootVolumeFlag = natParameters.CubicFootVolumeFlag
      .CubicVolumeTotalFlag = natParameters.TotalCubicVolumeFlag
      .VolumeSecondaryFlag = natParameters.VolumeFlagSecondary
      .FlewellingAverageZFirst = natParameters.FlewellingAverageZPrimary
      .FlewellingAverageZSecond = natParameters.FlewellingAverageZSecondary
      .StandBasalArea = natParameters.StandBasalArea
      .BarkThicknessRatio = natParameters.BarkThicknessRatio
      .ContractSpecies = natParameters.ContractSpecies
      .DBHDoubleBarkThickness = natParameters.DoubleBarkThickness
      .GirardFormClass = natParameters.GirardFormClass
      .CruiseType = natParameters.CruiseType
      .StandSiteIndex = natParameters.StandSiteIndex
      .ReferenceHeight = natParameters.ReferenceHeight
      .FirstLiveLimbHeight = natParameters.HeightFirstLiveLimb
      .HeightType = natParameters.HeightType
      .Live = natParameters.LiveFlag
      .Stump = natParameters.StumpHeight
      .MinimumTopDIBHeightPrimary = natParameters.HeightMinimumTopDOBPrimary
      .MinimumTopDIBHeightSecondary = natParameters.HeightMinimumTopDOBSecondary
      .UpperStemDiameterFirst = natParameters.UpperStemDiameterPrimary
      .UpperStemDiameterSecond = natParameters.UpperStemDiameterSecondary
      .UpperStemHeightFirst = natParameters.UpperStemHeightPrimary
      .UpperStemHeightSecond = natParameters.UpperStemHeightSecondary
      .Region = natParameters.Region
      .Forest = natParameters.Forest
      .ProductCode = natParameters.ProductCode
      .MerchantabilityRules = rules
    End With
  End Sub

  ''' <summary>
  ''' Each call returns a new calculator, so no settings or results carry over between runs or
  ''' trees.
  ''' </summary>
  Private Function GetVolumeCalculator() As USFSVolumeCalculator

    Return New USFSVolumeCalculator()

  End Function

  Private Function GetBiomassCalculator() As USFSBiomassCalculator
    Return New USFSBiomassCalculator()
  End Function
#End Region

End Class
