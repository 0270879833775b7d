' Writes the CFI export files for each processed plot: one reference line per plot, one binary
' record plus a matching text dump line per tree or regen, and a block file of species standards
' and problem codes read from the database. Process handles the current plot. The first call after
' a reset opens the reference, dump and binary files through PrepareAnalysisFiles, and
' ClearProcessingDetail closes them and resets the shared state. TUNTreeCount numbers the records
' across plots: it rises for the first item of each list and again through
' IncrementProcessedItemCount, and drops back when an Eastern regen of another period is skipped.
' The zone's field lists fix the order of values in every record, and the regen builders write
' their few values into the same slots the tree builder uses.
Imports System.Data.OleDb
Imports Quarara.Core.UI
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Core


Public Class GenerateCFITunFile
    Inherits ProcessingStepBase

    ''' <summary>
    ''' Gets one text line per plot from the reference builders. It is opened in
    ''' PrepareAnalysisFiles and closed in ClearProcessingDetail.
    ''' </summary>
    Private CFIPlotReferenceDataFile As System.IO.StreamWriter = Nothing
    ''' <summary>
    ''' Text copy of every binary record, written line for line alongside it in
    ''' WriteTUNFileRecordData.
    ''' </summary>
    Private CFITreeDumpFile As System.IO.StreamWriter = Nothing
    ''' <summary>
    ''' Binary record file whose extension depends on the processing zone. Records have no
    ''' separator, so a reader can find the boundaries only from the field lists and the period
    ''' count.
    ''' </summary>
    Private CFITreeDataFile As System.IO.BinaryWriter = Nothing
    ''' <summary>
    ''' Full path of the block file, set in PrepareAnalysisFiles. It stays empty until that has run.
    ''' </summary>
    Private BLKFileName As String = String.Empty
    ''' <summary>
    ''' Ordinal of the record being written, also used as the tree number on reference lines. It
    ''' carries over from plot to plot until ClearProcessingDetail sets it back to 0.
    ''' </summary>
    Private TUNTreeCount As Integer
    ''' <summary>
    ''' True until the output files are open. ClearProcessingDetail sets it back to True, so the
    ''' next Process call reopens the files, and that truncates them.
    ''' </summary>
    Private FilesNeedToBePrepared As Boolean = True

#Region "Extended Properties"

    Public Overloads Overrides ReadOnly Property Name() As String
        Get
            Return "Generate CFI TUN"
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property Description() As String
        Get
            Return "Generate a CFI TUN file."
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property ProcessIndex() As Short
        Get
            Return 19
        End Get
    End Property

#End Region

    Public Sub New(controller As IModuleController, processor As IProcessor)
        MyBase.New(controller, processor)
    End Sub

    ''' <summary>
    ''' Writes all output for CurrentPlot: trees first, then regen, then an empty-plot reference
    ''' line if neither wrote a record, and finally the block file. The plot's reference line
    ''' carries the current TUNTreeCount. It is written just before the first tree record, or just
    ''' after the first regen record that is actually written.
    ''' </summary>
    Public Overrides Sub Process()
        MyBase.Process()

        ' Stays True until this plot's reference line is out, so each call writes at most one
        ' reference line.
        Dim referenceLineNeeded As Boolean = True

        'Process trees
        SetItemCount(CurrentPlot.PlotTrees.Count)
        OnStepProcessing()

        ' The files are opened only on the first plot after a reset, so records from later plots
        ' are added to the same open files.
        If (FilesNeedToBePrepared = True) Then PrepareAnalysisFiles()

        If (Me.ItemCount > 0) Then

            ' The item count comes from PlotTrees, but records come from this list. If the
            ' list yields nothing, referenceLineNeeded stays True and the plot falls through to the
            ' regen or empty-plot line.
            Using treelist As IProcessList = Me.Processor.GetTreeListForPlot(CurrentPlot)
                'Process each tree matching the current measurement status
                SetCurrentTree(treelist.NextItem())
                ' The first record of the list takes the next ordinal here. Later ones get theirs
                ' through IncrementProcessedItemCount, which runs only when another tree follows.
                ' Example: with TUNTreeCount at 5 after an earlier plot, three trees are numbered
                ' 6, 7 and 8.
                If (Not CurrentTree Is Nothing) Then TUNTreeCount += 1
                Do Until CurrentTree Is Nothing
                    ' A cancel stops the loop before the current tree is written, leaving the
                    ' records written so far in the files.
                    If Me.Processor.ProcessingCanceled = True Then Exit Do

                    OnStepProcessing("Tree")

                    ' Only the first tree writes the reference line, so the line carries that
                    ' tree's ordinal.
                    If (referenceLineNeeded = True) Then
                        referenceLineNeeded = False
                        'Write the reference file record for the plot
                        BuildPlotReferenceDataRecordForTree()
                    End If
                    'Write the tun file record for the current tree
                    BuildTUNFileRecordForTree()
                    'Move to the next tree
                    SetCurrentTree(treelist.NextItem())
                    ' The count rises after the next tree is fetched and before it is written, so
                    ' TUNTreeCount always equals the ordinal of the tree about to be written.
                    If (Not CurrentTree Is Nothing) Then Me.IncrementProcessedItemCount()
                Loop
                ClearProcessedItemDetail()
            End Using
        Else
            ' The three leading spaces indent the message under the plot in the progress output.
            OnStepProcessing(String.Format("{0}Plot {1}: No Trees", Space(3), CurrentPlot.PlotNumber.ToString()))
        End If

        ' A cancel seen here skips regen, the empty-plot line and the block file. A cancel inside
        ' the regen loop stops only that loop, and the steps after it still run.
        If (Me.Processor.ProcessingCanceled = True) Then Exit Sub

        ' ItemCount is set again to the regen count, so progress reporting covers the regen pass
        ' on its own.
        SetItemCount(CurrentPlot.PlotRegen.Count)
        OnStepProcessing(String.Empty)

        If (Me.ItemCount > 0) Then
            Using regenlist As IProcessList = Me.Processor.GetRegenListForPlot(CurrentPlot)
                'Process each regen
                SetCurrentRegen(regenlist.NextItem())
                ' Same numbering as for trees: the first regen takes the next ordinal, and each
                ' later one gets its ordinal through IncrementProcessedItemCount.
                If (Not CurrentRegen Is Nothing) Then TUNTreeCount += 1
                Do Until CurrentRegen Is Nothing
                    If Me.Processor.ProcessingCanceled = True Then Exit Do

                    OnStepProcessing("Regen")

                    'Write the TUN file record for the regen in this plot, and increment the tree count way to signal
                    ' A regen of another period is skipped and steps the count back, so the
                    ' reference line is written only once a record has been written under the
                    ' current count.
                    Dim regenOrdinal As Integer = TUNTreeCount
                    ' For an Eastern regen of another period, this call writes nothing and lowers
                    ' TUNTreeCount by one. The increment when the next regen is fetched restores
                    ' it, so that regen reuses the ordinal. Example: count 9, skipped to 8, next
                    ' regen fetched back at 9.
                    BuildTUNFileRecordForRegen()

                    If (referenceLineNeeded = True AndAlso TUNTreeCount = regenOrdinal) Then
                        referenceLineNeeded = False
                        'Write the reference file record for the plot
                        BuildPlotReferenceDataRecordForRegen()
                    End If

                    'move to the next regen
                    SetCurrentRegen(regenlist.NextItem())
                    ' Moving the count here keeps the regen ordinals continuous with those of the
                    ' trees in the same plot.
                    If (Not CurrentRegen Is Nothing) Then Me.IncrementProcessedItemCount()
                Loop
            End Using
            ClearProcessedItemDetail()
        Else
            OnStepProcessing(String.Format("{0}Plot {1}: No Regen", Space(3), CurrentPlot.PlotNumber.ToString()))
        End If

        ' Reached when no record was written for the plot. Example: no trees, and every regen of
        ' another period in the Eastern zone. The line then carries tree number 0.
        If (referenceLineNeeded = True) Then
            'plot w/o valid measured trees, buask the plot-level refrernce file record
            BuildPlotReferencDataRecordForEmptyPlot()
        End If


        'With the .REF file writing complete, process generation of the BLK file
        GenerateBLKDataFile(BLKFileName)

    End Sub

