' Writes fixed-width text reports for a list of plots into the controller's output file: plot
' listings, plot error-check listings and tally sheets, plus an empty tally form. Each row's
' layout comes from the ReportColumns, AppColumns and ReportHeaders tables, read over OleDb.
' GeneratePlotReport walks the chosen plots through process lists and prints, for each plot, a
' plot block, a tree section and a regen section, each section on a new page. GenerateBlankTally
' builds the same sheets with no data. Every cell passes through SetPrtVariables, which turns a
' value, its FieldFormat and its TallyFormat into a listing string and a tally string. All print
' routines share the module-level Report writer, and page breaks come from comparing its LineCount
' with the LinesPerPage that AdjustLinesPerPage sets before printing starts.
Imports C1.C1Report
Imports System.ComponentModel.Composition
Imports System.Data.OleDb
Imports System.Text

Imports Quarara.Business.Validation.Valsavik.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Core
Imports Quarara.Core.UI
Imports Quarara.Core.UI.TextReports
Imports Quarara.Core.UI.WinForms

Namespace GenericReport
Public Module PrintReports
    ''' <summary>
    ''' Holds the writer for the current run. Each Generate routine replaces it with a new writer on
    ''' the controller's output file, and every print routine receives it by reference, so all
    ''' sections of a run go into one file.
    ''' </summary>
    Private Report As VALSAVIKTextReport = Nothing
    ''' <summary>
    ''' Created only for error-check listings, on the controller's ErrFile with 50 passed where
    ''' Report gets 80. It is closed in the Finally blocks whenever the field holds a writer.
    ''' </summary>
    Private ErrorReport As VALSAVIKTextReport = Nothing

    ''' <summary>
    ''' Set by PrintReportTree when a configured tree column has no matching key in a tree's
    ''' measurements. GeneratePlotReport clears it at the start of a run and checks it before each
    ''' tree, so once it is set, the rest of that run prints no more trees. It also limits the
    ''' mapping-error message box to one showing per run.
    ''' </summary>
    Public DNEerror As Boolean = False

    ''' <summary>
    ''' Writes a PlotListing, PlotTally or ErrorCheckListing report for the plots in plotIDList.
    ''' Plots come from the plot process list in the order it returns them. For each plot it writes,
    ''' in this order: a new section (except for the first plot), the plot block, any broken-check
    ''' lines, the tree header on a new page, the tree rows or blank tree slots, and the regen
    ''' header on a new page. It then writes the regen rows, or for tally sheets a set of blank
    ''' regen lines. The progress dialog's primary bar counts plots; its secondary bar counts trees
    ''' or regen records.
    ''' </summary>
    Public Sub GeneratePlotReport(controller As IModuleController, typeofreport As ReportType, plotIDList As List(Of Guid))
        ' The controller must be a VALSAVIKController, or DirectCast throws before anything is
        ' opened.
        Dim theController = DirectCast(controller, VALSAVIKController)
        Dim oldCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
        Dim progressDialog As New ProgressDialogForm()

        Dim plotProcess As IProcessList = Nothing
        Dim aPlot As IPlot = Nothing

        Dim tProcess As IProcessList = Nothing
        Dim aTree As ITree = Nothing

        ' The flag lives at module level and keeps its value between runs, so it is cleared here.
        ' Otherwise a mapping error from an earlier run would stop every tree in this one.
        DNEerror = False

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Lets the wait cursor paint before the setup below, which can block. The loops call
        ' DoEvents again so the dialog's labels update and its Cancel button can be clicked.
        System.Windows.Forms.Application.DoEvents()

        ' Build Plot list via IProcess class
        plotProcess = theController.BusinessFacade.GetPlotProcessList
        ' Limits the process list to the selected plots. plotIDList.Count is also used as the
        ' primary progress maximum and as the "of N" total, so those figures follow the list
        ' passed in, not the number of plots the process list actually returns.
        plotProcess.IDAcceptList = plotIDList

        ' Opened with append set to False, so an existing output file is replaced. The Finally
        ' block below closes it even when printing throws.
        Report = New VALSAVIKTextReport(New IO.StreamWriter(theController.OutputFile, False, Encoding.UTF8), 80)

        Try
        ' The dialog caption depends on the report type. The ErrorCheckListing case also opens the
        ' error writer and turns on error checking for plots.
        Select Case typeofreport
            Case ReportType.PlotListing
                progressDialog.Text = "Generating Plot Listing"
            Case ReportType.PlotTally
                progressDialog.Text = "Generating Plot Tally Sheets"
            Case ReportType.ErrorCheckListing
                progressDialog.Text = "Generating Plot Error Listing"
                ErrorReport = New VALSAVIKTextReport(New IO.StreamWriter(theController.ErrFile, False, Encoding.UTF8), 50)
                ' With error checking on, each plot the list returns carries the BrokenErrorChecks
                ' text that is printed after its plot block.
                plotProcess.UseErrorChecking = True
        End Select

        progressDialog.Show()
        System.Windows.Forms.Application.DoEvents()

            ' This must run before anything is printed: the page-fit checks in this loop and in
            ' PrintReportTree compare LineCount against the LinesPerPage set here.
            AdjustLinesPerPage(theController, Report, typeofreport)

            progressDialog.PrimaryProgressBar.Maximum = plotIDList.Count

            Dim plotCount As Integer = 1
            ' TryCast returns Nothing for an item that is not an IPlot, and that ends the loop
            ' just as the end of the list does.
            aPlot = TryCast(plotProcess.NextItem, IPlot)
            While aPlot IsNot Nothing
                ' Canceled is only checked here, once per plot. A cancel therefore lets the
                ' current plot finish before the loop exits and the Finally block closes the
                ' writers.
                If progressDialog.Canceled Then Exit While

                progressDialog.PrimaryLabel.Text = String.Format("Plots  {0} of {1}", plotCount, plotIDList.Count)
                progressDialog.SecondaryLabel.Text = String.Empty

                ' Each plot after the first begins a new report section; the first plot is written
                ' without calling NewSection.
                If (plotCount > 1) Then Call Report.NewSection()

                'Write successful iPlot print to Report
                PrintReportPlot(theController, "Plot", aPlot, Report, typeofreport)

                Select Case typeofreport
                    Case ReportType.ErrorCheckListing
                        ' The broken-check text is split on line breaks, with empty lines dropped.
                        ' Before each line a new page starts when no line is left: for example,
                        ' LinesPerPage 60 and LineCount 60 gives 60 - 60 = 0, which is less than
                        ' 1.
                        Dim brokenrow As String() = aPlot.BrokenErrorChecks.ToString.Split(New String() {System.Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                        For Each aline As String In brokenrow
                            If (Report.LinesPerPage - Report.LineCount) < 1 Then Report.NewPage()
                            Report.WriteLine(aline)
                        Next
                End Select

                ' Write Header Rows 1/2 for Trees.
                PrintReportTreeHeader(theController, plotCount, "Tree", 2, aPlot, Report, typeofreport)

                ' A plot with trees gets one printed block per tree. A plot without trees gets
                ' blank tree slots, which fill the rest of the page instead.
                If (aPlot.PlotTrees.Count > 0) Then
                    progressDialog.SecondaryProgressBar.Maximum = aPlot.PlotTrees.Count
                    progressDialog.SecondaryProgressBar.Value = 0

                    Dim treeCount As Integer = 1
                    ' Trees are fetched by plot key. PlotTrees.Count only sets the progress
                    ' totals; the loop itself ends when the tree process list returns Nothing.
                    tProcess = theController.BusinessFacade.GetTreeProcessList(aPlot.PlotKey)

                    Select Case typeofreport
                        Case ReportType.ErrorCheckListing
                            ' Error listings turn on checking for trees too, so each tree's
                            ' BrokenErrorChecks text can be printed under its rows.
                            tProcess.UseErrorChecking = True
                    End Select

                    aTree = TryCast(tProcess.NextItem, ITree)
                    While aTree IsNot Nothing

                        ' Once a column-mapping error has been found, this exits at the first tree
                        ' of this plot and of every later plot in the run, because the flag stays
                        ' set.
                        If DNEerror Then Exit While

                        progressDialog.SecondaryLabel.Text = String.Format("Trees  {0} of {1}", treeCount, aPlot.PlotTrees.Count)

                        ' Writes every period line for this tree. It may first restart the page
                        ' with the tree header if the tree will not fit.
                        PrintReportTree(theController, "Tree", plotCount, aPlot, aTree, Report, typeofreport)

                        Select Case typeofreport
                            Case ReportType.ErrorCheckListing
                                ' Uses the same split and page-break rule as the plot's broken
                                ' checks above, applied to the tree's own BrokenErrorChecks text.
                                Dim brokenrow As String() = aTree.BrokenErrorChecks.ToString.Split(New String() {System.Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                                For Each aline As String In brokenrow
                                    If (Report.LinesPerPage - Report.LineCount) < 1 Then Report.NewPage()
                                    Report.WriteLine(aline)
                                Next
                        End Select

                        ' The next tree is fetched before the counters move on, so the loop
                        ' condition sees it on the next pass.
                        aTree = TryCast(tProcess.NextItem, ITree)

                        treeCount += 1
                        progressDialog.SecondaryProgressBar.Value += 1

                        System.Windows.Forms.Application.DoEvents()
                    End While
                Else
                    ' Sizes the bar to the number of four-line slots left on the page. For
                    ' example, 60 lines per page with 20 used gives CInt(40 / 4) = 10.
                    progressDialog.SecondaryProgressBar.Maximum = CInt((Report.LinesPerPage - Report.LineCount) / 4)
                    progressDialog.SecondaryProgressBar.Value = 0

                    ' Each PrintBlankReportTree call writes two group lines and a blank line. The
                    ' loop ends only because those writes raise LineCount until fewer than four
                    ' lines remain.
                    While ((Report.LinesPerPage - Report.LineCount) >= 4)
                        progressDialog.SecondaryLabel.Text = String.Format("Trees  {0} of {1}", progressDialog.SecondaryProgressBar.Value, progressDialog.SecondaryProgressBar.Maximum)
                        PrintBlankReportTree(theController, "Tree", Report)
                        System.Windows.Forms.Application.DoEvents()
                    End While
                End If

                ' Header form 2 again forces a new page, so the regen section never shares a page
                ' with the trees.
                PrintReportRegenHeader(theController, "Regen", 2, aPlot, Report, typeofreport)

                ' Listings and error listings print every stored regen record of the plot. Tally
                ' sheets skip stored records and get blank regen tally lines in the Else branch.
                If (typeofreport <> ReportType.PlotTally) Then
                    progressDialog.SecondaryProgressBar.Maximum = aPlot.PlotRegen.Count
                    progressDialog.SecondaryProgressBar.Value = 0

                    Dim regenCount As Integer = 1
                    ' Regen records are fetched by plot key, and the loop ends when this list
                    ' returns Nothing, whatever PlotRegen.Count is.
                    Dim regenProcess As IProcessList = theController.BusinessFacade.GetRegenProcessList(aPlot.PlotKey)

                    Select Case typeofreport
                        Case ReportType.ErrorCheckListing
                            regenProcess.UseErrorChecking = True
                    End Select

                    ' TryCast gives Nothing for an item that is not an IRegen, which ends the
                    ' loop.
                    Dim aregen As IRegen = TryCast(regenProcess.NextItem, IRegen)

                    While aregen IsNot Nothing
                        progressDialog.SecondaryLabel.Text = String.Format("Regeneration  {0} of {1}", regenCount, aPlot.PlotRegen.Count)

                        Select Case typeofreport
                            Case ReportType.PlotListing
                                PrintReportRegn(theController, "Regen", aPlot, aregen, Report, typeofreport)

                            Case ReportType.ErrorCheckListing

                                ' Error listings print the regen line first, then its broken-check
                                ' lines, using the same page-break rule as plots and trees.
                                PrintReportRegn(theController, "Regen", aPlot, aregen, Report, typeofreport)
                                Dim brokenrow As String() = aregen.BrokenErrorChecks.ToString.Split(New String() {System.Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                                For Each aline As String In brokenrow
                                    If (Report.LinesPerPage - Report.LineCount) < 1 Then Report.NewPage()
                                    Report.WriteLine(aline)
                                Next

                        End Select

                        aregen = TryCast(regenProcess.NextItem, IRegen)

                        regenCount += 1
                        progressDialog.SecondaryProgressBar.Value += 1

                        System.Windows.Forms.Application.DoEvents()
                    End While
                Else
                    Select Case typeofreport
                        Case ReportType.PlotTally
                            ' Writes up to ten blank regen lines, each followed by a blank line,
                            ' for as long as two lines remain on the page.
                            PrintBlankReportTallyRegn(theController, "Regen", Report)
                    End Select

                End If

                ' Get Next Plot Record
                aPlot = TryCast(plotProcess.NextItem, IPlot)

                plotCount += 1
                progressDialog.PrimaryProgressBar.Value += 1

                System.Windows.Forms.Application.DoEvents()
            End While

        Catch ex As Exception
            Throw ex
        Finally
            ' Report is closed whether printing finished, was cancelled or threw.
            Report.Close()

            ' ErrorReport is closed only when the field holds a writer.
            If ErrorReport IsNot Nothing Then
                ErrorReport.Close()
            End If

            ' The dialog is closed last, after both writers, so it stays up until the files are
            ' closed.
            progressDialog.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes an empty tally form to the output file, using the tally page length and the current
    ''' measurement period's year, with no plot data. It writes, in order: the blank plot page with
    ''' its group headers and blank data lines, a tree page filled with blank tree slots while at
    ''' least five lines remain, and a regen page with up to ten blank regen lines. The StatusBusy
    ''' object is disposed when the Using block ends, after the Finally block has closed the report.
    ''' </summary>
    Public Sub GenerateBlankTally(controller As IModuleController)
        Dim theController = DirectCast(controller, VALSAVIKController)
        Using statusBusy = New StatusBusy("Generating Blank Tally sheet...",
            theController.AppController.GetUISiteByName("MainStatusStripLabel"))
            Dim layout As Integer = 0

            Try
                ' A new writer replaces whatever Report held before and overwrites the output
                ' file.
                Report = New VALSAVIKTextReport(New IO.StreamWriter(theController.OutputFile, False, Encoding.UTF8), 80)
                ' The tally page length must be set before the fill loop below measures the
                ' remaining lines.
                AdjustLinesPerPage(theController, Report, ReportType.PlotTally)

                PrintBlankReportPlot(theController, layout, "Plot", Report)

                PrintBlankReportTreeHeader(theController, "Tree", Report)
                ' Each blank tree slot takes three lines; this loop stops once fewer than five
                ' lines remain.
                While ((Report.LinesPerPage - Report.LineCount) >= 5)
                    PrintBlankReportTree(theController, "Tree", Report)
                End While

                ' Starts a new page for the regen part of the form.
                PrintBlankReportRegenerationHeader(theController, Report)
                PrintBlankReportTallyRegn(theController, "Regen", Report)
            Catch ex As Exception
                Throw ex
            Finally
                Report.Close()

                If ErrorReport IsNot Nothing Then
                    ErrorReport.Close()
                End If
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Reads the page length from the ReportColumns rows whose ReportSection is
    ''' 'ReportLinesPerPage'. Tally sheets take the TallyFormat column; every other report type
    ''' takes FieldFormat. When several rows match, the last non-null value read wins. With no
    ''' matching row, or a null value, LinesPerPage keeps whatever the report was constructed with.
    ''' A value that is not numeric makes CInt throw.
    ''' </summary>
    Private Sub AdjustLinesPerPage(controller As VALSAVIKController, ByRef report As VALSAVIKTextReport, typeofreport As ReportType)
        Using olecon = New OleDbConnection(controller.DBConnectionString)
            olecon.Open()
            Using olecmd = olecon.CreateCommand()
                olecmd.CommandType = CommandType.Text
                olecmd.CommandText =
                    "SELECT ReportColumns.ReportSection, " & _
                    "       ReportColumns.FieldFormat, ReportColumns.TallyFormat " & _
                    "FROM   ReportColumns " & _
                    "WHERE  ReportColumns.ReportSection='ReportLinesPerPage';"

                Using oleread = olecmd.ExecuteReader()
                    ' HasRows is checked first; with no rows nothing changes.
                    If (oleread.HasRows) Then
                        While (oleread.Read())
                            Select Case typeofreport
                                Case ReportType.ErrorCheckListing
                                    If Not oleread.IsDBNull(oleread.GetOrdinal("FieldFormat")) Then
                                        report.LinesPerPage = CInt(oleread.Item("FieldFormat"))
                                    End If
                                Case ReportType.PlotListing
                                    If Not oleread.IsDBNull(oleread.GetOrdinal("FieldFormat")) Then
                                        report.LinesPerPage = CInt(oleread.Item("FieldFormat"))
                                    End If
                                Case ReportType.PlotTally
                                    If Not oleread.IsDBNull(oleread.GetOrdinal("TallyFormat")) Then
                                        report.LinesPerPage = CInt(oleread.Item("TallyFormat"))
                                    End If
                                Case Else
                                    If Not oleread.IsDBNull(oleread.GetOrdinal("FieldFormat")) Then
                                        report.LinesPerPage = CInt(oleread.Item("FieldFormat"))
                                    End If
                            End Select
                        End While
                    End If
                End Using
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Builds the plot block as one TextReportElement with two children. The first is a title
    ''' element given the plot number and the current page count; the second is a data element built
    ''' from the plot. The block is written with a single WriteLine, and LineCount is then raised by
    ''' the element's own line count, so the page checks later in the plot account for the whole
    ''' block.
    ''' </summary>
    Private Sub PrintReportPlot(controller As VALSAVIKController, ReportSection As String, aplot As IPlot,
                                ByRef report As VALSAVIKTextReport, typeofreport As ReportType)
        Dim OutputLine As String = ""
        Dim plotListingElement As TextReportElement = Nothing
        Dim plotListingTitleElement As PlotListingTitleElement = Nothing
        Dim plotListingDataElement As PlotListingElement = Nothing

        plotListingElement = New TextReportElement()
        plotListingTitleElement = New PlotListingTitleElement(controller, typeofreport, aplot.PlotNumber, report.PageCount)
        plotListingElement.AddChildElement(plotListingTitleElement)

        plotListingDataElement = New PlotListingElement(controller, typeofreport, aplot)
        plotListingElement.AddChildElement(plotListingDataElement)

        report.WriteLine(plotListingElement.ToString())
        report.LineCount = report.LineCount + plotListingElement.GetNumberOfLines()
    End Sub


    ''' <summary>
    ''' Starts a new page when intHdrForm is 2, then writes the header block built by
    ''' TreeListingHeaderElement for this section, plot and report type. The text goes out through
    ''' Write rather than WriteLine, and LineCount is raised by the element's reported line count.
    ''' PrintReportTree calls this again in the middle of a plot whenever a tree will not fit, so
    ''' every continued page repeats the header.
    ''' </summary>
    Private Sub PrintReportTreeHeader(controller As VALSAVIKController, PlotCount As Integer,
                                      ReportSection As String, intHdrForm As Integer, aplot As IPlot,
                                      ByRef report As VALSAVIKTextReport, typeofreport As ReportType)
        Dim OutputLine As String = ""
        Dim treeListingElement As TextReportElement = Nothing
        Dim treeListingHeaderElement As TreeListingHeaderElement = Nothing

        If (intHdrForm = 2) Then
            report.NewPage()
        End If

        treeListingElement = New TextReportElement()
        treeListingHeaderElement = New TreeListingHeaderElement(controller, aplot, ReportSection, intHdrForm, report, typeofreport)
        treeListingElement.AddChildElement(treeListingHeaderElement)

        report.Write(treeListingElement.ToString())
        report.LineCount = report.LineCount + treeListingElement.GetNumberOfLines()
    End Sub

    ''' <summary>
    ''' Formats one report cell two ways: PrtVariable for listings and PrtTallyVariable for tally
    ''' sheets. The first four characters of FieldFormat pick the rule: 'TEXT,width,indent',
    ''' 'DATE,indent', or anything else, which is used directly as a composite format such as
    ''' '{0,6:0.0}'. A value counts as blank when it is empty or '-1'. A blank gives spaces in the
    ''' listing form and the TallyFormat text in the tally form, so the tally sheet shows a space to
    ''' fill in. FieldFormat needs at least four characters or Substring throws.
    ''' </summary>
    Public Sub SetPrtVariables(FieldValue As String, ByRef PrtVariable As String, ByRef PrtTallyVariable As String,
                               ByRef strListRemarks As String, ByRef strTallyRemarks As String,
                               FieldName As String, FieldFormat As String, FieldTallyFormat As String)
        Dim widthLeftOfDecimal As Integer = 0
        Dim widthRightOfDecimal As Integer = 0
        Dim widthBeforeDecimal As Integer = 0
        Dim widthAfterDecimal As Integer = 0

        Dim dataLen As Integer = FieldValue.Length
        Dim intPosition As Integer = 0

        '  Note : 10/22/2012  For the TreeRemarks Fields, because of 2 other fields
        '    being placed into this UDT prt file element, the format string will be
        '    as follows (from data in the ReportColumns table of the IDB.  MUST
        '    ACCOMODATE this when tabulating what will go into the file.

        ' #################################
        ' Get the Strings to Start PrintFuels Print Statements
        ' #################################
        Select Case FieldFormat.Substring(0, 4)
            Case "TEXT"
                ' A TEXT format needs exactly three comma-separated parts: the second is the cell
                ' width and the third the number of leading spaces. For example, 'TEXT,5,2' gives
                ' width 5 and indent 2. With any other number of parts both stay 0, so a filled
                ' value passes through unpadded and a blank becomes an empty string.
                Dim fieldFormatDetails() As String = FieldFormat.Split(",")
                If (fieldFormatDetails.Length = 3) Then
                    widthLeftOfDecimal = CInt(fieldFormatDetails(1))
                    widthAfterDecimal = CInt(fieldFormatDetails(2))

                Else
                    '  these will be tree remarks fields that have a format string comprised of
                    '   3 different fields delimited by a semicolon in the ReportColumns table,
                    '   with 1st field TreeNumber, 2nd field TreeRemarks, 3rd field SpeciesCode
                    '    pare off the TreeRemarks field

                End If

            Case "DATE"
                ' A DATE format has two parts; the second is the number of spaces placed before
                ' the date.
                Dim dateFieldFormatDetails() As String = FieldFormat.Split(",")

                If (dateFieldFormatDetails.Length = 2) Then
                    widthAfterDecimal = CInt(dateFieldFormatDetails(1))
                    widthRightOfDecimal = Len(FieldTallyFormat)
                Else
                End If
        End Select
        ' #################################
        ' End Get the Strings to Start PrintFuels Print Statements
        ' #################################

        ' #################
        ' Create Spaces
        ' #################

        Select Case FieldFormat.Substring(0, 4)
            Case "TEXT"
                ' The -1 test treats that value the same as an empty one in all three branches.
                If (Not String.IsNullOrEmpty(FieldValue)) AndAlso (FieldValue <> "-1") Then

                    If (dataLen <> widthLeftOfDecimal) Then
                        widthRightOfDecimal = dataLen
                    End If

                    ' Pads the value on the right to the width, then on the left by the indent.
                    ' For example, 'AB' with 'TEXT,5,2' becomes two spaces, 'AB' and three spaces,
                    ' seven characters in all. PadRight never truncates, so a value longer than
                    ' the width widens the cell and pushes every later column on the line to the
                    ' right.
                    PrtVariable = FieldValue.Substring(0, dataLen).PadRight(widthLeftOfDecimal).PadLeft(widthAfterDecimal + widthLeftOfDecimal)
                    PrtTallyVariable = PrtVariable

                Else
                    PrtVariable = Space(widthAfterDecimal + widthLeftOfDecimal)
                    If (Len(FieldTallyFormat) <= widthLeftOfDecimal) Then
                        ' A blank TEXT cell's tally form is indent spaces, then TallyFormat, then
                        ' spaces up to the width. For example, indent 2, width 5 and TallyFormat
                        ' '__' give '  __   '. A TallyFormat longer than the width is cut to the
                        ' width in the Else branch.
                        PrtTallyVariable = Space(widthAfterDecimal) & FieldTallyFormat & Space(widthLeftOfDecimal - Len(FieldTallyFormat))

                    Else
                        PrtTallyVariable = Space(widthAfterDecimal) & Left(FieldTallyFormat, widthLeftOfDecimal)

                    End If

                End If

            Case "DATE"
                dataLen = "MM/dd/yyyy".Length

                If (Not String.IsNullOrEmpty(FieldValue)) AndAlso (FieldValue <> "-1") Then
                    ' Widens the indent by the amount TallyFormat is longer than the ten-character
                    ' date, so a filled date ends in the same column as a blank one. For example,
                    ' indent 2 with a 12-character TallyFormat gives 2 + 12 - 10 = 4 spaces, 14
                    ' columns in all, the same as a blank cell's 2 + 12.
                    widthAfterDecimal = widthAfterDecimal + Len(FieldTallyFormat) - Len("MM/dd/yyyy")
                    ' The value must convert to a Date under the current culture, or CType throws.
                    PrtVariable = Space(widthAfterDecimal) & CType(FieldValue, Date).ToString("MM/dd/yyyy")

                    PrtTallyVariable = PrtVariable

                Else
                    dataLen = Len(FieldTallyFormat)
                    ' Blank dates take indent plus TallyFormat length in both forms, which matches
                    ' the width of a filled date above.
                    PrtVariable = Space(widthAfterDecimal + (dataLen))
                    PrtTallyVariable = Space(widthAfterDecimal) & FieldTallyFormat

                End If

            Case Else
                ' ############################################
                '  TEXT and DATE are custom formats; numeric fields use FieldFormat
                '   directly as the format string.
                ' ##############################################
                widthLeftOfDecimal = CInt(FieldFormat.Split(",")(1).Split(":")(0))   ' columns before the decimal point

                If (Not String.IsNullOrEmpty(FieldValue)) AndAlso (FieldValue <> "-1") Then
                    ' FieldValue is a String, which does not implement IFormattable, so the
                    ' pattern after the colon is ignored. The text appears as given, aligned
                    ' within the width.
                    PrtVariable = String.Format(FieldFormat, FieldValue)
                    PrtTallyVariable = PrtVariable

                Else
                    PrtVariable = Space(widthLeftOfDecimal)
                    ' Fits the tally text to exactly the width: padded on the left when shorter,
                    ' cut when longer. For example, width 6 with '__' gives four spaces followed
                    ' by '__'.
                    If (Len(FieldTallyFormat) < widthLeftOfDecimal) Then
                        FieldTallyFormat = Space(widthLeftOfDecimal - Len(FieldTallyFormat)) + FieldTallyFormat
                    Else
                        If (Len(FieldTallyFormat) > widthLeftOfDecimal) Then
                            FieldTallyFormat = Left(FieldTallyFormat, widthLeftOfDecimal)
                        End If
                    End If

                    ' widthAfterDecimal is still 0 on this path, so the outer PadLeft adds nothing
                    ' and the tally cell is exactly the width.
                    PrtTallyVariable = FieldTallyFormat.Substring(0, widthLeftOfDecimal).PadRight(widthLeftOfDecimal).PadLeft(widthAfterDecimal + widthLeftOfDecimal)
                End If

        End Select
        ' #################
        ' Create Spaces
        ' #################

    End Sub

    ''' <summary>
    ''' Writes the regen section header. When intHdrForm is 2 it starts a new page and writes a
    ''' title line: the plot number, the upper-cased reservation name, the current period year, a
    ''' caption for the report type, and a page field. Tally sheets then add a packet line aligned
    ''' to the right. In every case it writes a blank line followed by each ReportHeaders row for
    ''' ReportSection, ordered by group and line number.
    ''' </summary>
    Private Sub PrintReportRegenHeader(controller As VALSAVIKController, ReportSection As String, ByRef intHdrForm As Integer,
                                       aplot As IPlot, ByRef report As VALSAVIKTextReport, typeofreport As ReportType)
        Dim OutputLine As String = String.Empty
        Dim strHdr1Txt As String = String.Empty
        Dim strHdr2Txt As String = String.Empty
        Dim strHdr3Txt As String = String.Empty
        Dim strPg1 As String = String.Empty
        Dim strHdrTxt As String = String.Empty

        If (intHdrForm = 2) Then
            report.NewPage()

            Select Case typeofreport
                Case ReportType.ErrorCheckListing
                    strHdrTxt = "CFI PLOT ERROR CHECK REPORT"
                Case ReportType.PlotListing
                    strHdrTxt = "CFI PLOT LISTING"
                Case ReportType.PlotTally
                    strHdrTxt = "CFI PLOT TALLY (REGEN DATA)"
            End Select

            ' Print H1 (L1) Plot No:  _____  ReservationName Next Year    Page No:  __ of __
            strHdr1Txt = String.Format("PLOT NUMBER: {0,7:g0}", aplot.PlotNumber.ToString())
            strHdr2Txt = String.Format("{0} - {1} {2}",
                                       controller.BusinessFacade.ProjectReservationName.ToUpper,
                                       controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear.ToString(),
                                       strHdrTxt)
            ' 'PAGE ', a two-wide count and ' of ' make 11 characters; with the '____' written
            ' after it the page text is 15 for counts of one or two digits.
            strPg1 = String.Format("PAGE {0,2} of ", report.PageCount.ToString())
            strHdr3Txt = "PACKET # "

            report.Write(strHdr1Txt)
            ' Centres the title in 105 columns. A 45-character title gets CInt(60 / 2) = 30
            ' spaces. CInt rounds halves to even, so a 44-character title gives 30.5, which
            ' becomes 30. A title longer than 105 characters makes the count negative, and Space
            ' throws.
            report.Write(Space(CInt((105 - strHdr2Txt.Length) / 2)))
            report.Write(strHdr2Txt)
            ' Pads so the page text ends at column 140. The 20-column plot piece, the centring
            ' spaces, the title, this gap and the 15-column page text add up to 20 + 120 = 140.
            report.Write(Space(120 - CInt((105 - strHdr2Txt.Length) / 2) - strHdr2Txt.Length - 15))
            report.Write(strPg1)
            report.Write("____")

            If (typeofreport = ReportType.PlotTally) Then
                ' Print H2 (L2, L3 for Tally sheet - next year only)  Packet # _______
                report.Write(Environment.NewLine)
                ' Each raw line break written with Write is followed by NewLineWithoutWrite; the
                ' blank-form header routines use the same pairing.
                report.NewLineWithoutWrite()
                ' Right-aligns the packet field at column 140: 140 - 9 - 4 = 127 spaces, then
                ' 'PACKET # ' and '____'.
                report.Write(Space(140 - strHdr3Txt.Length - ("____").Length))
                report.Write(strHdr3Txt)
                report.Write("____")
                report.NewLineWithoutWrite()
            Else
                Select Case typeofreport
                    Case ReportType.PlotListing, ReportType.ErrorCheckListing
                        ' Listings and error listings get only NewLineWithoutWrite here, with no
                        ' raw line break and no packet line.
                        report.NewLineWithoutWrite()
                End Select
            End If
        End If
        ' ##############

        ' Write H4 Line
        report.WriteLine(String.Empty)

        ' #################
        ' Get Column Headers, Then Blank Line to Start Space Regeneration Print Statements
        ' #################

        Dim aline As String

        ' Each call opens its own connection from DBConnectionString and disposes it at the end of
        ' the Using block.
        Using olecon = New OleDbConnection(controller.DBConnectionString)
            olecon.Open()
            Using olecmd = olecon.CreateCommand()
                olecmd.CommandType = CommandType.Text
                olecmd.CommandText =
                    "SELECT ReportHeaders.ReportSection, " & _
                    "       ReportHeaders.ReportGroup, " & _
                    "       ReportHeaders.LineNumber, " & _
                    "       ReportHeaders.Header " & _
                    "FROM(ReportHeaders) " & _
                    "WHERE  ReportHeaders.ReportSection = ? " & _
                    "ORDER BY ReportHeaders.ReportSection, " & _
                    "ReportHeaders.ReportGroup, " & _
                    "ReportHeaders.LineNumber;"
                ' OleDb binds ? placeholders by position, not by name. The parameter name is only
                ' a label, and the order of the AddWithValue calls must follow the placeholders.
                olecmd.Parameters.AddWithValue("@ReportSection", ReportSection.ToString())

                aline = ""
                Using oleread = olecmd.ExecuteReader()
                    If (oleread.HasRows) Then
                        While (oleread.Read())
                            ' Header text is written exactly as stored, so its spacing comes from
                            ' the table.
                            aline = oleread.Item("Header").ToString
                            report.WriteLine(aline)
                        End While
                    End If
                End Using
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Writes one tree. For each measurement period it writes one line for each ReportGroup of the
    ''' 'Tree' section in ReportColumns, and then the held-back remarks. Each group's columns come
    ''' from a query joined to AppColumns, in ReportIndex order, and are formatted by
    ''' SetPrtVariables. TableID decides where each value is read from. Before any line is written,
    ''' the tree header is repeated on a new page if the whole tree will not fit. One connection
    ''' serves a query for each group of each period.
    ''' </summary>
    Private Sub PrintReportTree(controller As VALSAVIKController, ReportSection As String,
                                iPlotCount As Integer, aplot As IPlot, atree As ITree,
                                ByRef report As VALSAVIKTextReport, typeofreport As ReportType)
        ' Holds the highest ReportGroup in the Tree section, which is the number of lines per
        ' period. It stays 0 when the section has no rows, and then the group loop below does not
        ' run.
        Dim maxReportLinesPerPage As Integer = Nothing
        Dim currentGroupLineNumber As Integer = Nothing

        Dim prtAllTreeFields As String = ""
        Dim prtTallyTreeFields As String = ""
        Dim PrtTreeRemarks As String = ""
        Dim prtTallyTreeRemarks As String = ""

        ' Print trees

        Using olecon = New OleDbConnection(controller.DBConnectionString)
            olecon.Open()

            Using olecmd = olecon.CreateCommand()
                olecmd.CommandType = CommandType.Text
                olecmd.CommandText =
                    "SELECT ReportColumns.ReportSection, " & _
                    "Max(ReportColumns.ReportGroup) AS MaxOfReport_Group " & _
                    "FROM ReportColumns " & _
                    "GROUP BY ReportColumns.ReportSection " & _
                    "HAVING ReportColumns.ReportSection='Tree';"

                Using oleread = olecmd.ExecuteReader()
                    If (oleread.HasRows) Then
                        While (oleread.Read())
                            maxReportLinesPerPage = CInt(oleread.Item("MaxOfReport_Group"))
                        End While
                    End If
                End Using
            End Using

            ' Example: LineCount 50, three measurement keys and two groups need 50 + 3 * 2 + 2 =
            ' 58 lines, more than 56 lines per page, so the header is reprinted on a new page. The
            ' count uses every measurement key of the plot, including ones the tally filter below
            ' skips.
            If (report.LineCount + aplot.Measurements.Keys.Count * maxReportLinesPerPage + 2) > report.LinesPerPage Then
                ' A new page with the tree header starts when the tree's lines, one per group for
                ' each measurement period plus the remarks lines, no longer fit on the page.
                PrintReportTreeHeader(controller, iPlotCount, "Tree", 2, aplot, report, typeofreport)
            End If

            Dim PrtTreeNumber As String = String.Empty
            ' Stays True until the TreeNumber column is first printed. The tree number therefore
            ' appears only on the first line that has that column; later lines and periods show a
            ' blank cell.
            Dim skipTreeNumbers As Boolean = True
            ' Used only for tally lines: in period 1 the TreeNumber cell is kept; in later periods
            ' it is replaced by spaces.
            Dim currentPeriodNumber As Integer = controller.CFIProject.Periods.CurrentMeasurementPeriod.Number()

            ' The keys are period years, visited in the order the dictionary gives them.
            For Each PeriodYear As Integer In aplot.Measurements.Keys
                If (typeofreport = ReportType.PlotTally) Then
                    ' Tally sheets keep only recent periods: with one period, the current year
                    ' only; with two, the current and last years; with three or more, the current,
                    ' last and tertiary years.
                    Select Case controller.CFIProject.Periods.Count
                        Case 1
                            ' First Year
                            If (PeriodYear <> controller.CFIProject.Periods.CurrentMeasurementPeriod.PeriodYear) Then Continue For
                        Case 2
                            ' Second Year
                            If (PeriodYear <> controller.CFIProject.Periods.LastMeasurementPeriod.PeriodYear) _
                                AndAlso _
                               (PeriodYear <> controller.CFIProject.Periods.CurrentMeasurementPeriod.PeriodYear) Then _
                                Continue For
                        Case Else
                            If (PeriodYear <> controller.CFIProject.Periods.TertiaryMeasurementPeriod.PeriodYear) _
                                AndAlso _
                               (PeriodYear <> controller.CFIProject.Periods.LastMeasurementPeriod.PeriodYear) _
                                AndAlso _
                               (PeriodYear <> controller.CFIProject.Periods.CurrentMeasurementPeriod.PeriodYear) _
                                Then _
                                Continue For
                    End Select
                End If

                ' One pass per ReportGroup. Each pass builds and writes exactly one line, even
                ' when the group has no columns, in which case the line is empty.
                For currentGroupLineNumber = 1 To maxReportLinesPerPage
                    prtAllTreeFields = ""
                    prtTallyTreeFields = ""

                    Using olecmd = olecon.CreateCommand()
                        olecmd.CommandType = CommandType.Text
                        olecmd.CommandText =
                            "SELECT ReportColumns.ReportSection, " & _
                            "       ReportColumns.ReportGroup, " & _
                            "       ReportColumns.ReportIndex, " & _
                            "       AppColumns.TableID, " & _
                            "       AppColumns.ColumnName, " & _
                            "       ReportColumns.FieldFormat, " & _
                            "       ReportColumns.TallyFormat " & _
                            " FROM AppColumns INNER JOIN ReportColumns " & _
                            "       ON AppColumns.ID = ReportColumns.ColumnID " & _
                            " WHERE  ReportColumns.ReportSection = ? AND " & _
                            "        ReportColumns.ReportGroup = ? " & _
                            " ORDER BY ReportColumns.ReportSection, " & _
                            "          ReportColumns.ReportGroup, " & _
                            "          ReportColumns.ReportIndex;"
                        ' The parameters are added in the order of the ? placeholders, section
                        ' first and then group, because OleDb binds them by position.
                        olecmd.Parameters.AddWithValue("@ReportSection", ReportSection.ToString())
                        olecmd.Parameters.AddWithValue("@ReportGroup", currentGroupLineNumber)

                        Using oleread = olecmd.ExecuteReader()
                            If (oleread.HasRows) Then
                                Select Case typeofreport
                                    Case ReportType.ErrorCheckListing
                                        ' In error listings a blank line is written before each
                                        ' group that has columns, until the tree number has been
                                        ' printed.
                                        If (skipTreeNumbers) Then
                                            ' Print 1rst blank line
                                            report.WriteLine("")
                                        End If
                                End Select

                                While (oleread.Read())
                                    Dim prtAllColumns As String = String.Empty
                                    Dim prtTallyColumns As String = String.Empty
                                    Dim anyTreeNumber As String = String.Empty

                                    ' GetInt32 needs TableID stored as a 32-bit integer; any other
                                    ' column type makes it throw.
                                    Dim iTableID As Integer = oleread.GetInt32(oleread.GetOrdinal("TableID"))

                                    Select Case iTableID
                                        Case 8 ' Trees TreeNumber, SpeciesCode, TreeRemarks (Tallies Columns 0-3)
                                            Select Case oleread.GetString(oleread.GetOrdinal("ColumnName"))
                                                Case "TreeNumber"
                                                    If (skipTreeNumbers) Then
                                                        anyTreeNumber = atree.TreeNumber.ToString()
                                                        skipTreeNumbers = False
                                                    Else
                                                        anyTreeNumber = String.Empty
                                                    End If
                                                Case "SpeciesCode"
                                                    anyTreeNumber = atree.SpeciesCode.ToString()
                                                Case Else
                                                    ' Any other column from this table prints its name
                                                    ' as an ERR marker in the cell instead of a value.
                                                    anyTreeNumber = "ERR:(" & oleread.GetString(oleread.GetOrdinal("ColumnName")) & ")"
                                            End Select

                                            SetPrtVariables(anyTreeNumber, prtAllColumns, prtTallyColumns, PrtTreeRemarks, prtTallyTreeRemarks,
                                                            UCase(oleread.Item("ColumnName").ToString()),
                                                            oleread.Item("FieldFormat").ToString(),
                                                            oleread.Item("TallyFormat").ToString())
                                        Case 10, 11 ' TreeMeasurements, TreeCollectionMethods
                                            Select Case UCase(oleread.Item("ColumnName").ToString())
                                                Case "PERIODNUMBER"
                                                    ' The period cell shows the period year, formatted
                                                    ' directly with FieldFormat as a composite format.
                                                    prtAllColumns = String.Format(oleread.Item("FieldFormat").ToString(), PeriodYear)

                                                    prtTallyColumns = prtAllColumns
                                                Case "TREEREMARKS"
                                                    ' At this point anyTreeNumber is still empty, so
                                                    ' this call yields a blank cell for the period line.
                                                    SetPrtVariables(anyTreeNumber, prtAllColumns, prtTallyColumns, PrtTreeRemarks, prtTallyTreeRemarks,
                                                                    UCase(oleread.Item("ColumnName").ToString()),
                                                                    oleread.Item("FieldFormat").ToString(),
                                                                    oleread.Item("TallyFormat").ToString())

                                                    '  Preformat the tree remarks fields. Remarks are held
                                                    ' back and written after all periods, so the cell in
                                                    ' the period line stays blank.
                                                    Dim treeRemarks As String = String.Empty
                                                    If (atree.Measurements(PeriodYear).ContainsKey(oleread.Item("ColumnName").ToString())) Then
                                                        treeRemarks = atree.Measurements(PeriodYear).Item(oleread.Item("ColumnName").ToString())
                                                    End If
                                                    ' This call overwrites the held-back remark strings
                                                    ' rather than adding to them. The remarks written at
                                                    ' the end are therefore those of the last period
                                                    ' processed that has this column, and an empty last
                                                    ' value leaves only spaces.
                                                    SetPrtVariables(treeRemarks, PrtTreeRemarks, prtTallyTreeRemarks, PrtTreeRemarks, prtTallyTreeRemarks,
                                                                    UCase(oleread.Item("ColumnName").ToString()),
                                                                    oleread.Item("FieldFormat").ToString(),
                                                                    oleread.Item("TallyFormat").ToString())
                                                Case Else
                                                    ' Other columns are read from the tree's
                                                    ' measurements for this period by column name, so
                                                    ' the key must match the ColumnName stored in
                                                    ' AppColumns exactly.
                                                    If (atree.Measurements(PeriodYear).ContainsKey(oleread.Item("ColumnName").ToString())) Then
                                                        anyTreeNumber = atree.Measurements(PeriodYear).Item(oleread.Item("ColumnName").ToString())

                                                        SetPrtVariables(anyTreeNumber, prtAllColumns, prtTallyColumns, PrtTreeRemarks, prtTallyTreeRemarks,
                                                                        UCase(oleread.Item("ColumnName").ToString()),
                                                                        oleread.Item("FieldFormat").ToString(),
                                                                        oleread.Item("TallyFormat").ToString())
                                                    Else
                                                        ' A missing column prints an explanatory text in
                                                        ' place of the cell and adds one to LineCount for
                                                        ' its extra line break.
                                                        prtAllColumns = Environment.NewLine & "Column Name: " & oleread.Item("ColumnName").ToString() & " defined in ReportColumns but does not exist in the TreeMeasurements tables or GetTreeMeasurements queries."
                                                        prtTallyColumns = "Field Name: " & oleread.Item("ColumnName").ToString() & "DNE"
                                                        report.LineCount = report.LineCount + 1
                                                        prtAllColumns = prtAllColumns + Environment.NewLine

                                                        ' The message box appears only the first time in a
                                                        ' run, because DNEerror stays set for the rest of
                                                        ' the run.
                                                        If Not DNEerror Then
                                                            Call MessageBox.Show(
                                                                "Tree ReportColumns field mapping errors exist. " & vbNewLine & _
                                                                "Please review contents of ReportColumns table against" & vbNewLine & _
                                                                "TreeMeasurements tables fields and GetTreeMeasurements queries." & vbNewLine & vbNewLine & _
                                                                "Tree Plot Error Check listing suspended until these errors are resolved.",
                                                                "Plot Error Check Report", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                        End If
                                                        DNEerror = True
                                                    End If
                                            End Select
                                        Case Else
                                            ' Columns from any other table print a 'Table ID:
                                            ' nDNE' marker in both forms.
                                            prtAllColumns = "Table ID: " & oleread.Item("TableID").ToString() & "DNE"
                                            prtTallyColumns = "Table ID: " & oleread.Item("TableID").ToString() & "DNE"
                                    End Select

                                    ' Listings join every cell. Tally lines differ in two ways.
                                    ' TREEREMARKS never enters the tally line. The TreeNumber cell
                                    ' is kept only when it has a value and the current period is
                                    ' period 1; otherwise it is replaced by spaces of the same
                                    ' length, so later columns stay aligned.
                                    Select Case typeofreport
                                        Case ReportType.PlotListing, ReportType.ErrorCheckListing
                                            prtAllTreeFields = prtAllTreeFields + prtAllColumns
                                            prtTallyTreeFields = prtTallyTreeFields + prtTallyColumns
                                        Case ReportType.PlotTally
                                            If (Not String.IsNullOrEmpty(anyTreeNumber.ToString)) And (anyTreeNumber.ToString <> "-1") Then
                                                prtAllTreeFields = prtAllTreeFields + prtAllColumns
                                                If (UCase(oleread.Item("ColumnName").ToString()) = "TREENUMBER") Then
                                                    If (currentPeriodNumber = 1) Then
                                                        prtTallyTreeFields = prtTallyTreeFields + prtTallyColumns
                                                    Else
                                                        prtTallyTreeFields = prtTallyTreeFields + Space(Len(prtTallyColumns))
                                                    End If
                                                Else
                                                    If Not (UCase(oleread.Item("ColumnName").ToString()) = "TREEREMARKS") Then prtTallyTreeFields = prtTallyTreeFields + prtTallyColumns
                                                End If
                                            Else
                                                prtAllTreeFields = prtAllTreeFields + prtAllColumns
                                                If (UCase(oleread.Item("ColumnName").ToString()) = "TREENUMBER") Then
                                                    prtTallyTreeFields = prtTallyTreeFields + Space(Len(prtTallyColumns))
                                                Else
                                                    If Not (UCase(oleread.Item("ColumnName").ToString()) = "TREEREMARKS") Then prtTallyTreeFields = prtTallyTreeFields + prtTallyColumns
                                                End If
                                            End If
                                    End Select
                                End While
                            End If
                        End Using

                        Select Case typeofreport
                            Case ReportType.ErrorCheckListing
                                report.WriteLine(prtAllTreeFields)
                            Case ReportType.PlotListing
                                report.WriteLine(prtAllTreeFields)
                            Case ReportType.PlotTally
                                ' On tally sheets, the current period's line uses the tally forms,
                                ' which show TallyFormat blanks to fill in. Earlier periods print
                                ' their recorded values in listing form.
                                If (PeriodYear = controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear) Then
                                    report.WriteLine(prtTallyTreeFields)
                                Else
                                    report.WriteLine(prtAllTreeFields)
                                End If
                        End Select
                    End Using
                Next

                ' A mapping error stops the remaining periods of this tree; the caller then stops
                ' the remaining trees.
                If DNEerror Then Exit For

            Next
        End Using

        ' Remarks follow all the period lines, after a blank line. Listings skip them when empty.
        ' Tally sheets always write both lines, which is the + 2 in the fit check above.
        Select Case typeofreport
            Case ReportType.ErrorCheckListing
                If (PrtTreeRemarks <> "") Then
                    report.WriteLine("")
                    report.WriteLine(PrtTreeRemarks)
                End If

            Case ReportType.PlotListing
                If (PrtTreeRemarks <> "") Then
                    report.WriteLine("")
                    report.WriteLine(PrtTreeRemarks)
                End If

            Case ReportType.PlotTally
                report.WriteLine("")
                report.WriteLine(prtTallyTreeRemarks)
        End Select
    End Sub

    ''' <summary>
    ''' Writes one regen record as a single line, built from every 'Regen' section column of
    ''' ReportColumns in group and index order, without splitting by group. Period columns show the
    ''' record's PeriodYear. Columns with TableID 6 or 7 are looked up by name in the record's
    ''' LogElements. Columns from any other table add nothing to the line. In this module it is
    ''' called only for listings and error listings.
    ''' </summary>
    Private Sub PrintReportRegn(controller As VALSAVIKController, ReportSection As String,
                                aplot As IPlot, regenitem As IRegen,
                                ByRef report As VALSAVIKTextReport, typeofreport As ReportType)
        Dim prtAllRegnFields As String = ""
        Dim prtTallyRegnFields As String = ""

        Using olecon = New OleDbConnection(controller.DBConnectionString)
            olecon.Open()

            Using olecmd = olecon.CreateCommand()
                olecmd.CommandType = CommandType.Text
                olecmd.CommandText =
                    "SELECT ReportColumns.ReportSection, " & _
                    "       ReportColumns.ReportGroup, " & _
                    "       ReportColumns.ReportIndex, " & _
                    "       AppColumns.TableID, " & _
                    "       AppColumns.ColumnName, " & _
                    "       ReportColumns.FieldFormat, " & _
                    "       ReportColumns.TallyFormat " & _
                    " FROM AppColumns INNER JOIN ReportColumns " & _
                    "     ON AppColumns.ID = ReportColumns.ColumnID " & _
                    " WHERE  ReportColumns.ReportSection = ? " & _
                    " ORDER BY ReportColumns.ReportSection, " & _
                    "          ReportColumns.ReportGroup, " & _
                    "          ReportColumns.ReportIndex;"
                olecmd.Parameters.AddWithValue("@ReportSection", ReportSection.ToString())

                Using oleread = olecmd.ExecuteReader()
                    If (oleread.HasRows) Then
                        While (oleread.Read())
                            Dim prtAllColumns As String = String.Empty
                            Dim prtTallyColumns As String = String.Empty

                            ' As with trees, GetInt32 needs TableID stored as a 32-bit integer.
                            Dim iTableID As Integer = oleread.GetInt32(oleread.GetOrdinal("TableID"))

                            Dim anyRegen As String = String.Empty

                            Dim prtAnyColumns As String = ""
                            Dim prtAnyTallyColumns As String = ""

                            prtAllColumns = ""
                            prtTallyColumns = ""

                            ' PERIODNUMBER and PROJECTPERIODID both print the record's PeriodYear
                            ' through FieldFormat. anyRegen is set to the result so the tally
                            ' branch below treats the cell as filled.
                            If (UCase(oleread.Item("ColumnName").ToString()) = "PERIODNUMBER") _
                                OrElse (UCase(oleread.Item("ColumnName").ToString()) = "PROJECTPERIODID") Then

                                prtAllColumns = String.Format(oleread.Item("FieldFormat").ToString(), regenitem.PeriodYear)
                                prtTallyColumns = prtAllColumns

                                anyRegen = prtAllColumns

                            ElseIf (iTableID = 6 OrElse iTableID = 7) Then
                                ' Values are looked up by ColumnName, so the LogElements keys must
                                ' match the names stored in AppColumns.
                                If (regenitem.LogElements.ContainsKey(oleread.Item("ColumnName").ToString())) Then
                                    anyRegen = regenitem.LogElements(oleread.Item("ColumnName").ToString())

                                    SetPrtVariables(anyRegen, prtAllColumns, prtTallyColumns, prtAnyColumns, prtAnyTallyColumns,
                                                    oleread.Item("ColumnName").ToString(),
                                                    oleread.Item("FieldFormat").ToString(),
                                                    oleread.Item("TallyFormat").ToString())
                                Else
                                    ' A column missing from LogElements prints a 'Field Name:
                                    ' nameDNE' marker. Unlike trees, it sets no flag and shows no
                                    ' message.
                                    prtAllColumns = "Field Name: " & oleread.Item("ColumnName").ToString() & "DNE"
                                    prtTallyColumns = "Field Name: " & oleread.Item("ColumnName").ToString() & "DNE"
                                End If
                            End If

                            Select Case typeofreport
                                Case ReportType.PlotListing, ReportType.ErrorCheckListing
                                    prtAllRegnFields = prtAllRegnFields + prtAllColumns
                                    prtTallyRegnFields = prtTallyRegnFields + prtTallyColumns
                                Case ReportType.PlotTally
                                    If (Not String.IsNullOrEmpty(anyRegen.ToString)) And (anyRegen.ToString <> "-1") Then
                                        prtAllRegnFields = prtAllRegnFields + prtAllColumns
                                        ' In tally lines a TREENUMBER column is always replaced by
                                        ' spaces of the same width, whether or not it had a value.
                                        If (UCase(oleread.Item("ColumnName").ToString()) = "TREENUMBER") Then
                                            prtTallyRegnFields = prtTallyRegnFields + Space(Len(prtTallyColumns))
                                        Else
                                            prtTallyRegnFields = prtTallyRegnFields + prtTallyColumns
                                        End If
                                    Else
                                        prtAllRegnFields = prtAllRegnFields + prtAllColumns
                                        If (UCase(oleread.Item("ColumnName").ToString()) = "TREENUMBER") Then
                                            prtTallyRegnFields = prtTallyRegnFields + Space(Len(prtTallyColumns))
                                        Else
                                            prtTallyRegnFields = prtTallyRegnFields + prtTallyColumns
                                        End If
                                    End If
                            End Select
                        End While
                    End If
                End Using

                Select Case typeofreport
                    Case ReportType.ErrorCheckListing
                        report.WriteLine(prtAllRegnFields)
                    Case ReportType.PlotListing
                        report.WriteLine(prtAllRegnFields)
                    Case ReportType.PlotTally
                        ' As with trees, the current period's record uses the tally form and
                        ' earlier periods use the listing form.
                        If (regenitem.PeriodYear = controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear) Then
                            report.WriteLine(prtTallyRegnFields)
                        Else
                            report.WriteLine(prtAllRegnFields)
                        End If
                End Select
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds one blank regen tally line from the 'Regen' section columns and repeats it, with a
    ''' blank line after each copy. The PERIODNUMBER cell shows the current period year. Every other
    ''' cell is formatted from an empty value, so SetPrtVariables gives spaces of the cell's width.
    ''' Only the listing form is written, so TallyFormat text does not appear on these lines.
    ''' </summary>
    Private Sub PrintBlankReportTallyRegn(controller As VALSAVIKController, ReportSection As String, ByRef report As VALSAVIKTextReport)
        Dim prtAllRegnFields As String = ""
        Dim typeofreport As ReportType = ReportType.PlotTally
        Dim prtTallyRegnFields As String = ""

        Using olecon = New OleDbConnection(controller.DBConnectionString)
            olecon.Open()

            '  Print 1 blank line with YYYY;YYYY period year between two ;;;;;;
            Using olecmd = olecon.CreateCommand()
                olecmd.CommandType = CommandType.Text
                olecmd.CommandText =
                    "SELECT ReportColumns.ReportSection, " & _
                    "       ReportColumns.ReportGroup, " & _
                    "       ReportColumns.ReportIndex, " & _
                    "       AppColumns.TableID, " & _
                    "       AppColumns.ColumnName, " & _
                    "       ReportColumns.FieldFormat, " & _
                    "       ReportColumns.TallyFormat " & _
                    " FROM AppColumns INNER JOIN ReportColumns " & _
                    "     ON AppColumns.ID = ReportColumns.ColumnID " & _
                    " WHERE  ReportColumns.ReportSection = 'Regen' " & _
                    " ORDER BY ReportColumns.ReportSection, " & _
                    "          ReportColumns.ReportGroup, " & _
                    "          ReportColumns.ReportIndex;"

                Using oleread = olecmd.ExecuteReader()
                    If (oleread.HasRows) Then
                        While oleread.Read()
                            Dim prtAllColumns As String = String.Empty
                            Dim prtTallyColumns As String = String.Empty

                            Dim iTableID As Integer = oleread.GetInt32(oleread.GetOrdinal("TableID"))

                            Dim anyRegen As String = String.Empty
                            Dim prtAnyColumns As String = ""
                            Dim prtAnyTallyColumns As String = ""

                            prtAllColumns = ""
                            prtTallyColumns = ""

                            ' The period year is added straight to the line; prtAllColumns stays
                            ' empty for this row, so appending it below adds nothing.
                            If UCase(oleread.Item("ColumnName").ToString()) = "PERIODNUMBER" Then
                                prtAllRegnFields &= _
                                    String.Format(oleread.Item("FieldFormat").ToString(), controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear)

                            Else

                                ' anyRegen is always empty here, so each cell takes
                                ' SetPrtVariables' blank branch.
                                SetPrtVariables(anyRegen, prtAllColumns, prtTallyColumns, prtAnyColumns, prtAnyTallyColumns,
                                                oleread.Item("ColumnName").ToString(),
                                                oleread.Item("FieldFormat").ToString(),
                                                oleread.Item("TallyFormat").ToString())
                            End If

                            Select Case typeofreport
                                Case ReportType.PlotListing, ReportType.ErrorCheckListing
                                    prtAllRegnFields &= prtAllColumns
                                    prtTallyRegnFields &= prtTallyColumns
                                Case ReportType.PlotTally
                                    If (Not String.IsNullOrEmpty(anyRegen.ToString)) And (anyRegen.ToString <> "-1") Then
                                        prtAllRegnFields &= prtAllColumns
                                        prtTallyRegnFields &= prtTallyColumns
                                    Else
                                        prtAllRegnFields &= _
                                            prtAllColumns
                                        prtTallyRegnFields &= _
                                            prtTallyColumns
                                    End If
                            End Select
                        End While
                    End If
                End Using

                Dim regenRecordCount As Integer = 0

                ' Writes pairs of lines while two lines remain, up to ten pairs. For example, with
                ' seven lines left it writes three pairs (at 7, 5 and 3 remaining) and stops at 1.
                ' The limit of ten also ends the loop whatever LineCount does.
                While ((report.LinesPerPage - report.LineCount) >= 2)
                    regenRecordCount += 1
                    If (regenRecordCount > 10) Then Exit While
                    ' Print up to 10 tally lines, each followed by a blank line
                    report.WriteLine(prtAllRegnFields)
                    report.WriteLine(String.Empty)
                End While
            End Using
        End Using
    End Sub

    Private Sub List_PrtFuels()

    End Sub

    Private Sub List_PrtFuelsHdr()
        ' Print FuelLevels Header
    End Sub


    ''' <summary>
    ''' Writes the blank plot page of a tally form. It writes a title line with blank plot-number
    ''' and page fields and a packet line. Then, for each ReportGroup of the 'Plot' section, it
    ''' writes that group's ReportHeaders rows followed by one data line. Each data line starts with
    ''' the current period year as text, and its cells are blank listing forms from SetPrtVariables.
    ''' </summary>
    Private Sub PrintBlankReportPlot(controller As VALSAVIKController, PlotCount As Integer,
                                     ReportSection As String, ByRef report As VALSAVIKTextReport)
        Dim SpeciesSelectCount As Integer = Nothing
        Dim maxReportColLinesPerPage As Integer = Nothing

        Dim typeofreport As ReportType = ReportType.PlotTally

        Dim strPlotNum As String = String.Empty
        Dim strHdr2Txt As String = String.Empty
        Dim strPg1Txt As String = String.Empty
        Dim strPkt As String = String.Empty
        Dim strHdrTxt As String = String.Empty
        Dim strPdYear As String = controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear.ToString()

        strHdrTxt = "CFI PLOT TALLY (PLOT DATA)"

        ' The 13-character prefix plus seven underscores makes 20 columns, the same width as the
        ' plot piece in the filled headers.
        strPlotNum = "PLOT NUMBER: _______"
        strHdr2Txt = String.Format("{0} - {1} {2}",
                                   controller.BusinessFacade.ProjectReservationName.ToUpper(),
                                   controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear.ToString(),
                                   strHdrTxt)
        strPg1Txt = "PAGE ____ of ____"
        strPkt = "PACKET # ____"

        '   print first title row.
        report.Write(strPlotNum)
        ' This routine uses 103 here and 17 below, where PrintReportRegenHeader uses 105 and 15,
        ' because 'PAGE ____ of ____' is 17 characters. Either way the pieces sum to 20 + 120 =
        ' 140 columns.
        report.Write(Space(CInt((103 - strHdr2Txt.Length) / 2)))
        report.Write(strHdr2Txt)
        report.Write(Space(120 - CInt((103 - strHdr2Txt.Length) / 2) - strHdr2Txt.Length - 17))
        report.Write(strPg1Txt)

        report.Write(Environment.NewLine)
        report.Write(Environment.NewLine)
        ' Right-aligns the packet field at column 140: 140 - 13 = 127 spaces, then 'PACKET #
        ' ____'.
        report.Write(Space(140 - strPkt.Length))
        report.Write(strPkt)

        Using olecon = New OleDbConnection(controller.DBConnectionString)
            olecon.Open()

            Using olecmd = olecon.CreateCommand()
                olecmd.CommandType = CommandType.Text
                olecmd.CommandText =
                    "SELECT ReportColumns.ReportSection, " & _
                    "Max(ReportColumns.ReportGroup) AS MaxOfReport_Group " & _
                    "FROM ReportColumns " & _
                    "GROUP BY ReportColumns.ReportSection " & _
                    "HAVING ReportColumns.ReportSection='Plot';"

                Using oleread = olecmd.ExecuteReader()
                    If (oleread.HasRows) Then
                        While (oleread.Read())
                            ' Highest ReportGroup in the Plot section. It stays 0 when there are
                            ' no rows, and then no group headers or data lines are printed.
                            maxReportColLinesPerPage = CInt(oleread.Item("MaxOfReport_Group"))
                        End While
                    End If
                End Using
            End Using

            Dim aline As String

            SpeciesSelectCount = 0

            ' One pass per group: the group's header rows, then one data line for that group.
            For currentGroupLineNumber As Integer = 1 To maxReportColLinesPerPage

                Using olecmd = olecon.CreateCommand()
                    olecmd.CommandType = CommandType.Text
                    olecmd.CommandText =
                        "SELECT ReportHeaders.ReportSection, " & _
                        "       ReportHeaders.ReportGroup, " & _
                        "       ReportHeaders.LineNumber, " & _
                        "       ReportHeaders.Header " & _
                        "FROM(ReportHeaders) " & _
                        "WHERE  ReportHeaders.ReportSection = ? AND " & _
                        "       ReportHeaders.ReportGroup = ? " & _
                        "ORDER BY ReportHeaders.ReportSection, " & _
                        "         ReportHeaders.ReportGroup, " & _
                        "         ReportHeaders.LineNumber;"
                    olecmd.Parameters.AddWithValue("@ReportSection", ReportSection.ToString())
                    olecmd.Parameters.AddWithValue("@ReportGroup", currentGroupLineNumber)

                    Using oleread = olecmd.ExecuteReader()
                        If (oleread.HasRows) Then
                            ' Two raw line breaks go before a group's headers, but only when the
                            ' group has header rows.
                            report.Write(Environment.NewLine)
                            report.Write(Environment.NewLine)
                            While (oleread.Read())
                                aline = oleread.Item("Header").ToString
                                report.WriteLine(aline)
                            End While
                        End If
                    End Using
                End Using

                Using olecmd = olecon.CreateCommand()
                    olecmd.CommandType = CommandType.Text
                    olecmd.CommandText =
                        "SELECT ReportColumns.ReportSection, " & _
                        "       ReportColumns.ReportGroup, " & _
                        "       ReportColumns.ReportIndex, " & _
                        "       AppColumns.TableID, " & _
                        "       AppColumns.ColumnName, " & _
                        "       ReportColumns.FieldFormat, " & _
                        "       ReportColumns.TallyFormat " & _
                        "FROM AppColumns INNER JOIN ReportColumns " & _
                        "ON AppColumns.ID = ReportColumns.ColumnID " & _
                        "WHERE  ReportColumns.ReportSection = ? AND " & _
                        "       ReportColumns.ReportGroup = ? " & _
                        "ORDER BY ReportColumns.ReportSection, " & _
                        "         ReportColumns.ReportGroup, " & _
                        "         ReportColumns.ReportIndex;"
                    olecmd.Parameters.AddWithValue("@ReportSection", ReportSection.ToString())
                    olecmd.Parameters.AddWithValue("@ReportGroup", currentGroupLineNumber)

                    ' Each data line starts with the period year text. A PERIODNUMBER column adds
                    ' the year again, formatted by its FieldFormat.
                    aline = strPdYear

                    Using oleread = olecmd.ExecuteReader()
                        If (oleread.HasRows) Then
                            While (oleread.Read())

                                Dim prtAllColumns As String = String.Empty
                                Dim prtTallyColumns As String = String.Empty

                                Dim iTableID As Integer = oleread.GetInt32(oleread.GetOrdinal("TableID"))

                                Dim prtTargetFields As String = String.Empty
                                Dim prtAnyColumns As String = ""
                                Dim prtAnyTallyColumns As String = ""

                                prtAllColumns = ""
                                prtTallyColumns = ""

                                If UCase(oleread.Item("ColumnName").ToString()) = "PERIODNUMBER" Then
                                    aline &= _
                                        String.Format(oleread.Item("FieldFormat").ToString(), controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear)

                                Else

                                    ' prtTargetFields is always empty here, so every non-period
                                    ' cell comes out as spaces of its width.
                                    SetPrtVariables(prtTargetFields, prtAllColumns, prtTallyColumns, prtAnyColumns, prtAnyTallyColumns,
                                                    oleread.Item("ColumnName").ToString(),
                                                    oleread.Item("FieldFormat").ToString(),
                                                    oleread.Item("TallyFormat").ToString())
                                End If

                                Select Case typeofreport
                                    Case ReportType.PlotListing, ReportType.ErrorCheckListing
                                        aline &= prtAllColumns
                                    Case ReportType.PlotTally
                                        If (Not String.IsNullOrEmpty(prtTargetFields.ToString)) And (prtTargetFields.ToString <> "-1") Then
                                            aline &= prtAllColumns
                                        Else
                                            aline &= _
                                                prtAllColumns
                                        End If
                                End Select
                            End While
                        End If

                    End Using

                    ' Written once per group, even when the group has no columns, in which case
                    ' the line holds only the year.
                    report.WriteLine(aline)

                End Using
            Next
        End Using

    End Sub

    ''' <summary>
    ''' Writes one blank tree slot: a line for ReportGroup 1, a line for group 2, and an empty line,
    ''' three lines in all. Only PERIODNUMBER cells carry data, the current period year; every other
    ''' cell is spaces from SetPrtVariables. Groups above 2 are not printed. GeneratePlotReport and
    ''' GenerateBlankTally call this in loops that stop once too few lines remain.
    ''' </summary>
    Private Sub PrintBlankReportTree(controller As VALSAVIKController, ReportSection As String, ByRef report As VALSAVIKTextReport)
        Dim typeofreport As ReportType = ReportType.PlotTally

        '  Print 2 sets of blank lines.  First Line in first group will have major, 2nd & 3rd lines by group w/conditional formatting.
        '  IF NOT period 1 only print periodnumbers, otherwise line has no data.
        Using olecon = New OleDbConnection(controller.DBConnectionString)
            olecon.Open()

            Dim CurrentPeriodNumber As Integer = 0
            Dim lineCounter As Integer = 1

            ' The Do ... Loop While runs the body for lineCounter 1 and then 2.
            Do
                Dim prtAllColumnsEachLine As String = String.Empty

                Using olecmd = olecon.CreateCommand()
                    olecmd.CommandType = CommandType.Text
                    olecmd.CommandText =
                        "SELECT ReportColumns.ReportSection, " & _
                        "       ReportColumns.ReportGroup, " & _
                        "       ReportColumns.ReportIndex, " & _
                        "       AppColumns.TableID, " & _
                        "       AppColumns.ColumnName, " & _
                        "       ReportColumns.FieldFormat, " & _
                        "       ReportColumns.TallyFormat " & _
                        " FROM AppColumns INNER JOIN ReportColumns " & _
                        "     ON AppColumns.ID = ReportColumns.ColumnID " & _
                        " WHERE  ReportColumns.ReportSection = ? AND " & _
                        "        ReportColumns.ReportGroup = ? " & _
                        " ORDER BY ReportColumns.ReportSection, " & _
                        "          ReportColumns.ReportGroup, " & _
                        "          ReportColumns.ReportIndex;"
                    olecmd.Parameters.AddWithValue("@ReportSection", ReportSection.ToString())
                    ' The group parameter follows the section parameter, matching the order of the
                    ' ? placeholders.
                    olecmd.Parameters.AddWithValue("@ReportGroup", lineCounter)

                    prtAllColumnsEachLine = ""
                    Using oleread = olecmd.ExecuteReader()
                        If (oleread.HasRows) Then

                            While (oleread.Read())
                                Dim prtAllColumns As String = String.Empty
                                Dim prtTallyColumns As String = String.Empty
                                Dim iTableID As Integer = oleread.GetInt32(oleread.GetOrdinal("TableID"))
                                Dim treeNumber As String = String.Empty
                                Dim PrtTreeRemarks As String = String.Empty
                                Dim prtAnyTallyColumns As String = ""

                                prtAllColumns = ""
                                prtTallyColumns = ""

                                If UCase(oleread.Item("ColumnName").ToString()) = "PERIODNUMBER" Then
                                    prtAllColumnsEachLine &= String.Format(oleread.Item("FieldFormat").ToString(), controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear)

                                Else

                                    ' treeNumber is always empty, so each non-period cell takes
                                    ' SetPrtVariables' blank branch and becomes spaces of its
                                    ' width.
                                    SetPrtVariables(treeNumber, prtAllColumns, prtTallyColumns, PrtTreeRemarks, prtAnyTallyColumns,
                                                    oleread.Item("ColumnName").ToString(),
                                                    oleread.Item("FieldFormat").ToString(),
                                                    oleread.Item("TallyFormat").ToString())
                                End If

                                Select Case typeofreport
                                    Case ReportType.PlotListing, ReportType.ErrorCheckListing
                                        prtAllColumnsEachLine &= prtAllColumns
                                    Case ReportType.PlotTally
                                        If (Not String.IsNullOrEmpty(treeNumber.ToString)) And (treeNumber.ToString <> "-1") Then
                                            prtAllColumnsEachLine &= prtAllColumns
                                        Else
                                            prtAllColumnsEachLine &= prtAllColumns
                                        End If
                                End Select
                            End While
                        End If
                    End Using
                End Using

                ' One line per group, written even when the group has no columns.
                report.WriteLine(prtAllColumnsEachLine)
                lineCounter += 1

            Loop While (lineCounter <= 2)
        End Using
        report.WriteLine("")
    End Sub

    ''' <summary>
    ''' Starts a new page and writes the blank tree-page title line, two line breaks, a
    ''' right-aligned packet line and two more line breaks, then every ReportHeaders row of
    ''' ReportSection in group and line order. Each raw line break goes through Write and is paired
    ''' with NewLineWithoutWrite.
    ''' </summary>
    Private Sub PrintBlankReportTreeHeader(controller As VALSAVIKController, ReportSection As String, ByRef report As VALSAVIKTextReport)
        Dim strHdr1Txt As String = String.Empty
        Dim strHdr2Txt As String = String.Empty
        Dim strPg1Txt As String = String.Empty
        Dim strHdrTxt As String = String.Empty
        Dim strPkt As String = String.Empty

        report.NewPage()

        ' Set up Trees Sheets Header lines
        strHdrTxt = "CFI PLOT TALLY (TREE DATA)"
        ' print H1 (L1)  Plot No:  _____ Next Year ReservationName    Page No:  __ of __
        strHdr1Txt = "PLOT NUMBER: _______"
        strHdr2Txt = String.Format("{0} - {1} {2}",
                                   controller.BusinessFacade.ProjectReservationName.ToUpper(),
                                   controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear.ToString(),
                                   strHdrTxt)
        strPg1Txt = "PAGE ____ of ____"
        strPkt = "PACKET # ____"

        report.Write(strHdr1Txt)
        report.Write(Space(CInt((103 - strHdr2Txt.Length) / 2)))
        report.Write(strHdr2Txt)
        ' The pieces sum to 20 + 120 = 140 columns, as in PrintBlankReportPlot.
        report.Write(Space(120 - CInt((103 - strHdr2Txt.Length) / 2) - strHdr2Txt.Length - 17))
        report.Write(strPg1Txt)
        'print H2 (L2)  _ _ _ _ _ _ _
        report.Write(Environment.NewLine)
        report.NewLineWithoutWrite()

        '   print H2 blank line (L3)  _ to start off space _
        report.Write(Environment.NewLine)
        report.NewLineWithoutWrite()

        ' print H3 Column Header Line (L4)
        report.Write(Space(140 - strPkt.Length))
        report.Write(strPkt)
        report.Write(Environment.NewLine)
        report.NewLineWithoutWrite()

        ' Print 2 blank Lines
        report.Write(Environment.NewLine)
        report.NewLineWithoutWrite()
        report.Write(Environment.NewLine)
        report.NewLineWithoutWrite()


        ' Get Column Headers, Then Blank Line to Start Space Regeneration Print Statements
        Using olecon = New OleDbConnection(controller.DBConnectionString)
            olecon.Open()

            Using olecmd = olecon.CreateCommand()
                olecmd.CommandType = CommandType.Text
                olecmd.CommandText =
                    "SELECT ReportHeaders.ReportSection, " & _
                    "       ReportHeaders.ReportGroup, " & _
                    "       ReportHeaders.LineNumber, " & _
                    "       ReportHeaders.Header " & _
                    "FROM(ReportHeaders) " & _
                    "WHERE  ReportHeaders.ReportSection = ? " & _
                    "ORDER BY ReportHeaders.ReportSection, " & _
                    "ReportHeaders.ReportGroup, " & _
                    "ReportHeaders.LineNumber;"
                ' OleDb binds this value to the single ? placeholder by position.
                olecmd.Parameters.AddWithValue("@ReportSection", ReportSection.ToString())

                Dim aline As String
                Using oleread = olecmd.ExecuteReader()
                    If (oleread.HasRows) Then
                        While (oleread.Read())
                            aline = oleread.Item("Header").ToString
                            report.WriteLine(aline)
                        End While
                    End If
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Starts a new page and writes the blank regen-page title line, two line breaks, a packet line
    ''' aligned to column 140, three more line breaks, and then every ReportHeaders row of the
    ''' 'Regen' section. The section name is fixed in the query, so no parameter is bound.
    ''' </summary>
    Private Sub PrintBlankReportRegenerationHeader(controller As VALSAVIKController, ByRef report As VALSAVIKTextReport)
        Dim strHdr1Txt As String = String.Empty
        Dim strHdr2Txt As String = String.Empty
        Dim strPg1Txt As String = String.Empty
        Dim strHdrTxt As String = String.Empty
        Dim strPkt As String = String.Empty

        report.NewPage()

        ' Set up Regeneration Sheets Header lines
        strHdrTxt = "CFI PLOT TALLY (REGEN DATA)"
        ' print H1 (L1)  Plot No:  _____ Next Year ReservationName    Page No:  __ of __
        strHdr1Txt = "PLOT NUMBER: _______"
        strHdr2Txt = String.Format("{0} - {1} {2}",
                                   controller.BusinessFacade.ProjectReservationName.ToUpper(),
                                   controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear.ToString(),
                                   strHdrTxt)
        strPg1Txt = "PAGE ____ of ____"
        strPkt = "PACKET # ____"

        report.Write(strHdr1Txt)
        report.Write(Space(CInt((103 - strHdr2Txt.Length) / 2)))
        report.Write(strHdr2Txt)
        ' The same 103 and 17 layout as the other blank headers, so the page field ends at column
        ' 140.
        report.Write(Space(120 - CInt((103 - strHdr2Txt.Length) / 2) - strHdr2Txt.Length - 17))
        report.Write(strPg1Txt)

        'print H2 (L2)  _ _ _ _ _ _ _
        report.Write(Environment.NewLine)
        report.NewLineWithoutWrite()

        '   print H2 blank line (L3)  _ to start off space _
        report.Write(Environment.NewLine)
        report.NewLineWithoutWrite()

        ' 140 - 13 = 127 spaces put 'PACKET # ____' flush against column 140.
        report.Write(Space(140 - strPkt.Length))
        report.Write(strPkt)

        ' Print 2 blank Lines
        report.Write(Environment.NewLine)
        report.NewLineWithoutWrite()
        report.Write(Environment.NewLine)
        report.NewLineWithoutWrite()
        report.Write(Environment.NewLine)
        report.NewLineWithoutWrite()

        Using olecon = New OleDbConnection(controller.DBConnectionString)
            olecon.Open()

            Using olecmd = olecon.CreateCommand()
                olecmd.CommandType = CommandType.Text
                olecmd.CommandText =
                    "SELECT ReportHeaders.ReportSection, " & _
                    "       ReportHeaders.ReportGroup, " & _
                    "       ReportHeaders.LineNumber, " & _
                    "       ReportHeaders.Header " & _
                    "FROM(ReportHeaders) " & _
                    "WHERE  ReportHeaders.ReportSection = 'Regen' " & _
                    "ORDER BY ReportHeaders.ReportSection, " & _
                    "ReportHeaders.ReportGroup, " & _
                    "ReportHeaders.LineNumber;"

                Dim aline As String
                Using oleread = olecmd.ExecuteReader()
                    If (oleread.HasRows) Then
                        While (oleread.Read())
                            aline = oleread.Item("Header").ToString
                            report.WriteLine(aline)
                        End While
                    End If
                End Using
            End Using
        End Using
    End Sub

End Module
End Namespace
