' Runs one calculation pass over a chosen list of inventory plots and writes a text report, an
' error report and, when asked, fixed-layout export files. ProcessData_Main drives the pass. It
' reads lookup tables once, then takes each plot through plot-level steps, each tree through an
' ordered chain of calculation routines, and each regeneration record through its own routines,
' before it writes the plot summary. Entries of the processChecked flag array pick the steps, and
' index 18 switches on a fixed subset. GetPerAcreExpansion, ReadHrvDiaGrowth, WriteCFIRefRecord
' and GenBLKData supply or finish that pass. ReadNatVolParms, ProcessMakePlotTable,
' GetIncludedTreeCode and CheckIncludedTree fill caller arrays, tables or ByRef outputs, and the
' driver does not call them.
Imports System
Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports Quarara.Core.UI.IModuleController
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.Inventory.TreeTrackingType
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Core
Imports Quarara.Core.UI.WinForms

Public Module mod00_ProcessData

    ''' <summary>
    ''' Every use of controller casts it to VALSAVIKController, so any other implementation throws
    ''' InvalidCastException at the first cast. Each plotList item must be an IPlotNumberListItem.
    ''' processChecked must reach index 18. The array is shared with the caller, so the flags this
    ''' routine switches on stay set after it returns.
    ''' </summary>
    Public Sub ProcessData_Main(ByVal controller As Quarara.Core.UI.IModuleController, _
                                ByVal plotList As System.Collections.IList, _
                                ByVal processChecked() As Boolean)
        Dim RadioDefaultMeasure As Boolean
        Dim DeleteVarData As Boolean
        Dim ReplaceZeroHgts As Boolean
        Dim CFIPlotReferenceDataFile As StreamWriter
        Dim CFIPlotTreeDataFile As StreamWriter
        Dim CFIBinaryDataFile As BinaryWriter
        Dim BinFileExt As String
        Dim NoDataExp As Boolean
        Dim Plotfile As VALSAVIKTextReport = Nothing
        ' If the first attempt to open the run report throws, a second attempt is made on the same
        ' OutputFile. A second failure propagates before any other file, dialog or connection
        ' exists. The writer opens with append False, so each run replaces the previous report.
        Try
            Plotfile = New VALSAVIKTextReport(New StreamWriter(CType(controller, VALSAVIKController).OutputFile, False, Encoding.UTF8), 80)
        Catch
            If Plotfile IsNot Nothing Then Plotfile.Close()
            Plotfile = New VALSAVIKTextReport(New StreamWriter(CType(controller, VALSAVIKController).OutputFile, False, Encoding.UTF8), 80)
        End Try

        Dim Errorfile As VALSAVIKTextReport = Nothing
        ' The error report is truncated in the same way at the start of every run.
        ' PopulateDBH_Main, Calc_TreeHeight, TreeVol_Main and ConvertDMRating receive it together
        ' with the run report.
        Errorfile = New VALSAVIKTextReport(New StreamWriter(CType(controller, VALSAVIKController).ErrFile, False, Encoding.UTF8), 80)
        Dim RegenMeth As Integer
        Dim CalcNormFlag As Boolean
        Dim LovelyCalcNorm As String

        Plotfile.WriteLine("At Start")

        ' The value starts as "Calc" and changes to "Norm" only through the dialog below.
        ' WriteCFIRefRecord treats any value other than "Calc" as the normalized layout.
        LovelyCalcNorm = "Calc"

        Dim objectService As Business.Valsavik.IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade

        Dim progressDialog As New ProgressDialogForm()

        Dim ReadPCodeTable As Boolean
        Dim ReadTLensTable As Boolean
        Dim CurrentTreeCycle As Integer
        Dim LastTreeCycle As Integer
        Dim CFIBlockDataFileName As String = Nothing
        Dim TreeCount As Integer = 0
        ' Species codes index this array directly, so codes from 0 to 1000 fit. ReadHrvDiaGrowth
        ' fills it, and PopulateDBH_Main receives it.
        Dim HarvDiaGrowth(1000) As Single
        Dim NatVolParms(100, 41) As String
        Dim aFVSVEqs(4, 66, 9) As String
        Dim aFVSPCodes(20, 3) As String
        ' The bounds -1,-1 make an array with zero length in both dimensions. It is handed to the
        ' FVS routines unchanged.
        Dim aFVSStrs(-1, -1) As String
        Dim cnout As OleDbConnection = Nothing
        Dim strCodeMarker As String = ""
        Dim strTempRec As String = ""
        Dim PeriodExpFac(10) As Single
        Dim ProjectReservation As String = ""
        Dim FVSVolStart As Integer = 0
        Dim FVSVolEnd As Integer = 0
        Dim J As Integer

        For J = 1 To 1000
            HarvDiaGrowth(J) = 0
        Next
        '==========================================================
        'Initialize
        '==========================================================
        Dim CurrentPrepStep As Integer
        Dim CurDir As System.Windows.Forms.Cursor
        'Save current cursor
        CurDir = System.Windows.Forms.Cursor.Current
        'Change cursor to a hourglass while we wait
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' All of this work runs on the UI thread. Each DoEvents after a progress change lets the
        ' dialog repaint and lets its Cancel button register.
        System.Windows.Forms.Application.DoEvents()
        progressDialog.Text = "Processing Plots"
        progressDialog.PrimaryProgressBar.Minimum = 0
        ' The range 0 to 3 covers the three preparation steps. The bar is given the plot count as
        ' its range just before the plot loop.
        progressDialog.PrimaryProgressBar.Maximum = 3
        progressDialog.SecondaryLabel.Text = String.Empty
        progressDialog.Show()
        System.Windows.Forms.Application.DoEvents()
        Plotfile.WriteLine("#1a")
        'Tree growth selection
        Dim UseTreeGrow As String = "N"
        Dim CurrentGroup As String
        ' Mid returns whatever part of the first two characters exists. This prefix decides the
        ' harvest-growth prompt, the binary file extension and which tree and regeneration export
        ' writers run.
        CurrentGroup = Mid(CType(controller, VALSAVIKController).ProjectReservationCode, 1, 2)
        Dim YearCFIDataR5 As Integer
        Dim TreeTracking As TreeTrackingType
        If CurrentGroup = "0P" Then
            Dim Growmsg As String = "Growth on Harvest Trees (y/n)"
            Dim GrowTitle As String = "Harvest Growth"
            Dim GrowDefault As String = "Y"
            ' Display message, title, and default value.
            UseTreeGrow = UCase(InputBox(Growmsg, GrowTitle, GrowDefault))
            If UseTreeGrow = "" Then UseTreeGrow = GrowDefault
        End If
        ' Index 18 forces on indexes 0, 1, 3, 4, 5, 6, 7, 8, 10 and 14. Indexes 2, 9, 11, 12, 13,
        ' 15, 16 and 17 keep whatever the caller passed.
        If processChecked(18) = True Then
            processChecked(0) = True
            processChecked(1) = True
            processChecked(3) = True
            processChecked(4) = True
            processChecked(5) = True
            processChecked(6) = True
            processChecked(7) = True
            processChecked(8) = True
            processChecked(10) = True
            processChecked(14) = True
        End If
        '-----------------------------------------
        Plotfile.WriteLine("#1b")
        Dim frmCN As New CalcorNorm
        ' The choice dialog appears only for export runs (index 15). "Norm" is chosen only when
        ' the user clicks OK with CheckBox2 checked. Cancel, or OK with the box unchecked, keeps
        ' "Calc".
        If processChecked(15) = True Then
            If frmCN.ShowDialog() = DialogResult.OK Then
                If frmCN.CheckBox2.Checked = True Then
                    LovelyCalcNorm = "Norm"
                End If
            End If
        End If

        ' This connection serves only the one-time lookup reads. It closes at End Using, before
        ' any plot is touched. The plot loop opens its own connection later.
        Using cn = New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
            cn.Open()
            If processChecked(16) = True Then
                Plotfile.WriteLine("#1d")
                ' These lookup reads must run before the plot loop. The same aFVS arrays and the
                ' FVSVolStart/FVSVolEnd values are later passed to Gen_FVS_StandInit,
                ' Gen_FVS_TreeInit and Gen_FVS_TreeInitRegen.
                Call mod17_GenFVSDb.ReadFVSInitialization(cn, controller, _
                                                          aFVSVEqs, aFVSPCodes, _
                                                          aFVSStrs, _
                                                          FVSVolStart, FVSVolEnd)
                Plotfile.WriteLine("#1d")
            End If
            ' The returned 11-slot array replaces the local one. PerAcre_Plot, PerAcre_Tree and
            ' PopulateRegeneration all receive it.
            PeriodExpFac = GetPerAcreExpansion(cn, controller)
            If processChecked(1) = True Then
                ' Harvest growth is loaded only with index 1, because PopulateDBH_Main is the only
                ' routine here that receives HarvDiaGrowth.
                ReadHrvDiaGrowth(cn, HarvDiaGrowth)
            End If

            '==========================================================
            'Read in Growth Coefficents  -- go by DataSeqNum so no need to read
            '==========================================================
            ProjectReservation = CType(controller, VALSAVIKController).ProjectReservationCode
            Plotfile.WriteLine("Call LANDFIRE")
            If processChecked(17) = True Then
                Plotfile.WriteLine("Call LANDFIREMAin")
                ' Gen_LANDFIREMain is called before LoadLANDFIRECodes. The same cnout variable is
                ' later passed to every per-plot, per-tree and per-regeneration LANDFIRE call.
                Call mod18_GenLANDFIRE.Gen_LANDFIREMain(cn, cnout, controller)
                Plotfile.WriteLine("Call LoadLANDFIRECodes")
                Call mod18_GenLANDFIRE.LoadLANDFIRECodes(cn, controller, ProjectReservation, cnout, Plotfile)
            End If
        End Using


        '==========================================================
        'Begin Processing the Data
        '==========================================================
        CurrentPrepStep = 1

        Plotfile.WriteLine("#3")
        progressDialog.PrimaryLabel.Text = String.Format("Preparation Step  {0} of {1}", CurrentPrepStep, 3)
        progressDialog.SecondaryLabel.Text = "Retrieving project information"
        progressDialog.SecondaryProgressBar.Value = 0
        progressDialog.SecondaryProgressBar.Maximum = 2

        '==========================================================
        'Step 2:  Get Miscellaneous
        '==========================================================
        Plotfile.WriteLine("#4")
        With objectService
            ' The current measurement period year becomes the period key for the rest of the run.
            ' It drives the tree diagnostic line, SetPlotDates, the LANDFIRE and fuels calls, and
            ' the filter on regeneration FVS records.
            YearCFIDataR5 = .MeasurementPeriods.CurrentMeasurementPeriod.PeriodYear
            progressDialog.SecondaryProgressBar.Value = 1
            System.Windows.Forms.Application.DoEvents()

            ' The project's tree-tracking setting is read once and passed unchanged to almost
            ' every tree and regeneration routine.
            TreeTracking = .ProjectTreeTracking
            progressDialog.SecondaryProgressBar.Value = 2
        End With

        Plotfile.WriteLine("#5")
        progressDialog.PrimaryProgressBar.Value = CurrentPrepStep
        System.Windows.Forms.Application.DoEvents()
        Plotfile.WriteLine("After Step 2")
        '==========================================================
        ' Step 3 : Make arrays of plots to process
        '==========================================================
        CurrentPrepStep = 2
        progressDialog.PrimaryLabel.Text = String.Format("Preparation Step  {0} of {1}", CurrentPrepStep, 3)
        progressDialog.SecondaryProgressBar.Value = 0

        ' The plot GUIDs collected here later become the IDAcceptList filter. That filter limits
        ' the process list to the plots the caller selected.
        Dim PlotIDList As List(Of Guid) = New List(Of Guid)
        Dim currentCount As Integer = 0
        For Each plot As Quarara.Business.Valsavik.Inventory.IPlotNumberListItem In plotList
            currentCount += 1
            progressDialog.SecondaryLabel.Text =
            String.Format("Preparing Plot List  {0} of {1}", currentCount, plotList.Count)
            progressDialog.SecondaryProgressBar.Maximum = plotList.Count
            PlotIDList.Add(plot.PlotID)
            progressDialog.SecondaryProgressBar.Value = currentCount
            System.Windows.Forms.Application.DoEvents()
        Next

        If processChecked(16) = True Then
            ' FVSDeletePlot runs for the whole selection before any plot is processed, so it
            ' always precedes Gen_FVS_StandInit and Gen_FVS_TreeInit.
            Using cn As OleDbConnection = New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
                cn.Open()
                Plotfile.WriteLine("Call Delete FVS Plot")
                Call mod17_GenFVSDb.FVSDeletePlot(controller, plotList, Plotfile)
            End Using
        End If

        progressDialog.PrimaryProgressBar.Value = CurrentPrepStep
        System.Windows.Forms.Application.DoEvents()

        Plotfile.WriteLine("#1")

        '==========================================================
        'Step 4:  Read and load expansion values for each Cycle
        '==========================================================
        CurrentPrepStep = 3
        progressDialog.PrimaryLabel.Text = String.Format("Preparation Step  {0} of {1}", CurrentPrepStep, 3)
        progressDialog.SecondaryLabel.Text = "Retrieving per-acre expansion values"
        progressDialog.SecondaryProgressBar.Maximum = 1
        progressDialog.SecondaryProgressBar.Value = 1
        progressDialog.PrimaryProgressBar.Value = CurrentPrepStep
        System.Windows.Forms.Application.DoEvents()
        '==========================================================
        'Initialize
        '==========================================================
        CFIPlotReferenceDataFile = Nothing
        CFIPlotTreeDataFile = Nothing
        CFIBinaryDataFile = Nothing
        ' On any exception past this point, the Catch block closes both reports, the dialog and
        ' any open export writer. It then rethrows with a bare Throw, which keeps the original
        ' exception and stack trace.
        Try

        If processChecked(15) = True Then
            Dim strDirect As String = CType(controller, VALSAVIKController).DBDirectory 'Mod for control
            ' DBDirectory is joined to the name with no separator added, so it must already end
            ' with one. For reservation code "0P12" the files are 0P12_CFI.REF, 0P12_CFI.TXT and
            ' 0P12_CFI.NTU.
            Dim BlKNam As String = CType(controller, VALSAVIKController).ProjectReservationCode & "_CFI"
            Dim BinName As String
            ' The extension follows the same prefix split that later picks EasternTUN, NWRO_TUN or
            ' WesternTUN. Binary output therefore always goes to the file named for its writer
            ' family.
            Select Case CurrentGroup
                Case "0F", "0S", "0A"
                    BinName = ".ETU"
                Case "0P"
                    BinName = ".NTU"
                Case Else
                    BinName = ".WTU"
            End Select

            CFIPlotReferenceDataFile = New StreamWriter(strDirect & BlKNam & ".REF")
            CFIPlotTreeDataFile = New StreamWriter(strDirect & BlKNam & ".TXT")
            ' FileMode.Create truncates an existing binary file, and the two StreamWriters
            ' overwrite their files. The .BLK name is only computed here. GenBLKData writes that
            ' file after the plot loop.
            CFIBinaryDataFile = New BinaryWriter(File.Open(strDirect & BlKNam & BinName, FileMode.Create))
            CFIBlockDataFileName = String.Concat(strDirect, BlKNam, ".BLK")
        End If
        Dim BeginTimer As Date
        Dim PlotTimer As Date
        Dim PlotCount As Integer
        ' This array accumulates per-plot totals. Calc_PlotSummAddTree and Calc_PlotSummAddRegn
        ' add to it, Calc_PlotSummSave stores it, and it is cleared at the start of every plot.
        Dim StandHistory(10, 4, 16) As Double
        ' The time is taken once. Every plot header below prints this run start time, not the time
        ' that plot began.
        BeginTimer = TimeOfDay
        PlotTimer = TimeOfDay


        '==========================================================
        'Step 5:  Loop through reading each plot for the current cycle
        '              and processing its trees.
        '==========================================================
        PlotCount = 0
        progressDialog.PrimaryProgressBar.Maximum = plotList.Count
        progressDialog.PrimaryProgressBar.Value = 0
        ' NextItem returns Nothing once the accepted plots are exhausted, which ends the loop. The
        ' Using block disposes the list even when an exception escapes.
        Using processList As IProcessList = objectService.GetPlotProcessList()
            processList.IDAcceptList = PlotIDList

            Dim currentPlot As IPlot = CType(processList.NextItem(), IPlot)
            Dim NumberTreesOnPlot, CurrentRegenCount As Integer
            Dim CurrentTreeCount, TreeRowCount As Integer
            Dim ProcessPlotTrees As Boolean
            Dim ProcessRegenTrees As Boolean
            Dim ProcessRegen As Boolean
            Dim NoBlkFileYet As Boolean

            ' One connection stays open for the whole loop. The FVS, LANDFIRE, volume and
            ' summary-save routines all share it.
            Using cn2 As OleDbConnection = New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
                cn2.Open()

                Do Until currentPlot Is Nothing
                    ' Cancel is checked only between plots, so a plot that is under way always
                    ' finishes. After a cancel, the post-loop steps still run on the plots already
                    ' done, including the FVS index and the .BLK file.
                    If progressDialog.Canceled = True Then
                        Exit Do
                    End If
                    PlotCount = PlotCount + 1
                    CurrentTreeCount = 0
                    progressDialog.PrimaryLabel.Text = String.Format("Plots  {0} of {1}", PlotCount, plotList.Count)
                    progressDialog.SecondaryLabel.Text = String.Empty
                    progressDialog.SecondaryProgressBar.Value = 0
                    System.Windows.Forms.Application.DoEvents()

                    ' StandHistory is cleared so one plot's summary totals never carry into the
                    ' next plot.
                    For i As Integer = 1 To 10
                        For j = 0 To 4
                            For k As Integer = 0 To 14
                                StandHistory(i, j, k) = 0
                            Next
                        Next
                    Next

                    ' The report's page count, line count and tab position restart for each plot,
                    ' so each plot section begins fresh.
                    Plotfile.ResetPageCount()
                    Plotfile.ResetLineCount()
                    Plotfile.TabPosition = 0
                    Plotfile.WriteLine("")
                    Plotfile.WriteLine("Plot" & currentPlot.PlotNumber.ToString & " Start time: " & BeginTimer.ToString)
                    Plotfile.WriteLine("")

                    '==========================================================
                    ' Calculate the per-Acre Expansion factor for this plot.
                    '==========================================================
                    If processChecked(2) = True Then
                        Call PerAcre_Plot(PeriodExpFac, currentPlot, NoDataExp)
                    End If
                    If processChecked(16) = True Then
                        Call Gen_FVS_StandInit(cn2, controller, currentPlot, FVSVolStart, FVSVolEnd, CurrentGroup, aFVSVEqs, aFVSPCodes, aFVSStrs, Plotfile)
                    End If
                    If processChecked(17) = True Then
                        Call GenLANDFIRE_1Plot(cn2, cnout, controller, currentPlot, YearCFIDataR5, ProjectReservation, Plotfile)
                    End If
                    If processChecked(11) = True Then
                        Call SI_Main(controller, currentPlot, Plotfile)
                    End If
                    If processChecked(13) = True Then
                        Call Fuels_Calc_Transects(controller, currentPlot, YearCFIDataR5, Plotfile)
                    End If
                    ' SetPlotDates runs for every plot whatever the flags are.
                    Call mod21_PlotDates.SetPlotDates(controller, currentPlot, YearCFIDataR5, Plotfile)

                    ' This flag guarantees exactly one reference line per plot in export runs. The
                    ' first tree writes it. If there is no tree, the first regeneration record
                    ' writes it. If there is neither, the fallback after the regeneration loop
                    ' writes it.
                    NoBlkFileYet = True

                    ' Plots with no trees skip the tree chain, but the regeneration loop and the
                    ' reference-line fallback still run for them.
                    If currentPlot.PlotTrees.Count > 0 Then
                        progressDialog.SecondaryProgressBar.Maximum = currentPlot.PlotTrees.Count
                        Dim tempSpecMerchSpecs As SpeciesMerchSpecs = Nothing
                        Using treeList As IProcessList = CType(controller, VALSAVIKController).BusinessFacade.GetTreeCalculationList(currentPlot.PlotKey)
                            Dim currentTree As ITree = CType(treeList.NextItem(), ITree)
                            Do Until currentTree Is Nothing
                                CurrentTreeCount += 1
                                TreeCount += 1
                                progressDialog.SecondaryLabel.Text = String.Format("Trees  {0} of {1}", CurrentTreeCount, currentPlot.PlotTrees.Count)
                                ' The flag is cleared before this tree's routines receive it, so a
                                ' value set for an earlier tree does not carry over.
                                NoDataExp = False
                                Plotfile.WriteLine("Tree: " & currentTree.TreeKey.ToString)

                                ' The count field holds the running TreeCount across all plots. If
                                ' earlier plots used 12 trees and regeneration records, the first
                                ' tree here writes " 00013".
                                If processChecked(15) = True And NoBlkFileYet = True Then
                                    NoBlkFileYet = False
                                    Call WriteCFIRefRecord(controller, CFIBlockDataFileName, currentPlot, currentTree, TreeCount, _
                                         LovelyCalcNorm, CFIPlotReferenceDataFile, objectService)
                                End If
                                ' Species merchantability settings are built fresh for each tree's
                                ' species and plot. Every height, form-class, volume and summary
                                ' call for this tree uses them.
                                tempSpecMerchSpecs = New SpeciesMerchSpecs(controller, "Total_Height", currentTree.SpeciesCode, currentPlot)
                                ' ClearCalcFields runs first so the later steps start from cleared
                                ' calculated fields, not from values left by a previous run.
                                If processChecked(0) = True Then
                                    Call ClearCalcFields(currentTree)
                                End If
                                If processChecked(1) = True Then
                                    Call PopulateDBH_Main(controller, currentPlot, currentTree, _
                                    TreeTracking, LovelyCalcNorm, tempSpecMerchSpecs, NoDataExp, _
                                    UseTreeGrow, HarvDiaGrowth, Plotfile, Errorfile)
                                End If
                                If processChecked(2) = True Then
                                    Call PerAcre_Tree(PeriodExpFac, currentTree, NoDataExp)
                                End If
                                If processChecked(3) = True Then
                                    Call Calc_TreeDefect(currentTree, TreeTracking, LovelyCalcNorm, NoDataExp)
                                End If
                                If processChecked(4) = True Then
                                    Call Calc_TreeHeight(controller, currentPlot, currentTree, _
                                    TreeTracking, tempSpecMerchSpecs, "TotalHeight", "CalcTotalHeight", Plotfile, Errorfile)
                                End If
                                If processChecked(5) = True Then
                                    ' The merchantable-height and form-class steps run only for
                                    ' trees that carry the matching calculated field. They call
                                    ' Calc_TreeHeight with a different measured and calculated
                                    ' field pair each time.
                                    If currentTree.HasCalculatedField("CalcBDFTHeight") = True Then
                                        Call Calc_TreeHeight(controller, currentPlot, currentTree, _
                                        TreeTracking, tempSpecMerchSpecs, "BDFTMerchHeight", "CalcBDFTHeight", Plotfile, Errorfile)
                                    End If
                                End If
                                If processChecked(6) = True Then
                                    If currentTree.HasCalculatedField("CalcCUFTHeight") = True Then
                                        Call Calc_TreeHeight(controller, currentPlot, currentTree, _
                                        TreeTracking, tempSpecMerchSpecs, "CUFTMerchHeight", "CalcCUFTHeight", Plotfile, Errorfile)
                                    End If
                                End If
                                If processChecked(7) = True Then
                                    If currentTree.HasCalculatedField("CalcFormClass") = True Then
                                        Call Calc_FormClass(controller, currentPlot, currentTree, TreeTracking, tempSpecMerchSpecs, Plotfile)
                                    End If
                                End If

                                If processChecked(8) = True Then
                                    Call Tree_StandDensityIndex(currentTree)
                                End If
                                If processChecked(9) = True Then
                                    Call NormalizeTree(controller, currentPlot, currentTree, Plotfile, TreeTracking)
                                End If

                                ' Volume always receives the literal "Calc", whatever the user
                                ' chose in the dialog. The summary and export routines receive
                                ' LovelyCalcNorm.
                                If processChecked(10) = True Then
                                    Call TreeVol_Main(cn2, controller, currentPlot, currentTree, _
                                    TreeTracking, "Calc", tempSpecMerchSpecs, Plotfile, Errorfile)
                                End If

                                If processChecked(14) = True Then
                                    Call Calc_PlotSummAddTree(controller, currentPlot, currentTree, TreeTracking, LovelyCalcNorm, "Total_Height", tempSpecMerchSpecs, Plotfile, StandHistory, UseTreeGrow)
                                End If

                                ' The tree is saved before the diagnostic line and the export
                                ' writers, so those steps come after all calculation steps for
                                ' this tree.
                                currentTree.Save()
                                ' The diagnostic line lists tree number, CalcDBH, CalcCUFTHeight
                                ' and CalcBDFTHeight for the current period, separated by commas.
                                Plotfile.WriteLine(CStr(currentTree.TreeNumber) & "," & currentTree.CalculatedPeriods(YearCFIDataR5)("CalcDBH") & "," & currentTree.CalculatedPeriods(YearCFIDataR5)("CalcCUFTHeight") & "," & currentTree.CalculatedPeriods(YearCFIDataR5)("CalcBDFTHeight"))

                                If processChecked(15) = True Then
                                    ' The prefix split matches the one that chose the binary
                                    ' extension. Each tree goes to exactly one writer family,
                                    ' together with its plot position and in-plot tree position.
                                    Select Case CurrentGroup
                                        Case "0F", "0S", "0A"
                                            Call EasternTUN_Tree(controller, currentPlot, currentTree, TreeTracking, LovelyCalcNorm, "Total_Height", Plotfile, PlotCount, CurrentTreeCount, CFIPlotReferenceDataFile, CFIPlotTreeDataFile, CFIBinaryDataFile)
                                        Case "0P"
                                            Call NWRO_TUN_Tree(controller, currentPlot, currentTree, TreeTracking, LovelyCalcNorm, "Total_Height", Plotfile, PlotCount, CurrentTreeCount, CFIPlotReferenceDataFile, CFIPlotTreeDataFile, CFIBinaryDataFile)
                                        Case Else
                                            Call WesternTUN_Tree(controller, currentPlot, currentTree, TreeTracking, LovelyCalcNorm, "Total_Height", Plotfile, PlotCount, CurrentTreeCount, CFIPlotReferenceDataFile, CFIPlotTreeDataFile, CFIBinaryDataFile)
                                    End Select

                                End If
                                If processChecked(16) = True Then
                                    Call Gen_FVS_TreeInit(cn2, controller, TreeTracking, _
                                      FVSVolEnd, currentPlot, currentTree, aFVSVEqs, aFVSPCodes, _
                                      aFVSStrs, Plotfile)
                                End If
                                If processChecked(17) = True Then
                                    Call GenLANDFIRE_2Tree(cn2, cnout, controller, currentPlot, currentTree, YearCFIDataR5, ProjectReservation, Plotfile)
                                End If

                                ' ConvertDMRating runs for every tree, whatever the flags are, and
                                ' it runs after Save.
                                Call ConvertDMRating(controller, currentTree, tempSpecMerchSpecs, Plotfile, Errorfile)

                                TreeRowCount = currentTree.SpeciesCode
                                currentTree = CType(treeList.NextItem(), ITree)

                                progressDialog.SecondaryProgressBar.Value = CurrentTreeCount
                                System.Windows.Forms.Application.DoEvents()
                            Loop
                        End Using
                    End If

                    'This block processes the regeneration trees for the plot cycle.
                    progressDialog.SecondaryLabel.Text = "Regeneration"
                    progressDialog.SecondaryProgressBar.Value = 0
                    System.Windows.Forms.Application.DoEvents()
                    ' Regeneration runs for every plot, including plots with no trees. The
                    ' secondary bar is given the regeneration count as its range.
                    progressDialog.SecondaryProgressBar.Maximum = currentPlot.PlotRegen.Count
                    CurrentRegenCount = 0
                    Dim regenSpecMerchSpecs As SpeciesMerchSpecs
                    Using regenList As IProcessList = objectService.GetRegenProcessList(currentPlot.PlotKey)
                        Dim currentRegen As IRegen = CType(regenList.NextItem(), IRegen)
                        Do Until currentRegen Is Nothing
                            regenSpecMerchSpecs = Nothing
                            ' Regeneration records carry their species in LogElements, so it is
                            ' converted to Integer for the species settings.
                            regenSpecMerchSpecs = New SpeciesMerchSpecs(controller, "Total_Height", CType(currentRegen.LogElements("SpeciesCode"), Integer), currentPlot)

                            CurrentRegenCount += 1
                            TreeCount += 1
                            ' Each regeneration record reaches the export writers with tree
                            ' position 1. The shared TreeCount still advances so that count fields
                            ' stay unique across the run.
                            CurrentTreeCount = 1
                            If processChecked(12) = True Then
                                Call PopulateRegeneration(controller, currentPlot, currentRegen, PeriodExpFac)
                            End If
                            'Writing regeneration with the trees  CFI Default Change
                            If processChecked(15) = True Then
                                ' This is reached only when the plot had no trees. The line
                                ' matches WriteCFIRefRecord's "Calc" layout: a ten-digit plot
                                ' number, the running count, one year per period (zeroed when
                                ' status exceeds 3), one status per period (negatives become 0),
                                ' and GMP for every period after the first. Plot 42 with count 13,
                                ' periods 2005/2015, statuses 1/5 and GMP 10/10 gives "0000000042
                                ' 00013 2005 0000 0001 0005 0010".
                                If NoBlkFileYet = True Then
                                    NoBlkFileYet = False
                                    Dim CFIText As String = ""
                                    CFIText = CFIText & currentRegen.PlotNumber.ToString("0000000000")
                                    CFIText = CFIText & TreeCount.ToString(" 00000")
                                    For Each ProjectPeriod As IProjectPeriod In objectService.MeasurementPeriods
                                        Dim PeriodYr As Integer = ProjectPeriod.PeriodYear
                                        Dim PeriodCycle As Integer = CType(currentPlot.GetMeasurementForPeriod(PeriodYr, "PlotStatus"), Integer)
                                        If (PeriodCycle > 3) Then PeriodYr = 0
                                        CFIText = CFIText & PeriodYr.ToString(" 0000")
                                    Next ProjectPeriod

                                    For Each ProjectPeriod As IProjectPeriod In objectService.MeasurementPeriods
                                        Dim PeriodYr As Integer = ProjectPeriod.PeriodYear
                                        Dim PeriodCycle As Integer = CType(currentPlot.Measurements(PeriodYr)("PlotStatus"), Integer)
                                        If (PeriodCycle < 0) Then PeriodCycle = 0
                                        CFIText = CFIText & PeriodCycle.ToString(" 0000")
                                    Next ProjectPeriod
                                    Dim FirstGro As Boolean
                                    FirstGro = True
                                    For Each ProjectPeriod As IProjectPeriod In objectService.MeasurementPeriods
                                        Dim PeriodYr As Integer = ProjectPeriod.PeriodYear
                                        Dim LastGroYr As Integer = CType(currentPlot.Measurements(PeriodYr)("GMP"), Integer)
                                        If (LastGroYr < 0) Then LastGroYr = 0
                                        If (FirstGro = True) Then
                                            FirstGro = False
                                        Else
                                            CFIText = CFIText & LastGroYr.ToString(" 0000")
                                        End If
                                    Next ProjectPeriod
                                    CFIPlotReferenceDataFile.WriteLine(CFIText)
                                End If

                                ' The prefix is taken again from the reservation code. It splits
                                ' the same way as CurrentGroup, so trees and regeneration records
                                ' from one plot go to the same writer family.
                                If (Mid(CType(controller, VALSAVIKController).ProjectReservationCode, 1, 2) = "0F") Or (Mid(CType(controller, VALSAVIKController).ProjectReservationCode, 1, 2) = "0S") Or (Mid(CType(controller, VALSAVIKController).ProjectReservationCode, 1, 2) = "0A") Then
                                    Call EasternTUN_Regen(controller, currentPlot, currentRegen, TreeTracking, LovelyCalcNorm, "Total_Height", Plotfile, PlotCount, CurrentTreeCount, CFIPlotReferenceDataFile, CFIPlotTreeDataFile, CFIBinaryDataFile)
                                ElseIf (Mid(CType(controller, VALSAVIKController).ProjectReservationCode, 1, 2) = "0P") Then
                                    Call NWROTUN_Regen(controller, currentPlot, currentRegen, TreeTracking, LovelyCalcNorm, "Total_Height", Plotfile, PlotCount, CurrentTreeCount, CFIPlotReferenceDataFile, CFIPlotTreeDataFile, CFIBinaryDataFile)
                                Else
                                    Call WesternTUN_Regen(controller, currentPlot, currentRegen, TreeTracking, LovelyCalcNorm, "Total_Height", Plotfile, PlotCount, CurrentTreeCount, CFIPlotReferenceDataFile, CFIPlotTreeDataFile, CFIBinaryDataFile)
                                End If
                            End If

                            If processChecked(14) = True Then
                                Call Calc_PlotSummAddRegn(controller, currentPlot, currentRegen, TreeTracking, LovelyCalcNorm, "Total_Height", regenSpecMerchSpecs, Plotfile, StandHistory)
                            End If
                            If processChecked(16) = True Then
                                ' FVS regeneration records are generated only for regeneration
                                ' measured in the current period. Records from other periods are
                                ' skipped.
                                Dim CPeriod As IPeriod = objectService.GetPeriodsForProject(CType(controller, VALSAVIKController).ProjectID).GetPeriodForYear(currentRegen.PeriodYear)
                                If CPeriod.PeriodYear = YearCFIDataR5 Then Call Gen_FVS_TreeInitRegen(cn2, controller, TreeTracking, currentPlot, currentRegen, aFVSVEqs, aFVSPCodes, Plotfile)
                            End If
                            If processChecked(17) = True Then
                                ' A CalcDBH of exactly 0 sends the record to the seedling routine.
                                ' Any other value sends it to the sapling routine.
                                If CType(currentRegen.CalcElements("CalcDBH"), Single) = 0 Then
                                    Call GenLANDFIRE_3Seedlings(cn2, cnout, controller, currentPlot, currentRegen, YearCFIDataR5, ProjectReservation, Plotfile)
                                Else
                                    Call GenLANDFIRE_4Saplings(cn2, cnout, controller, currentPlot, currentRegen, YearCFIDataR5, ProjectReservation, Plotfile)
                                End If
                            End If
                            currentRegen = CType(regenList.NextItem(), IRegen)
                        Loop
                    End Using

                    ' This fallback covers plots with neither trees nor regeneration. It writes
                    ' the same layout with a count field of " 00000".
                    If processChecked(15) = True Then
                        If NoBlkFileYet = True Then
                            Dim CFIText As String = ""
                            Dim PeriodCycle As Integer = 0
                            CFIText = CFIText & currentPlot.PlotNumber.ToString("0000000000")
                            CFIText = CFIText & PeriodCycle.ToString(" 00000")
                            For Each ProjectPeriod As IProjectPeriod In objectService.MeasurementPeriods
                                Dim PeriodYr As Integer = ProjectPeriod.PeriodYear
                                Dim PlotCycle As Integer = CType(currentPlot.GetMeasurementForPeriod(PeriodYr, "PlotStatus"), Integer)
                                If (PlotCycle > 3) Then PeriodYr = 0
                                CFIText = CFIText & PeriodYr.ToString(" 0000")
                            Next ProjectPeriod

                            For Each ProjectPeriod As IProjectPeriod In objectService.MeasurementPeriods
                                Dim PeriodYr As Integer = ProjectPeriod.PeriodYear
                                Dim PeriodState As Integer = CType(currentPlot.Measurements(PeriodYr)("PlotStatus"), Integer)
                                If (PeriodState < 0) Then PeriodState = 0
                                CFIText = CFIText & PeriodState.ToString(" 0000")
                            Next ProjectPeriod

                            Dim FirstGro As Boolean = True
                            For Each ProjectPeriod As IProjectPeriod In objectService.MeasurementPeriods
                                Dim PeriodYr As Integer = ProjectPeriod.PeriodYear
                                Dim LastGroYr As Integer = CType(currentPlot.Measurements(PeriodYr)("GMP"), Integer)
                                If (LastGroYr < 0) Then LastGroYr = 0
                                If (FirstGro = True) Then
                                    FirstGro = False
                                Else
                                    CFIText = CFIText & LastGroYr.ToString(" 0000")
                                End If
                            Next ProjectPeriod
                            CFIPlotReferenceDataFile.WriteLine(CFIText)
                        End If

                    End If

                    ' The summary is saved only after both the tree and regeneration loops have
                    ' added to StandHistory.
                    If processChecked(14) = True Then
                        Call Calc_PlotSummSave(cn2, controller, currentPlot, Plotfile, StandHistory)
                    End If

                    currentPlot = CType(processList.NextItem(), IPlot)
                    progressDialog.PrimaryProgressBar.Value = PlotCount
                    System.Windows.Forms.Application.DoEvents()
                Loop
            End Using
        End Using
        '==========================================================
        'Step 7:  Lets Write Final Stuff
        '==========================================================
        If processChecked(16) = True Then
            ' The FVS tree index is built once, after every plot has been processed.
            Call Gen_FVS_CreateTreeIndex(controller)
        End If
        '==========================================================
        'Close Files and End
        '==========================================================
        If processChecked(15) = True Then Call GenBLKData(controller, CFIBlockDataFileName)
        Plotfile.Close()
        Errorfile.Close()
        ' The message box is modal. The progress dialog stays open until the user acknowledges it,
        ' and the export writers close only after that.
        MsgBox("Done")
        progressDialog.Close()
        If processChecked(15) = True Then
            CFIPlotReferenceDataFile.Close()
            CFIBinaryDataFile.Close()
            CFIPlotTreeDataFile.Close()
        End If
        Catch
            Plotfile.Close()
            Errorfile.Close()
            progressDialog.Close()
            If CFIPlotReferenceDataFile IsNot Nothing Then CFIPlotReferenceDataFile.Close()
            If CFIBinaryDataFile IsNot Nothing Then CFIBinaryDataFile.Close()
            If CFIPlotTreeDataFile IsNot Nothing Then CFIPlotTreeDataFile.Close()
            Throw
        End Try
        ' The end time is taken only when the run completes without an exception.
        Dim EndTimer As Date
        EndTimer = TimeOfDay
    End Sub

    ''' <summary>
    ''' Builds a table of per-acre factors indexed by the MinorPlot value, with slots 0 to 10. Rows
    ''' with no MinorPlot write slot 0. A missing factor stores -1, and a later row for the same
    ''' slot overwrites an earlier one. A MinorPlot outside 0 to 10 throws IndexOutOfRangeException.
    ''' For example, rows (1, 5) and (3, 25) give slot 1 = 5 and slot 3 = 25, and every other slot
    ''' stays 0.
    ''' </summary>
    Private Function GetPerAcreExpansion(ByVal cn As OleDbConnection, ByVal controller As Quarara.Core.UI.IModuleController) As Single()
        Dim PeriodExpF(10) As Single
        Dim ResultsCount As Integer = 0
        'Initialize
        Using command As OleDbCommand = cn.CreateCommand()
            command.CommandType = CommandType.Text
            command.CommandText = "SELECT PerAcreExpansions.MinorPlot,        PerAcreExpansions.PerAcreExpansion FROM   PerAcreExpansions;"
            Using reader = command.ExecuteReader()
                If reader.HasRows Then
                    Do While reader.Read()
                        If Not String.IsNullOrEmpty(reader("MinorPlot").ToString()) Then
                            ResultsCount = CType(reader("MinorPlot"), Integer)
                        Else
                            ResultsCount = 0
                        End If
                        If Not String.IsNullOrEmpty(reader("PerAcreExpansion").ToString()) Then
                            PeriodExpF(ResultsCount) = CType(reader("PerAcreExpansion"), Single)
                        Else
                            PeriodExpF(ResultsCount) = -1
                        End If
                    Loop
                Else
                    ' With no rows at all, only slot 0 becomes -1 and the other slots stay 0.
                    PeriodExpF(0) = -1
                End If
            End Using
        End Using
        Return PeriodExpF
    End Function
    ''' <summary>
    ''' Writes the .BLK file. It holds one fixed-layout line per species standard ordered by
    ''' CFIIndex, four trailer lines, and then the code list for the Problem1 column of table 10.
    ''' The species lines stop at the first row whose CFIIndex differs from its 1-based row number.
    ''' The routine then shows a message, closes the partial file and returns without writing the
    ''' trailer or code list.
    ''' </summary>
    Private Sub GenBLKData(ByVal controller As Quarara.Core.UI.IModuleController,
                           ByVal strBLKFile As String)
        Dim strBlockRow As String, strDirect As String
        strDirect = CType(controller, VALSAVIKController).DBDirectory
        Dim strRegion As String
        strRegion = Left(CType(controller, VALSAVIKController).ProjectReservationName.ToString, 4)
        Dim strNewName As String
        Dim intChanges As Integer = 0
        Dim strCommand As String
        Dim strSpeciesCFIName As String
        Dim strTempString As String
        Dim intRowCounter As Integer = 0
        Dim intCFIIndex As Integer = 0
        Dim objCFIDExist As Object
        Dim strBuildString As String
        Dim J As Integer

        Dim BLKStream As StreamWriter

        BLKStream = New StreamWriter(strBLKFile)

        ' The ORDER BY on CFIIndex lets the sequence check below compare each row with a simple
        ' running counter.
        strCommand = "SELECT Species.SpeciesCode, Species.SpeciesName, SpeciesMerchantabilityStandards.WoodlandKey,        SpeciesMerchantabilityStandards.CFIIndex, Species.CoopSpeciesCode,         SpeciesMerchantabilityStandards.CUFTTopDOB, SpeciesMerchantabilityStandards.BDFTTopDOB,         SpeciesMerchantabilityStandards.FrequencyMinDBH, SpeciesMerchantabilityStandards.BasalAreaMinDBH,         SpeciesMerchantabilityStandards.CUFTMinDBH, SpeciesMerchantabilityStandards.BDFTMinDBH,         SpeciesMerchantabilityStandards.LogLength,        SpeciesMerchantabilityStandards.VolumeEquation,         SpeciesMerchantabilityStandards.ScaleRule,         SpeciesMerchantabilityStandards.TaperCoop, SpeciesMerchantabilityStandards.TaperCoopSubregion FROM Species INNER JOIN SpeciesMerchantabilityStandards ON Species.SpeciesCode = SpeciesMerchantabilityStandards.SpeciesCode         ORDER BY SpeciesMerchantabilityStandards.CFIIndex;"

        Using cn As OleDbConnection = New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)

            cn.Open()
            Using command As OleDbCommand = cn.CreateCommand()
                command.CommandType = CommandType.Text
                command.CommandText = strCommand
                Using reader = command.ExecuteReader
                    Do While reader.Read()
                        strTempString = ""
                        intRowCounter = intRowCounter + 1
                        If Not String.IsNullOrEmpty(reader("SpeciesCode").ToString()) Then
                            ' The species code appears twice, once bare and once in parentheses.
                            ' The values are passed as strings, so only the width of 3 applies:
                            ' code 12 gives " 12 ( 12) ".
                            strTempString = strTempString & String.Format("{0,3:G0}", reader("SpeciesCode").ToString) & Space(1)
                        End If
                        If Not String.IsNullOrEmpty(reader("SpeciesCode").ToString()) Then
                            strTempString = strTempString & "(" & String.Format("{0,3:G0}", reader("SpeciesCode").ToString) & ") "
                            If Not String.IsNullOrEmpty(reader("SpeciesName").ToString()) Then
                                ' The name field is always 41 characters: up to 40 characters of
                                ' name, cut or padded with spaces, plus one separator space.
                                If Len(reader("SpeciesName").ToString) > 40 Then
                                    strTempString = strTempString & Mid(reader("SpeciesName").ToString, 1, 40) & Space(1)
                                Else
                                    strTempString = strTempString & reader("SpeciesName").ToString & Space(40 - Len(reader("SpeciesName").ToString)) & Space(1)
                                End If
                            End If
                        End If
                        If Not String.IsNullOrEmpty(reader("CFIIndex").ToString()) Then
                            strTempString = strTempString & String.Format("{0,3:G0}", reader("CFIIndex").ToString) & Space(1)
                            intCFIIndex = CType(reader("CFIIndex"), Integer)
                        Else
                            strTempString = strTempString & String.Format("{0,3:G0}", 0) & Space(1)
                            intCFIIndex = -99
                        End If
                        ' CFIIndex must run 1, 2, 3 and so on with no gaps. Indexes 1, 2, 4 stop
                        ' at the third row, because the counter 3 does not equal 4, and the file
                        ' keeps only two species lines. A missing CFIIndex becomes -99, which
                        ' never matches.
                        If intRowCounter <> intCFIIndex Then
                            MsgBox("CFI Index are not in sequence. Load Aborted")
                            BLKStream.Close()
                            Exit Sub
                        End If
                        If Not String.IsNullOrEmpty(reader("WoodlandKey").ToString()) Then
                            strTempString = strTempString & String.Format("{0,3:G0}", reader("WoodlandKey").ToString) & Space(1)
                        Else
                            strTempString = strTempString & String.Format("{0,3:G0}", 0) & Space(1)
                        End If
                        If Not String.IsNullOrEmpty(reader("CUFTTopDOB").ToString()) Then
                            ' Diameters are written in tenths and converted to Integer. CUFTTopDOB
                            ' 4.5 becomes 45 and is written as " 45 ". Missing values are written
                            ' as "  0 ".
                            strTempString = strTempString & String.Format("{0,3:G0}", CType(CType(reader("CUFTTopDOB"), Single) * 10, Integer).ToString) & " "
                        Else
                            strTempString = strTempString & String.Format("{0,3:G0}", 0) & Space(1)
                        End If
                        If Not String.IsNullOrEmpty(reader("BDFTTopDOB").ToString()) Then
                            strTempString = strTempString & String.Format("{0,3:G0}", CType(CType(reader("BDFTTopDOB"), Single) * 10, Integer).ToString) & " "
                        Else
                            strTempString = strTempString & String.Format("{0,3:G0}", 0) & Space(1)
                        End If
                        If Not String.IsNullOrEmpty(reader("FrequencyMinDBH").ToString()) Then
                            strTempString = strTempString & String.Format("{0,3:G0}", CType(CType(reader("FrequencyMinDBH"), Single) * 10, Integer).ToString) & " "
                        Else
                            strTempString = strTempString & String.Format("{0,3:G0}", 0) & Space(1)
                        End If
                        If Not String.IsNullOrEmpty(reader("BasalAreaMinDBH").ToString()) Then
                            strTempString = strTempString & String.Format("{0,3:G0}", CType(CType(reader("BasalAreaMinDBH"), Single) * 10, Integer).ToString) & " "
                        Else
                            strTempString = strTempString & String.Format("{0,3:G0}", 0) & Space(1)
                        End If
                        If Not String.IsNullOrEmpty(reader("CUFTMinDBH").ToString()) Then
                            strTempString = strTempString & String.Format("{0,3:G0}", CType(CType(reader("CUFTMinDBH"), Single) * 10, Integer).ToString) & " "
                        Else
                            strTempString = strTempString & String.Format("{0,3:G0}", 0) & Space(1)
                        End If
                        If Not String.IsNullOrEmpty(reader("BDFTMinDBH").ToString()) Then
                            strTempString = strTempString & String.Format("{0,3:G0}", CType(CType(reader("BDFTMinDBH"), Single) * 10, Integer).ToString) & " "
                        Else
                            strTempString = strTempString & String.Format("{0,3:G0}", 0) & Space(1)
                        End If
                        BLKStream.WriteLine(strTempString)
                    Loop
                End Using
            End Using

            ' Three summary label lines follow the species lines, and then the " -1" end marker.
            strTempString = "000       ALL SOFTWOOD SPECIES"
            BLKStream.WriteLine(strTempString)
            strTempString = "000       ALL HARDWOOD SPECIES"
            BLKStream.WriteLine(strTempString)
            strTempString = "000       ALL SPECIES COMBINED"
            BLKStream.WriteLine(strTempString)
            strTempString = " -1       END"
            BLKStream.WriteLine(strTempString)
            intChanges = intChanges + 2

            ' cint sorts the codes numerically, so "10" follows "9" rather than "1".
            strCommand = "SELECT AppColumns.ColumnName, " &
                        "AppColumnCodes.Code, " &
                        "AppColumnCodes.CodeLabel " &
                         "FROM AppColumns INNER JOIN AppColumnCodes ON AppColumns.ID = AppColumnCodes.ColumnID " &
                         "WHERE AppColumns.ColumnName = 'Problem1' And " &
                         "AppColumns.TableID = 10 " &
                         "ORDER BY cint(AppColumnCodes.Code);"

            Using command As OleDbCommand = cn.CreateCommand()
                command.CommandType = CommandType.Text
                command.CommandText = strCommand
                Using reader = command.ExecuteReader
                    Do While reader.Read()
                        strTempString = ""
                        ' Each code line repeats the code, width 2, before and inside parentheses,
                        ' then adds the label. Code "3" with label "X" gives " 3,( 3) X".
                        If Not String.IsNullOrEmpty(reader("Code").ToString()) Then
                            strTempString = strTempString & String.Format("{0,2:G0}", reader("Code").ToString) & ","
                        End If
                        If Not String.IsNullOrEmpty(reader("Code").ToString()) Then
                            strTempString = strTempString & "(" & String.Format("{0,2:G0}", reader("Code").ToString) & ") "
                        End If
                        If Not String.IsNullOrEmpty(reader("CodeLabel").ToString()) Then
                            strTempString = strTempString & reader("CodeLabel").ToString
                        End If
                        BLKStream.WriteLine(strTempString)

                    Loop
                End Using
            End Using
        End Using
        BLKStream.Close()

    End Sub

    ''' <summary>
    ''' Stores each species' HarvDiaGrowth default at the index equal to its species code. Codes
    ''' above the array bound throw IndexOutOfRangeException. A row with a missing species code or
    ''' value reuses the previous row's value for that field, because the variables are not reset
    ''' between rows.
    ''' </summary>
    Public Sub ReadHrvDiaGrowth(ByVal cn As OleDbConnection, ByRef HarvDiaGrowth() As Single)
        Dim HGrowthT As String = "SELECT SpeciesRegressions.SpeciesCode, " &
                                        "SpeciesRegressions.DefaultValue, " &
                                        "SpeciesRegressions.DataItem " &
                                 "FROM   SpeciesRegressions " &
                                 "WHERE  SpeciesRegressions.DataItem = 'HarvDiaGrowth' " &
                                 "ORDER BY SpeciesRegressions.SpeciesCode;"
        Dim strSpecies As Integer
        Dim sglDefVal As Single
        Using command As OleDbCommand = cn.CreateCommand()
            command.CommandType = CommandType.Text
            command.CommandText = HGrowthT

            Using reader = command.ExecuteReader()
                Do While reader.Read()
                    If Not String.IsNullOrEmpty(reader("SpeciesCode").ToString()) Then
                        strSpecies = CType(reader("SpeciesCode"), Integer)
                    End If
                    If Not String.IsNullOrEmpty(reader("DefaultValue").ToString()) Then
                        sglDefVal = CType(reader("DefaultValue"), Single)
                    End If
                    HarvDiaGrowth(strSpecies) = sglDefVal
                Loop
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Copies each SpeciesNationalVolumeParms row, in species-code order, into one row of
    ''' NatVolParms as strings. The columns 0 to 40 follow the SELECT list order: SpeciesCode is
    ''' column 0 and CTYPELEN is column 40.
    ''' </summary>
    Public Sub ReadNatVolParms(ByVal cn As OleDbConnection, ByRef NatVolParms(,) As String)
        Dim strCommandCfg As String

        strCommandCfg = "SELECT SpeciesNationalVolumeParms.SpeciesCode, " & _
                        "SpeciesNationalVolumeParms.ParmDescription, " & _
                        "SpeciesNationalVolumeParms.Region, " & _
                        "SpeciesNationalVolumeParms.Forest, " & _
                        "SpeciesNationalVolumeParms.VolumeEquation, " & _
                        "SpeciesNationalVolumeParms.MerchDBHPrimary, " & _
                        "SpeciesNationalVolumeParms.MerchDBHSecondary, " & _
                        "SpeciesNationalVolumeParms.HeightMinTopDOBPrimary, " & _
                        "SpeciesNationalVolumeParms.HeightMinTopDOBSecondary, " & _
                        "SpeciesNationalVolumeParms.HeightType, " & _
                        "SpeciesNationalVolumeParms.UpperStemHeight1, " & _
                        "SpeciesNationalVolumeParms.UpperStemHeight2, " & _
                        "SpeciesNationalVolumeParms.UpperStemDiameter1, " & _
                        "SpeciesNationalVolumeParms.UpperStemDiameter2, " & _
                        "SpeciesNationalVolumeParms.Referenceheight, " & _
                        "SpeciesNationalVolumeParms.FlewellingAVGZ1, " & _
                        "SpeciesNationalVolumeParms.FlewellingAVGZ2, " & _
                        "SpeciesNationalVolumeParms.GirardFormClass, " & _
                        "SpeciesNationalVolumeParms.DBTDBH, " & _
                        "SpeciesNationalVolumeParms.DBTRatio, " & _
                        "SpeciesNationalVolumeParms.ContractSpecies, " & _
                        "SpeciesNationalVolumeParms.HeightFirstLiveLimb, " & _
                        "SpeciesNationalVolumeParms.MerchTopPrimary, " & _
                        "SpeciesNationalVolumeParms.MerchTopSecondary, " & _
                        "SpeciesNationalVolumeParms.StumpHeight, " & _
                        "SpeciesNationalVolumeParms.TotalCUFTVolumeFlag, " & _
                        "SpeciesNationalVolumeParms.BoardFootVolumeFlag, " & _
                        "SpeciesNationalVolumeParms.MerchCUFTVolumeFlag, " & _
                        "SpeciesNationalVolumeParms.CordwoodVolumeFlag, " & _
                        "SpeciesNationalVolumeParms.MerchCUFTSecondaryFlag, " & _
                        "SpeciesNationalVolumeParms.CordwoodSecondaryFlag, " & _
                        "SpeciesNationalVolumeParms.SecondaryProductFlag, " & _
                        "SpeciesNationalVolumeParms.TotalLogs, " & _
                        "SpeciesNationalVolumeParms.Number16ftLogsPrimary, " & _
                        "SpeciesNationalVolumeParms.Number16ftLogsSecondary, " & _
                        "SpeciesNationalVolumeParms.PROD, " & _
                        "SpeciesNationalVolumeParms.LiveFlag, " & _
                        "SpeciesNationalVolumeParms.BasalAreaAcre, " & _
                        "SpeciesNationalVolumeParms.SiteIndex, " & _
                        "SpeciesNationalVolumeParms.sCTYPE, " & _
                        "SpeciesNationalVolumeParms.CTYPELEN FROM(SpeciesNationalVolumeParms) " & _
                        "ORDER BY SpeciesNationalVolumeParms.SpeciesCode;"

        ' The counter starts at -1 so the first row lands at index 0. Rows beyond the caller's
        ' first-dimension bound throw IndexOutOfRangeException.
        Dim RowCount As Integer = -1
        Using command As OleDbCommand = cn.CreateCommand()
            command.CommandType = CommandType.Text
            command.CommandText = strCommandCfg

            Using reader = command.ExecuteReader()
                If reader.HasRows Then
                    Do While reader.Read()
                        RowCount = RowCount + 1
                        ' Empty or null fields leave the existing slot untouched, so a fresh array
                        ' keeps Nothing there.
                        If Not String.IsNullOrEmpty(reader("SpeciesCode").ToString()) Then
                            NatVolParms(RowCount, 0) = reader("SpeciesCode").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("ParmDescription").ToString()) Then
                            NatVolParms(RowCount, 1) = reader("ParmDescription").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("Region").ToString()) Then
                            NatVolParms(RowCount, 2) = reader("Region").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("Forest").ToString()) Then
                            NatVolParms(RowCount, 3) = reader("Forest").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("VolumeEquation").ToString()) Then
                            NatVolParms(RowCount, 4) = reader("VolumeEquation").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("MerchDBHPrimary").ToString()) Then
                            NatVolParms(RowCount, 5) = reader("MerchDBHPrimary").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("MerchDBHSecondary").ToString()) Then
                            NatVolParms(RowCount, 6) = reader("MerchDBHSecondary").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("HeightMinTopDOBPrimary").ToString()) Then
                            NatVolParms(RowCount, 7) = reader("HeightMinTopDOBPrimary").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("HeightMinTopDOBSecondary").ToString()) Then
                            NatVolParms(RowCount, 8) = reader("HeightMinTopDOBSecondary").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("HeightType").ToString()) Then
                            NatVolParms(RowCount, 9) = reader("HeightType").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("UpperStemHeight1").ToString()) Then
                            NatVolParms(RowCount, 10) = reader("UpperStemHeight1").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("UpperStemHeight2").ToString()) Then
                            NatVolParms(RowCount, 11) = reader("UpperStemHeight2").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("UpperStemDiameter1").ToString()) Then
                            NatVolParms(RowCount, 12) = reader("UpperStemDiameter1").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("UpperStemDiameter2").ToString()) Then
                            NatVolParms(RowCount, 13) = reader("UpperStemDiameter2").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("Referenceheight").ToString()) Then
                            NatVolParms(RowCount, 14) = reader("Referenceheight").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("FlewellingAVGZ1").ToString()) Then
                            NatVolParms(RowCount, 15) = reader("FlewellingAVGZ1").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("FlewellingAVGZ2").ToString()) Then
                            NatVolParms(RowCount, 16) = reader("FlewellingAVGZ2").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("GirardFormClass").ToString()) Then
                            NatVolParms(RowCount, 17) = reader("GirardFormClass").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("DBTDBH").ToString()) Then
                            NatVolParms(RowCount, 18) = reader("DBTDBH").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("DBTRatio").ToString()) Then
                            NatVolParms(RowCount, 19) = reader("DBTRatio").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("ContractSpecies").ToString()) Then
                            NatVolParms(RowCount, 20) = reader("ContractSpecies").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("HeightFirstLiveLimb").ToString()) Then
                            NatVolParms(RowCount, 21) = reader("HeightFirstLiveLimb").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("MerchTopPrimary").ToString()) Then
                            NatVolParms(RowCount, 22) = reader("MerchTopPrimary").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("MerchTopSecondary").ToString()) Then
                            NatVolParms(RowCount, 23) = reader("MerchTopSecondary").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("StumpHeight").ToString()) Then
                            NatVolParms(RowCount, 24) = reader("StumpHeight").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("TotalCUFTVolumeFlag").ToString()) Then
                            NatVolParms(RowCount, 25) = reader("TotalCUFTVolumeFlag").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("BoardFootVolumeFlag").ToString()) Then
                            NatVolParms(RowCount, 26) = reader("BoardFootVolumeFlag").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("MerchCUFTVolumeFlag").ToString()) Then
                            NatVolParms(RowCount, 27) = reader("MerchCUFTVolumeFlag").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("CordwoodVolumeFlag").ToString()) Then
                            NatVolParms(RowCount, 28) = reader("CordwoodVolumeFlag").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("MerchCUFTSecondaryFlag").ToString()) Then
                            NatVolParms(RowCount, 29) = reader("MerchCUFTSecondaryFlag").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("CordwoodSecondaryFlag").ToString()) Then
                            NatVolParms(RowCount, 30) = reader("CordwoodSecondaryFlag").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("SecondaryProductFlag").ToString()) Then
                            NatVolParms(RowCount, 31) = reader("SecondaryProductFlag").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("TotalLogs").ToString()) Then
                            NatVolParms(RowCount, 32) = reader("TotalLogs").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("Number16ftLogsPrimary").ToString()) Then
                            NatVolParms(RowCount, 33) = reader("Number16ftLogsPrimary").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("Number16ftLogsSecondary").ToString()) Then
                            NatVolParms(RowCount, 34) = reader("Number16ftLogsSecondary").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("PROD").ToString()) Then
                            NatVolParms(RowCount, 35) = reader("PROD").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("LiveFlag").ToString()) Then
                            NatVolParms(RowCount, 36) = reader("LiveFlag").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("BasalAreaAcre").ToString()) Then
                            NatVolParms(RowCount, 37) = reader("BasalAreaAcre").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("SiteIndex").ToString()) Then
                            NatVolParms(RowCount, 38) = reader("SiteIndex").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("sCTYPE").ToString()) Then
                            NatVolParms(RowCount, 39) = reader("sCTYPE").ToString()
                        End If
                        If Not String.IsNullOrEmpty(reader("CTYPELEN").ToString()) Then
                            NatVolParms(RowCount, 40) = reader("CTYPELEN").ToString()
                        End If
                    Loop
                End If
            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Rebuilds the ProcessPlots table from scratch and inserts one key per plot in plotList.
    ''' </summary>
    Public Sub ProcessMakePlotTable(ByVal cn As OleDbConnection, ByVal plotList As System.Collections.IList)
        Dim cmd As OleDbCommand = cn.CreateCommand()
        Dim iddump As OleDbCommand
        Dim command As String

        Try
            iddump = cmd
            ' The drop fails when the table does not exist yet. That error is swallowed so that
            ' the first run can still create the table.
            Try
                command = "Drop Table ProcessPlots"
                iddump.CommandText = command
                iddump.ExecuteNonQuery()
            Catch dex As Exception
            End Try

            command = "create Table ProcessPlots (PlotKey Text(7))"
            iddump.CommandText = command
            iddump.ExecuteNonQuery()

            For Each iPlot As Quarara.Business.Valsavik.Inventory.IPlotNumberListItem In plotList
                ' The key is "P" followed by the plot number padded to six digits, so plot 42
                ' becomes "P000042", which fits the seven-character column.
                command = "INSERT INTO ProcessPlots " & _
              "( PlotKey) " & _
              "SELECT 'P" & Format(iPlot.PlotNumber, "000000") & "';"

                iddump.CommandText = command
                iddump.ExecuteNonQuery()
            Next

            iddump = Nothing
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Looks for a code whose label contains "INCLUDE" or "OUTSIDE". It searches the TreeHistory
    ''' column for "0P" reservations and the Problem1 column for every other reservation. The column
    ''' name and the matched text go back through the ByRef arguments.
    ''' </summary>
    Public Sub GetIncludedTreeCode(ByVal cn As OleDbConnection, ByVal ResCode As String, ByRef IncludedTreeColumn As String, ByRef IncludedTreeCode As String)

        Dim strCommand As String = ""
        Dim strField As String = ""
        Dim strTest As String = ""
        Dim strCodeLabel As String = ""
        Dim IncludedTreeTest As Integer
        If Left(ResCode, 2) = "0P" Then
            strTest = "TreeHistory"
        Else
            strTest = "Problem1"
        End If

        strCommand = "SELECT AppColumns.ColumnName, " & _
                        "AppColumnCodes.Code, " & _
                        "AppColumnCodes.CodeLabel " & _
                         "FROM   AppColumns " & _
                         "LEFT JOIN AppColumnCodes " & _
                         "ON AppColumns.ID = AppColumnCodes.ColumnID " & _
                         "WHERE AppColumns.ColumnName = '" & strTest & "' And " & _
                         "AppColumns.TableID = 10 " & _
                         "ORDER BY AppColumnCodes.Code;"

        Using command As OleDbCommand = cn.CreateCommand()
            command.CommandType = CommandType.Text
            command.CommandText = strCommand

            Using reader = command.ExecuteReader()
                If reader.HasRows Then
                    Do While reader.Read()
                        ' The code is taken first and is then replaced by the label when one
                        ' exists. A row with neither field keeps the previous row's text, because
                        ' the variable is not reset between rows.
                        If Not String.IsNullOrEmpty(reader("Code").ToString()) Then
                            strCodeLabel = reader("Code").ToString
                        End If

                        If Not String.IsNullOrEmpty(reader("CodeLabel").ToString()) Then
                            strCodeLabel = reader("CodeLabel").ToString
                        End If
                        ' InStr matches a substring, so a label such as "TREE INCLUDED" counts as
                        ' a match.
                        IncludedTreeTest = InStr(strCodeLabel, "INCLUDE")
                        If IncludedTreeTest = 0 Then IncludedTreeTest = InStr(strCodeLabel, "OUTSIDE")
                        ' The loop does not stop at a match, so the last matching row wins. With
                        ' no match, both ByRef outputs keep the caller's values.
                        If IncludedTreeTest > 0 Then
                            IncludedTreeColumn = strTest
                            IncludedTreeCode = strCodeLabel
                        End If
                    Loop
                End If
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Sets IncludedTree to True on the first measurement, looked up under keys 0 to Count-1, whose
    ''' IncludedTreeColumn value equals IncludedTreeCode. It never sets False, so the caller must
    ''' initialize the flag.
    ''' </summary>
    Public Sub CheckIncludedTree(ByVal CurrentTree As Quarara.Business.Valsavik.Inventory.ITree, ByVal IncludedTreeColumn As String, ByVal IncludedTreeCode As String, ByRef IncludedTree As Boolean)

        Dim CycleCounter As Integer
        For CycleCounter = 0 To CurrentTree.Measurements.Count - 1
            If CurrentTree.Measurements(CycleCounter)(IncludedTreeColumn) = IncludedTreeCode Then
                IncludedTree = True
                Exit Sub
            End If
        Next CycleCounter

    End Sub
    ''' <summary>
    ''' Writes one reference line for a plot. The line holds a ten-digit plot number, the count in "
    ''' 00000" form, then one year per measurement, one status per measurement, and one growth value
    ''' for every measurement after the first. "Calc" takes years from LastGrowingSeason and growth
    ''' from GMP. Any other WhichCalc takes years from the project periods, computes growth from
    ''' them and adds "Norm" at the end.
    ''' </summary>
    Public Sub WriteCFIRefRecord(ByVal controller As Quarara.Core.UI.IModuleController, ByVal strBLKFile As String, ByVal aPlot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal CurrentTree As Quarara.Business.Valsavik.Inventory.ITree, ByVal TUNTreeCount As Long, ByVal WhichCalc As String, ByVal CFIPlotReferenceDataFile As StreamWriter, ByVal ObjectService As Quarara.Business.Valsavik.IValsavikBusinessFacade)
        'Writes the lead Plot-Tree Data
        'Purpose: This sub writes the ref table data
        Dim TreeDataString As String = ""
        Dim BeginCycleYear, LastCycleyear, yearGMP As Integer
        Dim CycleCounter As Integer
        Dim CycleCount As Integer
        Dim StateCount As Integer
        Dim FieldName As String = ""
        Dim ReadCycleData As Boolean
        ' All three arrays are sized by the plot's measurement count. The normalized branch also
        ' assumes the project has no more measurement periods than that count.
        Dim DefectCount As Integer = aPlot.Measurements.Count - 1
        Dim CyclePlotStates(DefectCount) As Integer
        Dim CyclePlotYears(DefectCount) As Integer
        Dim CyclePlotGRO(DefectCount) As Integer
        Dim MeasurePeriod As IProjectPeriod
        TreeDataString = TreeDataString & CurrentTree.PlotNumber.ToString("0000000000")
        TreeDataString = TreeDataString & TUNTreeCount.ToString(" 00000")
        ' Negative or missing values become 0 in every field. A status above 3 also zeroes that
        ' cycle's year. For plot 7, count 5, years 2000/2010, statuses 1/2 and GMP 0/10, the line
        ' is "0000000007 00005 2000 2010 0001 0002 0010".
        If WhichCalc = "Calc" Then
            CycleCounter = -1
            For Each key As Integer In aPlot.Measurements.Keys
                CycleCounter = CycleCounter + 1
                ReadCycleData = True
                FieldName = "PlotStatus"
                If aPlot.Measurements(key).ContainsKey(FieldName) Then
                    If Not String.IsNullOrEmpty(aPlot.Measurements(key)(FieldName)) Then
                        CyclePlotStates(CycleCounter) = CInt(aPlot.Measurements(key)(FieldName))
                    Else
                        CyclePlotStates(CycleCounter) = 0
                    End If
                Else
                    CyclePlotStates(CycleCounter) = 0
                End If
                If CyclePlotStates(CycleCounter) < 0 Then CyclePlotStates(CycleCounter) = 0

                FieldName = "LastGrowingSeason"
                If aPlot.Measurements(key).ContainsKey(FieldName) Then
                    If Not String.IsNullOrEmpty(aPlot.Measurements(key)(FieldName)) Then
                        CyclePlotYears(CycleCounter) = CInt(aPlot.Measurements(key)(FieldName))
                    Else
                        CyclePlotYears(CycleCounter) = 0
                    End If
                Else
                    CyclePlotYears(CycleCounter) = 0
                End If
                If CyclePlotYears(CycleCounter) < 0 Then CyclePlotYears(CycleCounter) = 0

                If CyclePlotStates(CycleCounter) > 3 Then CyclePlotYears(CycleCounter) = 0

                FieldName = "GMP"
                If aPlot.Measurements(key).ContainsKey(FieldName) Then
                    If Not String.IsNullOrEmpty(aPlot.Measurements(key)(FieldName)) Then
                        CyclePlotGRO(CycleCounter) = CInt(aPlot.Measurements(key)(FieldName))
                    Else
                        CyclePlotGRO(CycleCounter) = 0
                    End If
                Else
                    CyclePlotGRO(CycleCounter) = 0
                End If
                If CyclePlotGRO(CycleCounter) < 0 Then CyclePlotGRO(CycleCounter) = 0

            Next

            For CycleCount = 0 To DefectCount
                TreeDataString = TreeDataString & CyclePlotYears(CycleCount).ToString(" 0000") 'Year
            Next CycleCount
            For CycleCount = 0 To DefectCount
                TreeDataString = TreeDataString & CyclePlotStates(CycleCount).ToString(" 0000") 'State
            Next CycleCount

            ' Growth starts at the second cycle, so a plot with N measurements writes N years, N
            ' statuses and N-1 growth values.
            For CycleCount = 1 To DefectCount
                TreeDataString = TreeDataString & CyclePlotGRO(CycleCount).ToString(" 0000") 'Growth
            Next CycleCount
            TreeDataString = TreeDataString
        Else
            CycleCounter = -1
            For Each MeasurePeriod In ObjectService.MeasurementPeriods
                CycleCounter = CycleCounter + 1
                ' Years come from the project's measurement periods in enumeration order, not from
                ' the plot's own measurements.
                CyclePlotYears(CycleCounter) = MeasurePeriod.PeriodYear

            Next MeasurePeriod

            CycleCounter = -1
            ReadCycleData = True
            For Each key As Integer In aPlot.Measurements.Keys
                CycleCounter = CycleCounter + 1
                FieldName = "PlotStatus"
                If aPlot.Measurements(key).ContainsKey(FieldName) Then
                    If Not String.IsNullOrEmpty(aPlot.Measurements(key)(FieldName)) Then
                        CyclePlotStates(CycleCounter) = CInt(aPlot.Measurements(key)(FieldName))
                    Else
                        CyclePlotStates(CycleCounter) = 0
                    End If
                Else
                    CyclePlotStates(CycleCounter) = 0
                End If
                If CyclePlotStates(CycleCounter) < 0 Then CyclePlotStates(CycleCounter) = 0


                ' The first cycle has no growth. Each later cycle with a status from 1 to 3 gets
                ' its year minus the previous cycle's year. Periods 2000 and 2010 give growth 10,
                ' and any other status gives 0.
                If ReadCycleData = True Then
                    ReadCycleData = False
                    BeginCycleYear = CyclePlotYears(CycleCounter)
                    CyclePlotGRO(CycleCounter) = 0
                Else
                    If CyclePlotStates(CycleCounter) > 0 And CyclePlotStates(CycleCounter) <= 3 Then
                        CyclePlotGRO(CycleCounter) = CyclePlotYears(CycleCounter) - BeginCycleYear
                    Else
                        CyclePlotGRO(CycleCounter) = 0
                    End If
                    BeginCycleYear = CyclePlotYears(CycleCounter)
                End If
                ' Years are zeroed only after the growth difference is taken and after
                ' BeginCycleYear is updated. A zeroed year therefore never distorts the next
                ' cycle's growth.
                If CyclePlotStates(CycleCounter) = 0 Or CyclePlotStates(CycleCounter) > 3 Then CyclePlotYears(CycleCounter) = 0

            Next

            For CycleCount = 0 To DefectCount
                TreeDataString = TreeDataString & CyclePlotYears(CycleCount).ToString(" 0000") 'Year
            Next CycleCount
            For CycleCount = 0 To DefectCount
                TreeDataString = TreeDataString & CyclePlotStates(CycleCount).ToString(" 0000") 'State
            Next CycleCount

            For CycleCount = 1 To DefectCount
                TreeDataString = TreeDataString & CyclePlotGRO(CycleCount).ToString(" 0000") 'Growth
            Next CycleCount
            ' The literal "Norm" ends the line so that normalized reference lines can be told
            ' apart from "Calc" lines.
            TreeDataString = TreeDataString & "Norm"

        End If
        CFIPlotReferenceDataFile.WriteLine(TreeDataString)

    End Sub
End Module