#Region "Utility"

    ''' <summary>
    ''' Opens the three output files under DBDirectory with the base name made of the project
    ''' reservation code and "_CFI". The path is joined by plain concatenation, so DBDirectory must
    ''' already end with a path separator.
    ''' </summary>
    Private Sub PrepareAnalysisFiles()
        Dim DBDirectory As String = Processor.Controller.DBDirectory

        Dim fnBase As String = String.Format("{0}_CFI", Processor.Controller.ProjectReservationCode)
        ' Zones other than the three listed keep the .TUN extension.
        Dim tunExtension As String = ".TUN"

        Select Case Processor.ProcessingZone
            Case ProcessingZoneType.Eastern
                tunExtension = ".ETU"
            Case ProcessingZoneType.Northwestern
                tunExtension = ".NTU"
            Case ProcessingZoneType.Western
                tunExtension = ".WTU"
        End Select

        ' A StreamWriter on a path overwrites any existing file of that name.
        CFIPlotReferenceDataFile = New System.IO.StreamWriter(DBDirectory & fnBase & ".REF")
        CFITreeDumpFile = New System.IO.StreamWriter(DBDirectory & fnBase & ".TXT")
        ' FileMode.Create truncates an existing file, so each opening starts an empty binary file.
        CFITreeDataFile = New System.IO.BinaryWriter(System.IO.File.Open(DBDirectory & fnBase & tunExtension, System.IO.FileMode.Create))

        ' Only the name is stored here. GenerateBLKDataFile opens and closes the block file
        ' itself.
        BLKFileName = DBDirectory & fnBase & ".BLK"

        ' Cleared last, so the files count as prepared only once all three are open.
        FilesNeedToBePrepared = False
    End Sub

#End Region

#Region "Reference Data File"

    ''' <summary>
    ''' Reference line for a plot whose first record is a tree: the plot number in 10 digits, a
    ''' space and the 5-digit ordinal, then the period fields. Example: plot 123 with TUNTreeCount 7
    ''' starts "0000000123 00007".
    ''' </summary>
    Private Sub BuildPlotReferenceDataRecordForTree()
        Dim nextLine As String = String.Empty

        'Plot Number
        nextLine = nextLine & CurrentTree.PlotNumber.ToString("0000000000")
        'Tree Number
        nextLine = nextLine & TUNTreeCount.ToString(" 00000")

        ' The Calculation method writes growth periods. Any other method writes normalized period
        ' gaps and ends the line with "Norm".
        If (Me.Processor.CalculationMethod = CalculationMethodType.Calculation) Then
            nextLine = nextLine & GetPlotReferenceDataRecordForCalculatedTree()
        Else
            nextLine = nextLine & GetPlotReferenceDataRecordForNormalizedTree()
        End If

        CFIPlotReferenceDataFile.WriteLine(nextLine)
    End Sub

    ''' <summary>
    ''' Builds three groups, each walked in Measurements.Keys order, with every value written as a
    ''' space and four digits. The groups are last growing season (0 for an unmeasured period), plot
    ''' measurement status, and growth period for each period after the first. With 3 periods that
    ''' makes 3 + 3 + 2 = 8 fields, or 40 characters.
    ''' </summary>
    Private Function GetPlotReferenceDataRecordForCalculatedTree() As String
        Dim nextLine As String = String.Empty

        For Each nextPeriod As Integer In CurrentPlot.Measurements.Keys
            'Measurement Period Last Growing Season
            Dim last As Integer = 0
            If (CurrentPlot.IsMeasuredInPeriod(nextPeriod) = True) Then
                last = CurrentPlot.GetLastGrowingSeasonForPeriod(nextPeriod)
            End If
            ' " 0000" writes a space and at least four digits, so 12 becomes " 0012".
            nextLine = nextLine & last.ToString(" 0000")
        Next
        For Each nextPeriod As Integer In CurrentPlot.Measurements.Keys
            'Plot Measurement Status
            nextLine = nextLine & CInt(CurrentPlot.GetPlotMeasurementStatusForPeriod(nextPeriod)).ToString(" 0000")
        Next

        ' The first period has no earlier period, so it gets no growth field. Unlike the regen and
        ' empty-plot versions, this one writes growth even for unmeasured periods.
        Dim isFirst As Boolean = True
        For Each nextPeriod As Integer In CurrentPlot.Measurements.Keys
            'Measurement Period Growth
            If (isFirst = False) Then
                'Measurement Period Growth
                nextLine = nextLine & CurrentPlot.GetGrowthMeasurementPeriodForPeriod(nextPeriod).ToString(" 0000")
            End If
            isFirst = False
        Next

        Return nextLine
    End Function

    ''' <summary>
    ''' The first two groups match the calculated version. The third gives, for each period after
    ''' the first, the difference between its key and the previous key when the period is measured,
    ''' or 0 when it is not.
    ''' </summary>
    Private Function GetPlotReferenceDataRecordForNormalizedTree() As String
        Dim nextLine As String = String.Empty

        Dim lastPeriodNumber As Integer = 0

        For Each nextPeriod As Integer In CurrentPlot.Measurements.Keys
            'Measurement Period Last Growing Season
            Dim last As Integer = 0
            If (CurrentPlot.IsMeasuredInPeriod(nextPeriod) = True) Then
                last = CurrentPlot.GetLastGrowingSeasonForPeriod(nextPeriod)
            End If
            nextLine = nextLine & last.ToString(" 0000")
        Next

        For Each nextPeriod As Integer In CurrentPlot.Measurements.Keys
            'Plot Measurement Status
            nextLine = nextLine & CInt(CurrentPlot.GetPlotMeasurementStatusForPeriod(nextPeriod)).ToString(" 0000")
        Next

        Dim isFirst As Boolean = True
        For Each nextPeriod As Integer In CurrentPlot.Measurements.Keys
            'Measurement Period MIDDIAM
            Dim mdia As Integer = 0
            If (isFirst = False) Then
                If (CurrentPlot.IsMeasuredInPeriod(nextPeriod) = True) Then
                    ' Example: keys 1, 3 and 4, all measured, give 2 and then 1. If 3 is
                    ' unmeasured, they give 0 and then 1, because lastPeriodNumber still moved to
                    ' 3.
                    mdia = nextPeriod - lastPeriodNumber
                End If
                nextLine = nextLine & mdia.ToString(" 0000")
            End If
            isFirst = False
            ' Updated on every pass, measured or not, so each gap is taken from the key just
            ' before it.
            lastPeriodNumber = nextPeriod
        Next

        ' The suffix marks the line as normalized. No other reference line ends with it.
        nextLine = nextLine & "Norm"

        Return nextLine
    End Function

    ''' <summary>
    ''' Reference line for a plot whose first record is a regen. It uses the same layout as the
    ''' calculated tree line, but growth is 0 for unmeasured periods. It is written whatever the
    ''' calculation method, and the plot number comes from the regen.
    ''' </summary>
    Private Sub BuildPlotReferenceDataRecordForRegen()
        Dim nextLine As String = String.Empty

        'Plot Number
        nextLine = nextLine & CurrentRegen.PlotNumber.ToString("0000000000")
        'Tree Number
        nextLine = nextLine & TUNTreeCount.ToString(" 00000")

        For Each nextPeriod As Integer In CurrentPlot.Measurements.Keys
            'Measurement Period Last Growing Season
            Dim last As Integer = 0
            If (CurrentPlot.IsMeasuredInPeriod(nextPeriod) = True) Then
                last = CurrentPlot.GetLastGrowingSeasonForPeriod(nextPeriod)
            End If
            nextLine = nextLine & last.ToString(" 0000")
        Next
        For Each nextPeriod As Integer In CurrentPlot.Measurements.Keys
            'Plot Measurement Status
            nextLine = nextLine & CInt(CurrentPlot.GetPlotMeasurementStatusForPeriod(nextPeriod)).ToString(" 0000")
        Next
        ' The growth group skips the first period, as in the tree versions, so it holds one field
        ' fewer than there are periods.
        Dim isFirst As Boolean = True
        For Each nextPeriod As Integer In CurrentPlot.Measurements.Keys
            'Measurement Period Growth
            Dim growth As Integer = 0
            If (isFirst = False) Then
                If (CurrentPlot.IsMeasuredInPeriod(nextPeriod) = True) Then
                    growth = CurrentPlot.GetGrowthMeasurementPeriodForPeriod(nextPeriod)
                End If
                nextLine = nextLine & growth.ToString(" 0000")
            End If
            isFirst = False
        Next

        CFIPlotReferenceDataFile.WriteLine(nextLine)
    End Sub

    ''' <summary>
    ''' Reference line for a plot with no written record. The tree number is fixed at 00000, and the
    ''' period groups match the regen line.
    ''' </summary>
    Private Sub BuildPlotReferencDataRecordForEmptyPlot()
        Dim nextLine As String = String.Empty

        'Plot Number
        nextLine = nextLine & CurrentPlot.PlotNumber.ToString("0000000000")
        'Tree Number
        nextLine = nextLine & (0).ToString(" 00000")

        For Each nextPeriod As Integer In CurrentPlot.Measurements.Keys
            'Measurement Period Last Growing Season
            Dim last As Integer = 0
            If (CurrentPlot.IsMeasuredInPeriod(nextPeriod) = True) Then
                last = CurrentPlot.GetLastGrowingSeasonForPeriod(nextPeriod)
            End If
            nextLine = nextLine & last.ToString(" 0000")
        Next
        For Each nextPeriod As Integer In CurrentPlot.Measurements.Keys
            'Plot Measurement Status
            nextLine = nextLine & CInt(CurrentPlot.GetPlotMeasurementStatusForPeriod(nextPeriod)).ToString(" 0000")
        Next
        Dim isFirst As Boolean = True
        For Each nextPeriod As Integer In CurrentPlot.Measurements.Keys
            'Measurement Period Growth
            Dim growth As Integer = 0
            If (isFirst = False) Then
                If (CurrentPlot.IsMeasuredInPeriod(nextPeriod) = True) Then
                    growth = CurrentPlot.GetGrowthMeasurementPeriodForPeriod(nextPeriod)
                End If
                nextLine = nextLine & growth.ToString(" 0000")
            End If
            isFirst = False
        Next

        CFIPlotReferenceDataFile.WriteLine(nextLine)
    End Sub

#End Region

#Region "Block Data File"

    ''' <summary>
    ''' Rebuilds the block file from the database on each call. It writes one line per species
    ''' standard in CFIIndex order, four fixed footer lines, then one line per Problem1 code. The
    ''' CFIIndex values in query order must run exactly 1, 2, 3 and so on, or the method throws.
    ''' </summary>
    Private Sub GenerateBLKDataFile(ByVal fileName As String)
        Dim multiRecordQuery As String = Nothing
        Dim outLine As String = Nothing

        Dim recordCount As Integer = 0
        Dim cfiIndex As Integer = 0

        ' Each Process call replaces the block file written for the plot before, so the file
        ' always reflects the database at the last call.
        Dim BLKWriter As New System.IO.StreamWriter(fileName)


        'Species List  
        multiRecordQuery = "SELECT Species.SpeciesCode, Species.SpeciesName, SpeciesMerchantabilityStandards.WoodlandKey," &
        "        SpeciesMerchantabilityStandards.CFIIndex, Species.CoopSpeciesCode, " &
        "        SpeciesMerchantabilityStandards.CUFTTopDOB, SpeciesMerchantabilityStandards.BDFTTopDOB, " &
        "        SpeciesMerchantabilityStandards.FrequencyMinDBH, SpeciesMerchantabilityStandards.BasalAreaMinDBH, " &
        "        SpeciesMerchantabilityStandards.CUFTMinDBH, SpeciesMerchantabilityStandards.BDFTMinDBH, " &
        "        SpeciesMerchantabilityStandards.LogLength, " &
        "       SpeciesMerchantabilityStandards.VolumeEquation, " &
        "        SpeciesMerchantabilityStandards.ScaleRule, " &
        "        SpeciesMerchantabilityStandards.TaperCoop, SpeciesMerchantabilityStandards.TaperCoopSubregion " &
        "FROM Species INNER JOIN SpeciesMerchantabilityStandards ON Species.SpeciesCode = SpeciesMerchantabilityStandards.SpeciesCode " &
        "        ORDER BY SpeciesMerchantabilityStandards.CFIIndex, Species.SpeciesCode;"

        ' The controller is cast to VALSAVIKController for its connection string. CType throws if
        ' the controller is of another type.
        Using BLKConnection As New OleDbConnection(CType(Me.Controller, VALSAVIKController).DBConnectionString)
            BLKConnection.Open()
            Using blkCommand As OleDbCommand = BLKConnection.CreateCommand()
                blkCommand.CommandType = CommandType.Text
                blkCommand.CommandText = multiRecordQuery

                Using blkReader As OleDbDataReader = blkCommand.ExecuteReader

                    ' recordCount is the 1-based row number, and each CFIIndex is checked against
                    ' it.
                    Do While blkReader.Read()
                        outLine = ""
                        recordCount += 1

                        'SpeciesCode
                        If (Not String.IsNullOrEmpty(blkReader("SpeciesCode").ToString)) Then
                            ' The code is passed as a string, so G0 has no effect and only the
                            ' width of 3 applies. A two-character code gets one leading space.
                            outLine &= String.Format("{0,3:G0}", blkReader("SpeciesCode").ToString) & Strings.Space(1)
                        End If
                        'SpeciesName
                        If (Not String.IsNullOrEmpty(blkReader("SpeciesCode").ToString)) Then
                            ' The species code is written again in parentheses, ahead of the name.
                            outLine &= "(" & String.Format("{0,3:G0}", blkReader("SpeciesCode").ToString) & ") "
                            If (Not String.IsNullOrEmpty(blkReader("SpeciesName").ToString)) Then
                                ' Names are cut or padded with spaces to 40 characters so the
                                ' later columns line up. An empty name adds nothing, so that
                                ' line's later columns start 41 characters earlier.
                                If (Strings.Len(blkReader("SpeciesName").ToString) > 40) Then
                                    outLine &= Strings.Mid(blkReader("SpeciesName").ToString, 1, 40) & Strings.Space(1)
                                Else
                                    outLine &= blkReader("SpeciesName").ToString & Strings.Space(40 - Strings.Len(blkReader("SpeciesName").ToString)) & Strings.Space(1)
                                End If
                            End If
                        End If
                        'CFIIndex
                        If (Not String.IsNullOrEmpty(blkReader("CFIIndex").ToString)) Then
                            outLine &= String.Format("{0,3:G0}", blkReader("CFIIndex").ToString) & Strings.Space(1)
                            ' The column value is converted to Integer for the sequence check. The
                            ' text form is what goes into the line.
                            cfiIndex = CType(blkReader("CFIIndex"), Integer)
                        Else
                            outLine &= String.Format("{0,3:G0}", 0) & Strings.Space(1)
                            ' -99 can never equal recordCount, which starts at 1, so a missing
                            ' CFIIndex always raises the sequence error.
                            cfiIndex = -99
                        End If
                        ' A gap or a duplicate breaks the sequence. Example: two rows with index 2
                        ' make the third row compare 2 with 3, and it throws.
                        If (recordCount <> cfiIndex) Then
                            ' The writer is closed before throwing, which releases the file. The
                            ' Using blocks dispose the reader and the connection as the exception
                            ' passes out.
                            BLKWriter.Close()
                            ThrowCFIIndexOutOfSequenceException(cfiIndex, recordCount, blkReader("SpeciesCode").ToString)
                        End If
                        'WoodlandSpecies  
                        If (Not String.IsNullOrEmpty(blkReader("WoodlandKey").ToString)) Then
                            ' A missing woodland key is written as 0, padded to width 3 like the
                            ' other fields.
                            outLine &= String.Format("{0,3:G0}", blkReader("WoodlandKey").ToString) & Strings.Space(1)
                        Else
                            outLine &= String.Format("{0,3:G0}", 0) & Strings.Space(1)
                        End If
                        'CUFTTopDOB 
                        If (Not String.IsNullOrEmpty(blkReader("CUFTTopDOB").ToString)) Then
                            ' Diameters are written in tenths: 7.6 becomes 76. CInt rounds halves
                            ' to even, so a stored 4.25 gives 42.
                            outLine &= String.Format("{0,3:G0}", CInt((CType(blkReader("CUFTTopDOB"), Single) * 10)).ToString()) & " "
                        Else
                            outLine &= String.Format("{0,3:G0}", 0) & Strings.Space(1)
                        End If
                        'BDFTTopDOB 
                        If (Not String.IsNullOrEmpty(blkReader("BDFTTopDOB").ToString)) Then
                            outLine &= String.Format("{0,3:G0}", CInt((CType(blkReader("BDFTTopDOB"), Single) * 10)).ToString()) & " "
                        Else
                            outLine &= String.Format("{0,3:G0}", 0) & Strings.Space(1)
                        End If
                        'FrequencyMinDBH  
                        If (Not String.IsNullOrEmpty(blkReader("FrequencyMinDBH").ToString)) Then
                            outLine &= String.Format("{0,3:G0}", CInt((CType(blkReader("FrequencyMinDBH"), Single) * 10)).ToString()) & " "
                        Else
                            outLine &= String.Format("{0,3:G0}", 0) & Strings.Space(1)
                        End If
                        'BasalAreaMinDBH  
                        If (Not String.IsNullOrEmpty(blkReader("BasalAreaMinDBH").ToString)) Then
                            outLine &= String.Format("{0,3:G0}", CInt((CType(blkReader("BasalAreaMinDBH"), Single) * 10)).ToString()) & " "
                        Else
                            outLine &= String.Format("{0,3:G0}", 0) & Strings.Space(1)
                        End If
                        'CUFTMinDBH  
                        If (Not String.IsNullOrEmpty(blkReader("CUFTMinDBH").ToString)) Then
                            outLine &= String.Format("{0,3:G0}", CInt((CType(blkReader("CUFTMinDBH"), Single) * 10)).ToString()) & " "
                        Else
                            outLine &= String.Format("{0,3:G0}", 0) & Strings.Space(1)
                        End If
                        'BDFTMinDBH  
                        If (Not String.IsNullOrEmpty(blkReader("BDFTMinDBH").ToString)) Then
                            outLine &= String.Format("{0,3:G0}", CInt((CType(blkReader("BDFTMinDBH"), Single) * 10)).ToString()) & " "
                        Else
                            outLine &= String.Format("{0,3:G0}", 0) & Strings.Space(1)
                        End If
                        'Write the record  
                        BLKWriter.WriteLine(outLine)
                    Loop
                End Using
                'Write footer lines
                outLine = "000       ALL SOFTWOOD SPECIES"
                ' The footer lines follow the species rows, and the " -1 END" line closes that
                ' section. The problem-code lines come after it in the same file.
                BLKWriter.WriteLine(outLine)
                outLine = "000       ALL HARDWOOD SPECIES"
                BLKWriter.WriteLine(outLine)
                outLine = "000       ALL SPECIES COMBINED"
                BLKWriter.WriteLine(outLine)
                outLine = " -1       END"
                BLKWriter.WriteLine(outLine)
            End Using

            ' Reads the codes of the Problem1 column in table ID 10, sorted by the numeric value
            ' of the code, so 10 comes after 9 rather than after 1.
            multiRecordQuery = "SELECT AppColumns.ColumnName,        AppColumnCodes.Code,        AppColumnCodes.CodeLabel FROM AppColumns INNER JOIN AppColumnCodes ON AppColumns.ID = AppColumnCodes.ColumnID WHERE AppColumns.ColumnName = 'Problem1' And AppColumns.TableID = 10 ORDER BY cint(AppColumnCodes.Code);"

            Using blkCommand As OleDbCommand = BLKConnection.CreateCommand()
                blkCommand.CommandType = CommandType.Text
                blkCommand.CommandText = multiRecordQuery

                ' A new reader on the same open connection. The species reader was disposed when
                ' its Using block ended.
                Using blkReader As OleDbDataReader = blkCommand.ExecuteReader
                    Do While blkReader.Read
                        outLine = ""
                        'Code
                        If (Not String.IsNullOrEmpty(blkReader("Code").ToString)) Then
                            ' Each line is the code right-aligned to two places, a comma, the code
                            ' again in parentheses and then the label. A row with an empty code
                            ' writes an empty line.
                            outLine &= String.Format("{0,2:G0}", blkReader("Code").ToString) & ","
                        End If
                        'CodeLabel
                        If (Not String.IsNullOrEmpty(blkReader("Code").ToString)) Then
                            outLine &= "(" & String.Format("{0,2:G0}", blkReader("Code").ToString) & ") "
                            If (Not String.IsNullOrEmpty(blkReader("CodeLabel").ToString)) Then
                                outLine &= blkReader("CodeLabel").ToString
                            End If
                        End If
                        'Write the record  
                        BLKWriter.WriteLine(outLine)
                    Loop
                End Using
            End Using

        End Using

        ' Closed only after the connection is disposed. The exception path closes it at the throw
        ' instead.
        BLKWriter.Close()

    End Sub

    ''' <summary>
    ''' Placeholder {1} takes the index read and {3} the expected row number. Example: CFIIndex 4 on
    ''' the third row gives "at index 4" and "An index of 3 was expected."
    ''' </summary>
    Private Sub ThrowCFIIndexOutOfSequenceException(ByVal cfiIndex As Integer, ByVal expectedIndex As Integer, ByVal speciesCode As String)
        Dim message As String = String.Format("Species Merchantability Standards CFI Index was not in sequence at index {1}, species {2}.{0}An index of {3} was expected.", Environment.NewLine, cfiIndex, speciesCode, expectedIndex)
        Throw New Exception(message)
    End Sub

#End Region

#Region "Tree Unaggregated .TUN File"

    ''' <summary>
    ''' Picks the zone's inventory and calculated field lists, builds the record for CurrentTree,
    ''' and writes it to both the binary file and the dump file.
    ''' </summary>
    Private Sub BuildTUNFileRecordForTree()
        Dim inventoryFieldList As IList(Of String)
        Dim calculatedFieldList As IList(Of String)

        Select Case Processor.ProcessingZone
            Case ProcessingZoneType.Eastern
                inventoryFieldList = GetEasternTUNRecordFieldList(TUNRecordFieldType.Inventory)
                calculatedFieldList = GetEasternTUNRecordFieldList(TUNRecordFieldType.Calculated)
            Case ProcessingZoneType.Northwestern
                inventoryFieldList = GetNWROTUNRecordFieldList(TUNRecordFieldType.Inventory)
                calculatedFieldList = GetNWROTUNRecordFieldList(TUNRecordFieldType.Calculated)
            Case ProcessingZoneType.Western
                inventoryFieldList = GetWesternTUNRecordFieldList(TUNRecordFieldType.Inventory)
                calculatedFieldList = GetWesternTUNRecordFieldList(TUNRecordFieldType.Calculated)
            Case Else
                inventoryFieldList = Nothing
                calculatedFieldList = Nothing
        End Select

        Dim treeData As TreeRecordFill = GetTUNFileRecordDataForTree(inventoryFieldList, calculatedFieldList)
        WriteTUNFileRecordData(treeData)
    End Sub

    ''' <summary>
    ''' The order of the names is the order of values in each period block of the record, so
    ''' changing it changes the binary layout a reader expects. The regen builders rely on StemCount
    ''' being second in the inventory list and on PerAcreExpansion, CalcDBH and CalcBA being the
    ''' first three calculated names.
    ''' </summary>
    Private Function GetEasternTUNRecordFieldList(ByVal recordType As TUNRecordFieldType) As IList(Of String)
        Dim result As New List(Of String)
        ' With useSoundness False the Defect fields are chosen, and GetTUNFileRecordDataForTree scales
        ' them to fractions.
        Dim useSoundness As Boolean = False

        With result
            Select Case recordType
                Case TUNRecordFieldType.Inventory
                    .Add("TreeStatus")
                    .Add("StemCount")
                    .Add("CrownClass")
                    .Add("CrownRatio")
                    .Add("Age")
                    .Add("MortalityKind")
                    .Add("Vigor")
                    .Add("TreeGrade")
                    .Add("TreeGradePot")
                    .Add("Problem1")
                    .Add("Severity1")
                    .Add("CutLeave")

                Case TUNRecordFieldType.Calculated
                    .Add("PerAcreExpansion")
                    .Add("CalcDBH")
                    .Add("CalcBA")
                    .Add("CalcTotalHeight")
                    .Add("CalcCUFTHeight")
                    If (useSoundness = True) Then
                        .Add("CalcCUFTSoundness")
                    Else
                        .Add("CalcCUFTDefect")
                    End If
                    .Add("CalcCUFTTopDOB")
                    .Add("CalcCUFTGrossVol")
                    .Add("CalcBDFTHeight")
                    If (useSoundness = True) Then
                        .Add("CalcBDFTSoundness")
                    Else
                        .Add("CalcBDFTDefect")
                    End If
                    .Add("CalcBDFTTopDOB")
                    .Add("CalcBDFTGrossVol")
            End Select
        End With

        Return result
    End Function

    ''' <summary>
    ''' Adds a second problem and severity pair and CalcFormClass, for 11 inventory and 13
    ''' calculated names. MinorPlot first and StemCount second match the fixed offsets in
    ''' GetNWROTUNFileRecordDataForRegen.
    ''' </summary>
    Private Function GetNWROTUNRecordFieldList(ByVal recordType As TUNRecordFieldType) As IList(Of String)
        Dim result As New List(Of String)
        Dim useSoundness As Boolean = False

        With result
            Select Case recordType
                Case TUNRecordFieldType.Inventory
                    .Add("MinorPlot")
                    .Add("StemCount")
                    .Add("TreeAge")
                    .Add("DMR")
                    .Add("TreeHistory")
                    .Add("CrownRatio")
                    .Add("Problem1")
                    .Add("Severity1")
                    .Add("Problem2")
                    .Add("Severity2")
                    .Add("SnagCondition")

                Case TUNRecordFieldType.Calculated
                    .Add("PerAcreExpansion")
                    .Add("CalcDBH")
                    .Add("CalcBA")
                    .Add("CalcTotalHeight")
                    .Add("CalcCUFTHeight")
                    If (useSoundness = True) Then
                        .Add("CalcCUFTSoundness")
                    Else
                        .Add("CalcCUFTDefect")
                    End If
                    .Add("CalcCUFTTopDOB")
                    .Add("CalcCUFTGrossVol")
                    .Add("CalcBDFTHeight")
                    If (useSoundness = True) Then
                        .Add("CalcBDFTSoundness")
                    Else
                        .Add("CalcBDFTDefect")
                    End If
                    .Add("CalcBDFTTopDOB")
                    .Add("CalcBDFTGrossVol")
                    .Add("CalcFormClass")
            End Select
        End With

        Return result
    End Function

    ''' <summary>
    ''' Has no CUFT or BDFT height or top-diameter fields, so the calculated list holds 8 names,
    ''' against 12 for Eastern. The inventory list holds 11 names.
    ''' </summary>
    Private Function GetWesternTUNRecordFieldList(ByVal recordType As TUNRecordFieldType) As IList(Of String)
        Dim result As New List(Of String)
        Dim useSoundness As Boolean = False

        With result
            Select Case recordType
                Case TUNRecordFieldType.Inventory
                    .Add("MinorPlot")
                    .Add("StemCount")
                    .Add("TreeAge")
                    .Add("Vigor")
                    .Add("TreeClass")
                    .Add("CrownRatio")
                    .Add("CrownClass")
                    .Add("Problem1")
                    .Add("Severity1")
                    .Add("DMUML")
                    .Add("TreeGrade")

                Case TUNRecordFieldType.Calculated
                    .Add("PerAcreExpansion")
                    .Add("CalcDBH")
                    .Add("CalcBA")
                    .Add("CalcTotalHeight")
                    If (useSoundness = True) Then
                        .Add("CalcCUFTSoundness")
                    Else
                        .Add("CalcCUFTDefect")
                    End If
                    .Add("CalcCUFTGrossVol")
                    If (useSoundness = True) Then
                        .Add("CalcBDFTSoundness")
                    Else
                        .Add("CalcBDFTDefect")
                    End If
                    .Add("CalcBDFTGrossVol")
            End Select
        End With

        Return result
    End Function

    ''' <summary>
    ''' Fills a record for CurrentTree from its measured and calculated values, one block per
    ''' period, leaving 0 wherever a value is missing or rejected.
    ''' </summary>
    Private Function GetTUNFileRecordDataForTree(ByVal inventoryFieldList As IList(Of String), ByVal calulationFieldList As IList(Of String)) As TreeRecordFill
        Dim result As New TreeRecordFill

        ' Two leading slots hold the tree number and species, then comes one block per measurement
        ' period. Example: Eastern with 3 periods gives 12 × 3 + 2 = 38 shorts and 12 × 3 = 36
        ' singles.
        Dim inventoryFieldCount As Integer = ((inventoryFieldList.Count * CurrentTree.Measurements.Count) + 2)
        Dim calculationFieldCount As Integer = (calulationFieldList.Count * CurrentTree.Measurements.Count)

        Dim icounter As Integer
        Dim rcounter As Integer

        Dim firstFlag As Boolean = False

        result.Initialize(inventoryFieldCount, calculationFieldCount)

        'IPlot--the plot
        result.ITPlot = CurrentTree.PlotNumber
        'IData  
        icounter = 0  'Array index
        ' A tree number or species code of 0 or less stays 0.
        If (CurrentTree.TreeNumber > 0) Then result.IData(icounter) = CurrentTree.TreeNumber
        icounter += 1

        If (CurrentTree.SpeciesCode > 0) Then result.IData(icounter) = CurrentTree.SpeciesCode
        icounter += 1

        ' Periods are taken in Measurements.Keys order, and that order sets the order of the
        ' blocks.
        For Each nextPeriod As Integer In CurrentTree.Measurements.Keys
            'Process the inventory fields for the period
            For Each nextField As String In inventoryFieldList
                If (CurrentTree.Measurements(nextPeriod).ContainsKey(nextField)) Then
                    ' The value must convert to Short, and negatives are left as 0. CType throws
                    ' on text that is not numeric.
                    If (Not String.IsNullOrEmpty(CurrentTree.Measurements(nextPeriod).Item(nextField)) AndAlso CType(CurrentTree.Measurements(nextPeriod).Item(nextField), Short) > -1) Then
                        result.IData(icounter) = CType(CurrentTree.Measurements(nextPeriod).Item(nextField), Short)
                    End If
                End If
                ' The index moves on even when the field is missing, so every value keeps a fixed
                ' slot. In the Eastern layout, the second period's CrownClass is always at 2 + 12
                ' + 2 = 16.
                icounter += 1
            Next

            'Process calculated fields for period
            For Each nextField As String In calulationFieldList
                If (CurrentTree.CalculatedPeriods(nextPeriod).ContainsKey(nextField)) Then
                    ' Only exactly -1 is left as 0 here. Other negative values pass through,
                    ' unlike the inventory test.
                    If (Not String.IsNullOrEmpty(CurrentTree.CalculatedPeriods(nextPeriod).Item(nextField)) AndAlso CType(CurrentTree.CalculatedPeriods(nextPeriod).Item(nextField), Single) <> -1) Then
                        If (nextField.Equals("PerAcreExpansion")) Then
                            result.CData(rcounter) = CType(CurrentTree.CalculatedPeriods(nextPeriod).Item(nextField), Single)
                        ElseIf (nextField.Equals("CalcCUFTSoundness") OrElse nextField.Equals("CalcBDFTSoundness")) Then
                            ' A soundness of 85 is stored as (100 − 85) × 0.01 = 0.15, the defect
                            ' fraction.
                            result.CData(rcounter) = (100 - CType(CurrentTree.CalculatedPeriods(nextPeriod).Item(nextField), Single)) * 0.01F
                        ElseIf (nextField.Equals("CalcCUFTDefect") OrElse nextField.Equals("CalcBDFTDefect")) Then
                            ' A defect of 15 is stored as 0.15.
                            result.CData(rcounter) = CType(CurrentTree.CalculatedPeriods(nextPeriod).Item(nextField), Single) * 0.01F
                        Else
                            result.CData(rcounter) = CType(CurrentTree.CalculatedPeriods(nextPeriod).Item(nextField), Single)
                        End If
                    End If

                End If
                ' Like icounter, this moves on for every name, so calculated slots stay aligned
                ' across periods.
                rcounter += 1
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' The binary record is ITPlot as a 4-byte integer, each short as 2 bytes and each single as 4
    ''' bytes, all little-endian, with no length prefix. The Eastern 3-period record above takes 4 +
    ''' 76 + 144 = 224 bytes.
    ''' </summary>
    Private Sub WriteTUNFileRecordData(ByVal tunData As TreeRecordFill)
        Dim rec_string As String = String.Empty

        If IsNothing(tunData) Then
            Exit Sub
        End If

        'Write the record line 
        CFITreeDataFile.Write(tunData.ITPlot) 'Integer
        For i As Integer = 0 To tunData.IData.Length - 1
            CFITreeDataFile.Write(tunData.IData(i))
        Next
        For i As Integer = 0 To tunData.CData.Length - 1
            CFITreeDataFile.Write(tunData.CData(i))
        Next

        rec_string = ""
        ' Text copy of the same values: the plot, the shorts, the ":C:" marker, then the
        ' singles, each followed by a comma. The singles use the invariant culture, so the
        ' decimal separator is always a point.
        rec_string &= CStr(tunData.ITPlot) & ","
        For i As Integer = 0 To tunData.IData.Length - 1
            rec_string &= CStr(CInt(tunData.IData(i))) & ","
        Next
        rec_string &= ":C:"
        For i As Integer = 0 To tunData.CData.Length - 1
            rec_string &= tunData.CData(i).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        Next

        CFITreeDumpFile.WriteLine(rec_string)
    End Sub

#End Region

#Region "Tree Unaggregated .TUN File - Regen Trees"

    ''' <summary>
    ''' In the Eastern zone, only regen of the current measurement period are written. The other
    ''' zones write every regen, placed by the period of the regen's own RegenPeriodID.
    ''' </summary>
    Private Sub BuildTUNFileRecordForRegen()
        Dim inventoryFieldList As IList(Of String)
        Dim calculatedFieldList As IList(Of String)
        Dim regenData As New TreeRecordFill
        Dim controllerPeriodNumber As Integer = CType(Controller, IVALSAVIKController).BusinessFacade.CurrentMeasurementPeriod.Number

        Select Case Processor.ProcessingZone
            Case ProcessingZoneType.Eastern
                inventoryFieldList = GetEasternTUNRecordFieldList(TUNRecordFieldType.Inventory)
                calculatedFieldList = GetEasternTUNRecordFieldList(TUNRecordFieldType.Calculated)

                Dim regenPeriodNumber As Integer

                If (CurrentRegen.LogElements.ContainsKey("RegenMeasKey")) Then
                    If (Not String.IsNullOrEmpty(CurrentRegen.LogElements.Item("RegenMeasKey"))) Then
                        ' The period is the second dash-separated part of RegenMeasKey. A missing
                        ' or empty key leaves it at 0, which fails the match below unless the
                        ' current period is 0.
                        regenPeriodNumber = CType(CurrentRegen.LogElements.Item("RegenMeasKey").Split("-"c)(1), Integer)
                    End If
                End If

                If (regenPeriodNumber.Equals(controllerPeriodNumber) = False) Then
                    ' Undoes the increment that counted this regen, so no ordinal is left unused
                    ' in the numbering.
                    TUNTreeCount -= 1
                    Exit Sub
                End If

                regenData = GetEasternTUNFileRecordDataForRegen(inventoryFieldList, calculatedFieldList)

            Case ProcessingZoneType.Northwestern
                inventoryFieldList = GetNWROTUNRecordFieldList(TUNRecordFieldType.Inventory)
                calculatedFieldList = GetNWROTUNRecordFieldList(TUNRecordFieldType.Calculated)
                regenData = GetNWROTUNFileRecordDataForRegen(inventoryFieldList, calculatedFieldList)

            Case ProcessingZoneType.Western
                inventoryFieldList = GetWesternTUNRecordFieldList(TUNRecordFieldType.Inventory)
                calculatedFieldList = GetWesternTUNRecordFieldList(TUNRecordFieldType.Calculated)
                regenData = GetWesternTUNFileRecordDataForRegen(inventoryFieldList, calculatedFieldList)

            Case Else
                inventoryFieldList = Nothing
                calculatedFieldList = Nothing
        End Select

        ' The record goes to both the binary file and the dump file, like a tree record.
        WriteTUNFileRecordData(regenData)
    End Sub

    ''' <summary>
    ''' The arrays are sized by the plot's period count rather than a tree's. Only tree number 0,
    ''' species, StemCount and the first three calculated values are filled, and every other slot
    ''' stays 0.
    ''' </summary>
    Private Function GetEasternTUNFileRecordDataForRegen(ByVal inventoryFieldList As IList(Of String), ByVal calulationFieldList As IList(Of String)) As TreeRecordFill
        Dim result As New TreeRecordFill

        Dim inventoryFieldCount As Integer = ((inventoryFieldList.Count * CurrentPlot.Measurements.Count) + 2)
        Dim calculationFieldCount As Integer = (calulationFieldList.Count * CurrentPlot.Measurements.Count)
        Dim controllerPeriodNumber As Integer = CType(Controller, IVALSAVIKController).BusinessFacade.CurrentMeasurementPeriod.Number

        Dim treeExists As Boolean = False

        result.Initialize(inventoryFieldCount, calculationFieldCount)

        result.ITPlot = CurrentRegen.PlotNumber
        ' A tree number of 0 in the first slot sets regen records apart from tree records.
        result.IData(0) = 0   'treeNumber

        Dim indexer As String = "SpeciesCode"

        If (CurrentRegen.LogElements.ContainsKey(indexer)) Then
            If (Not String.IsNullOrEmpty(CurrentRegen.LogElements.Item(indexer))) Then
                result.IData(1) = CType(CurrentRegen.LogElements.Item(indexer), Short)
            End If
        End If

        indexer = "StemCount"
        If (CurrentRegen.LogElements.ContainsKey(indexer)) Then
            If (Not String.IsNullOrEmpty(CurrentRegen.LogElements.Item(indexer))) Then
                ' The slot is the 2 leading slots, plus (period − 1) full blocks, plus StemCount's
                ' position 1 in the list. Period 2 with 12 inventory names gives 12 + 3 = 15. The
                ' period must lie between 1 and the plot's measurement count for the slot to fall
                ' inside the array.
                result.IData((controllerPeriodNumber - 1) * inventoryFieldList.Count + 3) = CType(CurrentRegen.LogElements.Item(indexer), Short)
            End If
        End If

        indexer = "PerAcreExpansion"
        If (CurrentRegen.CalcElements.ContainsKey(indexer)) Then
            ' PerAcreExpansion, CalcDBH and CalcBA are the first three calculated names, so they
            ' sit at offsets 0, 1 and 2 of the period's block. Period 2 with 12 names gives 12, 13
            ' and 14.
            result.CData((controllerPeriodNumber - 1) * calulationFieldList.Count) = CType(CurrentRegen.CalcElements.Item(indexer), Single)
        End If

        indexer = "CalcDBH"
        If (CurrentRegen.CalcElements.ContainsKey(indexer)) Then
            result.CData((controllerPeriodNumber - 1) * calulationFieldList.Count + 1) = CType(CurrentRegen.CalcElements.Item(indexer), Single)
        End If

        indexer = "CalcBA"
        If (CurrentRegen.CalcElements.ContainsKey(indexer)) Then
            result.CData((controllerPeriodNumber - 1) * calulationFieldList.Count + 2) = CType(CurrentRegen.CalcElements.Item(indexer), Single)
        End If

        Return result
    End Function


    Private Function GetNWROTUNFileRecordDataForRegen(ByVal inventoryFieldList As IList(Of String), ByVal calulationFieldList As IList(Of String)) As TreeRecordFill
        Dim result As New TreeRecordFill
        Dim inventoryFieldCount As Integer = ((inventoryFieldList.Count * CurrentPlot.Measurements.Count) + 2)
        Dim calculationFieldCount As Integer = (calulationFieldList.Count * CurrentPlot.Measurements.Count)
        ' The period comes from the regen's own RegenPeriodID rather than from the current
        ' measurement period.
        Dim controllerPeriodNumber As Integer = CType(Controller, IVALSAVIKController).BusinessFacade.GetPeriod(CurrentRegen.RegenPeriodID).Number

        Dim treeExists As Boolean = False


        result.Initialize(inventoryFieldCount, calculationFieldCount)

        result.ITPlot = CurrentRegen.PlotNumber
        result.IData(0) = 0   'treeNumber()

        Dim indexer As String = "SpeciesCode"

        If (CurrentRegen.LogElements.ContainsKey(indexer)) Then
            If (Not String.IsNullOrEmpty(CurrentRegen.LogElements.Item(indexer))) Then
                result.IData(1) = CType(CurrentRegen.LogElements.Item(indexer), Short)
            End If
        End If

        indexer = "MinorPlot"
        If (CurrentRegen.LogElements.ContainsKey(indexer)) Then
            If (Not String.IsNullOrEmpty(CurrentRegen.LogElements.Item(indexer))) Then
                ' MinorPlot is first in this zone's inventory list, so it sits at offset 2, just
                ' ahead of StemCount at 3.
                result.IData((controllerPeriodNumber - 1) * inventoryFieldList.Count + 2) = CType(CurrentRegen.LogElements.Item(indexer), Short)
            End If
        End If
        indexer = "StemCount"
        If (CurrentRegen.LogElements.ContainsKey(indexer)) Then
            If (Not String.IsNullOrEmpty(CurrentRegen.LogElements.Item(indexer))) Then
                result.IData((controllerPeriodNumber - 1) * inventoryFieldList.Count + 3) = CType(CurrentRegen.LogElements.Item(indexer), Short)
            End If
        End If

        indexer = "PerAcreExpansion"
        If (CurrentRegen.CalcElements.ContainsKey(indexer)) Then
            result.CData((controllerPeriodNumber - 1) * calulationFieldList.Count) = CType(CurrentRegen.CalcElements.Item(indexer), Single)
        End If

        indexer = "CalcDBH"
        If (CurrentRegen.CalcElements.ContainsKey(indexer)) Then
            result.CData((controllerPeriodNumber - 1) * calulationFieldList.Count + 1) = CType(CurrentRegen.CalcElements.Item(indexer), Single)
        End If

        indexer = "CalcBA"
        If (CurrentRegen.CalcElements.ContainsKey(indexer)) Then
            result.CData((controllerPeriodNumber - 1) * calulationFieldList.Count + 2) = CType(CurrentRegen.CalcElements.Item(indexer), Single)
        End If

        Return result
    End Function


    ''' <summary>
    ''' Same placement as the Northwestern builder, without MinorPlot. With 8 calculated names,
    ''' period 2 puts its three values at 8, 9 and 10.
    ''' </summary>
    Private Function GetWesternTUNFileRecordDataForRegen(ByVal inventoryFieldList As IList(Of String), ByVal calulationFieldList As IList(Of String)) As TreeRecordFill
        Dim result As New TreeRecordFill
        Dim inventoryFieldCount As Integer = ((inventoryFieldList.Count * CurrentPlot.Measurements.Count) + 2)
        Dim calculationFieldCount As Integer = (calulationFieldList.Count * CurrentPlot.Measurements.Count)
        Dim controllerPeriodNumber As Integer = CType(Controller, IVALSAVIKController).BusinessFacade.GetPeriod(CurrentRegen.RegenPeriodID).Number
        Dim treeExists As Boolean = False
        result.Initialize(inventoryFieldCount, calculationFieldCount)

        result.ITPlot = CurrentRegen.PlotNumber
        result.IData(0) = 0   'treeNumber()

        Dim indexer As String = "SpeciesCode"
        If (CurrentRegen.LogElements.ContainsKey(indexer)) Then
            If (Not String.IsNullOrEmpty(CurrentRegen.LogElements.Item(indexer))) Then
                result.IData(1) = CType(CurrentRegen.LogElements.Item(indexer), Short)
            End If
        End If

        indexer = "StemCount"
        If (CurrentRegen.LogElements.ContainsKey(indexer)) Then
            If (Not String.IsNullOrEmpty(CurrentRegen.LogElements.Item(indexer))) Then
                result.IData((controllerPeriodNumber - 1) * inventoryFieldList.Count + 3) = CType(CurrentRegen.LogElements.Item(indexer), Short)
            End If
        End If

        indexer = "PerAcreExpansion"
        If (CurrentRegen.CalcElements.ContainsKey(indexer)) Then
            result.CData((controllerPeriodNumber - 1) * calulationFieldList.Count) = CType(CurrentRegen.CalcElements.Item(indexer), Single)
        End If

        indexer = "CalcDBH"
        If (CurrentRegen.CalcElements.ContainsKey(indexer)) Then
            result.CData((controllerPeriodNumber - 1) * calulationFieldList.Count + 1) = CType(CurrentRegen.CalcElements.Item(indexer), Single)
        End If

        indexer = "CalcBA"
        If (CurrentRegen.CalcElements.ContainsKey(indexer)) Then
            result.CData((controllerPeriodNumber - 1) * calulationFieldList.Count + 2) = CType(CurrentRegen.CalcElements.Item(indexer), Single)
        End If

        Return result
    End Function

#End Region

#Region "Utility"

    ''' <summary>
    ''' Also advances TUNTreeCount, which is how Process numbers every tree or regen after the first
    ''' in each list.
    ''' </summary>
    Public Overrides Sub IncrementProcessedItemCount()
        MyBase.IncrementProcessedItemCount()
        TUNTreeCount += 1
    End Sub

    ''' <summary>
    ''' Closes the three output files and resets the state, so the next Process call recreates them
    ''' and numbering starts again at 1. The block file is not held open, since GenerateBLKDataFile
    ''' closes it itself.
    ''' </summary>
    Public Overrides Sub ClearProcessingDetail()
        MyBase.ClearProcessingDetail()

        CFIPlotReferenceDataFile.Close()
        CFITreeDataFile.Close()
        CFITreeDumpFile.Close()

        FilesNeedToBePrepared = True
        TUNTreeCount = 0
    End Sub

#End Region

#Region "Private Classes"

    ''' <summary>
    ''' One output record: the plot number, the short values and the single values, in the order the
    ''' binary and dump files write them.
    ''' </summary>
    Private Structure TreeRecordFill
        Public ITPlot As Integer
        Public IData As Short()
        Public CData As Single()

        ''' <summary>
        ''' Sizes both arrays to the counts and sets every element to 0, so any slot no builder
        ''' fills is written as 0. A count of 0 gives an empty array, because the upper bound
        ''' becomes -1.
        ''' </summary>
        Public Sub Initialize(ByVal iFieldcount As Integer, ByVal rFieldcount As Integer)
            ReDim IData(iFieldcount - 1)
            ReDim CData(rFieldcount - 1)

            For iField As Integer = 0 To iFieldcount - 1
                IData(iField) = 0
            Next

            For rField As Integer = 0 To rFieldcount - 1
                CData(rField) = 0
            Next
        End Sub

    End Structure

#End Region

    ''' <summary>
    ''' Chooses which of the two lists a zone's field-list function returns.
    ''' </summary>
    Private Enum TUNRecordFieldType
        Inventory
        Calculated
    End Enum

End Class
