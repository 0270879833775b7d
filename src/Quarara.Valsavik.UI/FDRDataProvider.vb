' Moves CFI plot data between the project database and comma-delimited field data recorder files,
' in both directions, and writes two parameter files for the recorder. The download path writes
' one file per selected plot: a header line, a plot measurement line, up to three lines per tree
' and one line per current-period regeneration item. The upload path checks each chosen file's
' version and record types, then fills and saves plot, tree and regeneration objects while
' building a nested status log. Both directions place fields by the DataOrder of the same fielder
' column query. Every method reaches the database through the controller cast to
' VALSAVIKController.
Imports System.Xml
Imports System.Windows.Forms
Imports System.IO
Imports System.Text
Imports System.Security
Imports C1.C1Report
Imports System.ComponentModel.Composition
Imports Quarara.Business.Validation

Imports Quarara.Core.UI
Imports Quarara.Core.UI.StatusLogging
Imports Quarara.Core.UI.WinForms
Imports Quarara.Core.UI.WinForms.StatusLogging
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Valsavik.UI.StatusLogging
Imports Quarara.Business.Valsavik.Reports
Imports Quarara.Business.Validation.Core
Imports System.Data.OleDb

''' <summary>
''' Entry points are FDRDownload, FDRUpload and FDRParameterFiles; the remaining methods are private
''' helpers reached from these paths. State between helpers passes through parameters, not module
''' fields, apart from the assignment to _Controller at the start of a download.
''' </summary>
Public Module FDRDataProvider
#Region "Constant and Enumeration Declarations"
    ''' <summary>
    ''' Exception type the upload helpers throw once a step has failed. In most cases they have
    ''' already added a Fail entry to the status log, so the catch blocks in ProcessUploadDataFile
    ''' only mark the file category as aborted and stop. The second constructor keeps the original
    ''' exception as the inner exception.
    ''' </summary>
    Public Class FDRDataProviderException
        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal innerexception As Exception)
            MyBase.New(message, innerexception)
        End Sub
    End Class
#Region "Constant Declarations"
    ''' <summary>
    ''' Upload accepts a file only when the Single parsed from field 2 of its first line equals this
    ''' value exactly; CheckUploadFileVersion compares with &lt;&gt; and does no rounding.
    ''' </summary>
    Private Const REQUIRED_DATA_FILE_VERSION As Single = 2.0
    ''' <summary>
    ''' Index of the record type within a comma-split line; the value there is one of the RecordType
    ''' numbers, 0 through 4.
    ''' </summary>
    Private Const RECORD_TYPE_INDEX As Integer = 0
    ''' <summary>
    ''' Lines are written and read with a plain comma and no quoting, so a text value that itself
    ''' contains a comma splits into two fields on upload and shifts every later position by one.
    ''' </summary>
    Private Const DATA_FIELD_DELIMITER As Char = ","c
    ''' <summary>
    ''' Table and column names shared by the query text below and by the GetOrdinal lookups in every
    ''' reader; changing one here changes both the SQL and the column looked up, so the database
    ''' must carry exactly these names.
    ''' </summary>
    Private Const FIELDER_TABLE As String = "CFIFielderColumns"
    Private Const FIELD_DEFINITIONS_TABLE As String = "AppColumns"
    Private Const RECORD_TYPE_FIELD As String = "RecordType"
    Private Const DATA_TABLE_FIELD As String = "TableID"
    Private Const FIELD_NAME_FIELD As String = "ColumnName"
    Private Const DATA_LABEL_FIELD As String = "DataLabel"
    Private Const FIELDER_ORDER_FIELD As String = "DataOrder"
    Private Const SHOW_PAST_DATA_FIELD As String = "ShowPastData"
    ''' <summary>
    ''' Both CR and LF act as separators, so files with either line ending split into records;
    ''' GetUploadDataLines drops the empty pieces that a CR LF pair produces.
    ''' </summary>
    Private Data_Record_Separaters() As Char = {ControlChars.Cr, ControlChars.Lf}

    ''' <summary>
    ''' Selects the fielder RecordType, the column TableID and ColumnName, then the fielder
    ''' DataLabel, DataOrder and ShowPastData; readers look columns up by name with GetOrdinal, so
    ''' their order here does not matter to them.
    ''' </summary>
    Private SelectClause As String = String.Format("SELECT {0}.{2}, {1}.{3}, {1}.{4}, {0}.{5}, {0}.{6}, {0}.{7}", FIELDER_TABLE, FIELD_DEFINITIONS_TABLE, RECORD_TYPE_FIELD, DATA_TABLE_FIELD, FIELD_NAME_FIELD, DATA_LABEL_FIELD, FIELDER_ORDER_FIELD, SHOW_PAST_DATA_FIELD)
    Private FromClause As String = String.Format("FROM {0}", FIELD_DEFINITIONS_TABLE)
    ''' <summary>
    ''' A RIGHT JOIN keeps every fielder row even when its ColumnID has no matching AppColumns row;
    ''' such rows come back with a null TableID and ColumnName, which is why each reader tests
    ''' TableID with IsDBNull and treats it as 0.
    ''' </summary>
    Private JoinClause As String = String.Format("RIGHT JOIN {0} ON {1}.ID = {0}.ColumnID", FIELDER_TABLE, FIELD_DEFINITIONS_TABLE)
    ''' <summary>
    ''' The &lt;&lt;RecordType&gt;&gt; marker is replaced with the integer record type before each
    ''' execution; for tree rows it becomes WHERE(((CFIFielderColumns.RecordType) = 2)).
    ''' </summary>
    Private WhereClause As String = String.Format("WHERE((({0}.{1}) = <<RecordType>>))", FIELDER_TABLE, RECORD_TYPE_FIELD)
    Private OrderByClause As String = String.Format("ORDER BY {0}.{1}", FIELDER_TABLE, FIELDER_ORDER_FIELD)
    ''' <summary>
    ''' Built once when the module loads. Rows come back in DataOrder, and counting from 1 the n-th
    ''' row corresponds to field position n of a file line, with position 0 holding the record type;
    ''' download and upload both rely on this to line fields up with columns.
    ''' </summary>
    Private SQLStatement As String = String.Format("{0} {1} {2} {3} {4};", SelectClause, FromClause, JoinClause, WhereClause, OrderByClause)

    Private _Controller As Quarara.Core.UI.IModuleController
#End Region
#Region "Enumeration Declarations"
    ''' <summary>
    ''' Numeric codes written at position 0 of each line; CheckUploadRecordType accepts only these
    ''' five values, and ProcessUploadDataFile reads Fuel lines but applies nothing from them.
    ''' </summary>
    Private Enum RecordType
        PlotHeader = 0
        PlotMeasurement = 1
        Tree = 2
        Regen = 3
        Fuel = 4
    End Enum
    ''' <summary>
    ''' Positions in the header line as FDRHeaderDownload writes it: record type at 0, then plot ID,
    ''' version, plot number, measurement date, status and crew. GetUploadPlot,
    ''' GetUploadFormatVersion and SetUploadPlotData read the header back through these numbers.
    ''' </summary>
    Private Enum PlotHeaderIndex
        PlotID = 1
        Version = 2
        PlotNumber = 3
        MeasurementDate = 4
        PlotStatus = 5
        Crew = 6
    End Enum
    Private Enum PlotMeasurementIndex
        MeasurementID = 1
        Compartment = 2
        ManagementUnit = 3
        ForestClassification = 4
        SlopePercent = 5
        Aspect = 6
        LandForm = 7
        Elevation = 8
        HabitatType = 9
        CanopyClosurePC = 10
        CanopyClosureNorth = 11
        CanopyClosureEast = 12
        CanopyClosureSouth = 13
        CanopyClosureWest = 14
        CutTreatment = 15
        CutDate = 16
        FollowupTreatment = 17
        FollowupDate = 18
        Stockability_Factor = 19
        StockabilityPct = 20
        StandClass = 21
        StandAge = 22
        StandProblem = 23
        SoilCode = 24
        FuelModel = 25
        FuelModel40 = 26
        PlotRemarks = 27
    End Enum
    ''' <summary>
    ''' Positions in a tree line. The upload reads TreeID, MeasurementYear and TreeNumber directly
    ''' by these numbers, while SetUploadTreeData places every field by the fielder query row count.
    ''' </summary>
    Private Enum TreeMeasurementIndex
        TreeID = 1
        MeasurementYear = 2
        TreeNumber = 3
        MinorPlotNumber = 4
        SpeciesCode = 5
        TreeHistoryCurrent = 6
        IDBHCurrent = 7
        BDFTDefectCurrent = 8
        TreeAgeCurrent = 9
        TotalHeightCurrent = 10
        TreeTaperHeightCurrent = 11
        Problem1 = 12
        Severity1 = 13
        Problem2 = 14
        Severity2 = 15
        Problem3 = 16
        Severity3 = 17
        DMUMLCurrent = 18
        CrownRatioCurrent = 19
        SnagDBH = 20
        SnagHeight = 21
        SnagStructureClass = 22
        SnagIndicator = 23
        SnagWildlife = 24
        TreeRemarks = 25
    End Enum
    ''' <summary>
    ''' Positions in a regeneration line. RegenKey holds the GUID that GetUploadRegen parses, and
    ''' SpeciesCode and IDBH are checked by ProcessUploadRegenData before any values are set.
    ''' </summary>
    Private Enum RegenMeasurementIndex
        RegenKey = 1
        SpeciesCode = 2
        MinorPlotNumber = 3
        IDBH = 4
        StemCount = 5
        CropCount = 6
        Remarks = 7
    End Enum
#End Region
#End Region

#Region "Data Output Methods"
    ''' <summary>
    ''' Writes one .CFI file per plot in plotIDlist into a folder the user picks, calling the line
    ''' writers in a fixed order: header, plot measurement, tree lines, then regeneration lines. A
    ''' failure in any writer closes the current file and the progress dialog and rethrows as a
    ''' plain Exception carrying the original message, so files already written for earlier plots
    ''' stay on disk.
    ''' </summary>
    Public Sub FDRDownload(ByVal controller As Quarara.Core.UI.IModuleController, plotIDlist As List(Of Guid))
        'Creates export files for plotfiles in database.

        Dim csvfilepath As String
        Dim csvwriter As StreamWriter = Nothing
        Dim line As String = ""
        Dim outputdir As String = ""
        Dim outputdlg As New FolderBrowserDialog
        ' The cast requires the controller to be a VALSAVIKController; any other implementation
        ' fails here, before the folder dialog opens.
        Dim bfacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        Dim progressmeter As New ProgressDialogForm
        Dim plotlist As IProcessList = Nothing
        Dim currentplot As IPlot = Nothing

        _Controller = controller
        'get output directory path and name
        outputdlg.SelectedPath = CType(controller, VALSAVIKController).DBDirectory
        ' Cancelling the folder dialog ends the method without writing anything.
        If outputdlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            outputdir = outputdlg.SelectedPath

            'Has user select directory and file type
            progressmeter.Text = "Generating FDR Plot Files"
            progressmeter.Show()
            ' DoEvents lets the progress form paint and its cancel button respond while the
            ' download runs in this same method.
            Application.DoEvents()

            ' The primary bar and the label total both come from plotIDlist.Count, while the loop
            ' itself follows the process list.
            progressmeter.PrimaryProgressBar.Maximum = plotIDlist.Count

            'Process each plot to be transferred, adding plot, period, tree, and regen data.

            plotlist = bfacade.GetPlotProcessList()
            ' Limits the process list to the selected plot IDs before iteration starts; the loop
            ' ends when NextItem returns Nothing.
            plotlist.IDAcceptList = plotIDlist

            Dim count As Integer = 1
            currentplot = CType(plotlist.NextItem(), IPlot)
            While currentplot IsNot Nothing
                ' Cancel is tested once per plot at the top of the loop, so a plot already being
                ' written is finished and its file closed before the loop stops.
                If progressmeter.Canceled Then
                    Exit While
                End If

                progressmeter.PrimaryLabel.Text = String.Format("Plots  {0} of {1}", count, plotIDlist.Count)
                progressmeter.SecondaryLabel.Text = String.Empty

                'Create new file with plot header in first line and data header in second line.
                csvfilepath = String.Format("{0}\PLT{1}{2}", outputdir, Format(currentplot.PlotNumber, "0000"), ".CFI")
                Try
                    ' This StreamWriter constructor creates the file or overwrites an existing
                    ' one, so a repeated download replaces earlier files with the same name.
                    csvwriter = New StreamWriter(csvfilepath)
                Catch ex As Exception
                    progressmeter.Close()
                    Throw New Exception(String.Format("Attempt to create plot download file encountered the following:{0}{1}{0}Download aborted.", Environment.NewLine, ex.Message))

                End Try

                'Write plot header line
                Try
                    ' Header and measurement lines go first because the upload applies plot
                    ' measurement lines only after a header has been read.
                    FDRHeaderDownload(controller, currentplot, csvwriter)
                Catch ex As Exception
                    csvwriter.Close()
                    progressmeter.Close()
                    Throw New Exception(String.Format("Writing the FDR header encountered the following:{0}{0}{1}{0}{0}Download aborted.", Environment.NewLine, ex.Message))
                End Try

                'Write plot data line
                Try
                    FDRPlotDownload(controller, currentplot, csvwriter)
                Catch ex As Exception
                    csvwriter.Close()
                    progressmeter.Close()
                    Throw New Exception(String.Format("Writing the FDR plot measurement encountered the following:{0}{0}{1}{0}{0}Download aborted.", Environment.NewLine, ex.Message))
                End Try


                'Get tree data from project data and write to plot file.
                If currentplot.PlotTrees.Count > 0 Then
                    progressmeter.SecondaryProgressBar.Maximum = currentplot.PlotTrees.Count
                    progressmeter.SecondaryProgressBar.Value = 0

                    Dim treecount As Integer = 1
                    Dim treelist As IProcessList = Nothing

                    treelist = bfacade.GetTreeProcessList(currentplot.PlotKey)
                    Dim currenttree As ITree = CType(treelist.NextItem(), ITree)

                    While currenttree IsNot Nothing
                        progressmeter.SecondaryLabel.Text = String.Format("Trees  {0} of {1}", treecount, currentplot.PlotTrees.Count)

                        'Process tree data
                        Try
                            ' Writes one line per recent measurement period for this tree; see
                            ' FDRTreeDownload for the period limit.
                            FDRTreeDownload(controller, currentplot, currenttree, csvwriter)
                        Catch ex As Exception
                            csvwriter.Close()
                            progressmeter.Close()
                            Throw New Exception(String.Format("Writing an FDR tree measurement encountered the following:{0}{0}{1}{0}{0}Download aborted.", Environment.NewLine, ex.Message))
                        End Try
                        currenttree = CType(treelist.NextItem(), ITree)
                        treecount += 1
                        progressmeter.SecondaryProgressBar.Value += 1
                        Application.DoEvents()
                    End While
                End If

                'Get regen data from project data and write to plot file.
                If currentplot.PlotRegen.Count > 0 Then
                    ' The secondary bar is reset for regeneration items. FDRRegenDownload writes
                    ' nothing for items outside the current period, but the bar still advances for
                    ' them.
                    progressmeter.SecondaryProgressBar.Maximum = currentplot.PlotRegen.Count
                    progressmeter.SecondaryProgressBar.Value = 0

                    Dim regencount As Integer = 1
                    Dim regenlist As IProcessList = bfacade.GetRegenProcessList(currentplot.PlotKey)
                    Dim currentregen As IRegen = CType(regenlist.NextItem(), IRegen)
                    While currentregen IsNot Nothing
                        progressmeter.SecondaryLabel.Text = String.Format("Regeneration  {0} of {1}", regencount, currentplot.PlotRegen.Count)

                        'Process regeneration data
                        Try
                            FDRRegenDownload(controller, currentplot, currentregen, csvwriter)
                        Catch ex As Exception
                            csvwriter.Close()
                            progressmeter.Close()
                            Throw New Exception(String.Format("Writing an FDR regeneration measurement encountered the following:{0}{0}{1}{0}{0}Download aborted.", Environment.NewLine, ex.Message))
                        End Try
                        currentregen = CType(regenlist.NextItem(), IRegen)
                        regencount += 1
                        progressmeter.SecondaryProgressBar.Value += 1
                        Application.DoEvents()
                    End While
                End If

                'Retrieve next plot record
                Try
                    'get the next plot record
                    currentplot = CType(plotlist.NextItem(), IPlot)
                Catch ex As Exception
                    csvwriter.Close()
                    progressmeter.Close()
                    Throw New Exception(String.Format("Attempting to retrieve the next plot record encountered the following:{0}{0}{1}{0}{0}Download aborted.", Environment.NewLine, ex.Message))
                End Try


                count += 1
                progressmeter.PrimaryProgressBar.Value += 1
                Application.DoEvents()
                ' Closing flushes the buffered lines; a plot's file is complete only after this
                ' call, which comes after the next plot has already been fetched.
                csvwriter.Close()
            End While
            progressmeter.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes the header line: record type 0, the plot GUID, a version field, the plot number, the
    ''' measurement date, the plot status and the crew. Status comes from the last period, while
    ''' date and crew come from the current one. Each field has its own Try, so the thrown message
    ''' names the property that failed.
    ''' </summary>
    Private Sub FDRHeaderDownload(ByVal controller As Quarara.Core.UI.IModuleController, ByVal currentPlot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal writer As StreamWriter)
        Dim bfacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        Dim lineitem As StringBuilder
        Dim fieldname As String = String.Empty

        lineitem = New StringBuilder(String.Format("{0}{1}", CInt(Quarara.Valsavik.UI.FDRDataProvider.RecordType.PlotHeader), DATA_FIELD_DELIMITER))
        'PlotID GUID
        Try
            ' Braces and upper case give the braced GUID text that New Guid accepts again in
            ' GetUploadPlot.
            lineitem.AppendFormat("{{{0}}}{1}", UCase(currentPlot.PlotID.ToString), DATA_FIELD_DELIMITER)
        Catch ex As Exception
            Throw New Exception(String.Format("Accessing PlotID encountered the following {0}'{1}'{0}message.", Environment.NewLine, ex.Message))
        End Try

        'Version
        lineitem.AppendFormat("{0,4:n1}{1}", -1.0F, DATA_FIELD_DELIMITER)

        'PlotNumber
        Try
            ' G0 with width 4 right-aligns the number in four characters, so 42 becomes two spaces
            ' followed by 42; wider numbers are written in full without truncation.
            lineitem.AppendFormat("{0,4:G0}{1}", currentPlot.PlotNumber, DATA_FIELD_DELIMITER)
        Catch ex As Exception
            Throw New Exception(String.Format("Accessing PlotNumber encountered the following {0}'{1}'{0}message.", Environment.NewLine, ex.Message))
        End Try

        ' When the plot has no entry for the current period year, the Else branch writes the
        ' default date, an empty status and the word CREW, so the line still has all seven fields.
        If currentPlot.Measurements.ContainsKey(bfacade.CurrentMeasurementPeriod.PeriodYear) Then
            'MeasurementDate
            Try
                ' An empty or unparsable date falls back to the text 01/01/1900. Because that
                ' argument is a String, the d format has no effect and the text is written as is,
                ' whereas a parsed date is written in the current culture's short date pattern.
                If Not String.IsNullOrEmpty(currentPlot.Measurements(bfacade.CurrentMeasurementPeriod.PeriodYear)("MeasurementDate")) Then
                    If IsDate(currentPlot.Measurements(bfacade.CurrentMeasurementPeriod.PeriodYear)("MeasurementDate")) Then
                        lineitem.AppendFormat("{0:d}{1}", CDate(currentPlot.Measurements(bfacade.CurrentMeasurementPeriod.PeriodYear)("MeasurementDate")), DATA_FIELD_DELIMITER)
                    Else
                        lineitem.AppendFormat("{0:d}{1}", "01/01/1900", DATA_FIELD_DELIMITER)
                    End If
                Else
                    lineitem.AppendFormat("{0:d}{1}", "01/01/1900", DATA_FIELD_DELIMITER)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Accessing MeasurementDate encountered the following {0}'{1}'{0}message.", Environment.NewLine, ex.Message))
            End Try

            'PlotStatus
            Try
                fieldname = "PlotStatus"
                ' Status is taken from the last period, not the current one. With no last period,
                ' an empty value or a negative number, only the delimiter is written; a
                ' non-numeric status makes CSng throw, and the header write fails with that
                ' message.
                If bfacade.LastMeasurementPeriod IsNot Nothing AndAlso Not String.IsNullOrEmpty(currentPlot.Measurements(bfacade.LastMeasurementPeriod.PeriodYear)(fieldname)) Then
                    If CSng(currentPlot.Measurements(bfacade.LastMeasurementPeriod.PeriodYear)(fieldname)) >= 0 Then
                        lineitem.AppendFormat("{0}{1}", currentPlot.Measurements(bfacade.LastMeasurementPeriod.PeriodYear)(fieldname), DATA_FIELD_DELIMITER)
                    Else
                        lineitem.Append(DATA_FIELD_DELIMITER)
                    End If
                Else
                    lineitem.Append(DATA_FIELD_DELIMITER)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Accessing PlotStatus encountered the following {0}'{1}'{0}message.", Environment.NewLine, ex.Message))
            End Try

            'Crew
            Try
                fieldname = "Crew"
                If Not String.IsNullOrEmpty(currentPlot.Measurements(bfacade.CurrentMeasurementPeriod.PeriodYear)(fieldname)) Then
                    ' A numeric crew value below zero, like an empty one, is replaced by the word
                    ' CREW; any other value, numeric or not, is written unchanged. Crew is the
                    ' last field, so no delimiter follows it.
                    If IsNumeric(currentPlot.Measurements(bfacade.CurrentMeasurementPeriod.PeriodYear)(fieldname)) AndAlso CInt(currentPlot.Measurements(bfacade.CurrentMeasurementPeriod.PeriodYear)(fieldname)) < 0 Then
                        lineitem.Append("CREW")
                    Else
                        lineitem.Append(currentPlot.Measurements(bfacade.CurrentMeasurementPeriod.PeriodYear)(fieldname))
                    End If
                Else
                    lineitem.Append("CREW")
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Accessing Crew encountered the following {0}'{1}'{0}message.", Environment.NewLine, ex.Message))
            End Try
        Else
            lineitem.AppendFormat("{0:d}{1}", "01/01/1900", DATA_FIELD_DELIMITER)
            lineitem.Append(DATA_FIELD_DELIMITER)
            lineitem.Append("CREW")
        End If

        writer.WriteLine(lineitem.ToString)
    End Sub

    ''' <summary>
    ''' Builds the plot measurement line: record type 1, the measurement GUID, then one field per
    ''' fielder row of record type 1 after the first, in DataOrder. TableID picks the source. 2 or 3
    ''' reads the current period's measurement dictionary, with an optional fallback to the last
    ''' period. 1 reads a fixed plot property by column name. Any other value writes an empty field
    ''' so later positions stay aligned.
    ''' </summary>
    Private Sub FDRPlotDownload(ByVal controller As Quarara.Core.UI.IModuleController, ByVal currentPlot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal writer As StreamWriter)
        Dim bfacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        Dim currentmymt As Integer = bfacade.CurrentMeasurementPeriod.PeriodYear
        ' lastmymt stays 0 when there is no last period; each later use is guarded by a check on
        ' LastMeasurementPeriod, so year 0 is never looked up.
        Dim lastmymt As Integer = 0
        If bfacade.LastMeasurementPeriod IsNot Nothing Then
            lastmymt = bfacade.LastMeasurementPeriod.PeriodYear
        End If
        Dim rowitem As New StringBuilder(String.Format("{0}{1}", CInt(Quarara.Valsavik.UI.FDRDataProvider.RecordType.PlotMeasurement), DATA_FIELD_DELIMITER))
        Dim datafield As String = "MeasurementID"

        ' The stored MeasurementID of the current period is reused when present; otherwise a fresh
        ' GUID is written, so each download of a plot without one yields a different ID.
        If currentPlot.Measurements.ContainsKey(currentmymt) AndAlso currentPlot.Measurements(currentmymt).ContainsKey(datafield) Then
            Try
                rowitem.AppendFormat("{{{0}}}{1}", UCase(currentPlot.Measurements(currentmymt)(datafield)), DATA_FIELD_DELIMITER)
            Catch ex As Exception
                Throw New Exception(String.Format("Accessing {2} encountered the following {0}'{1}'{0}message.", Environment.NewLine, ex.Message, datafield))
            End Try
        Else
            rowitem.AppendFormat("{{{0}}}{1}", UCase(Guid.NewGuid.ToString), DATA_FIELD_DELIMITER)
        End If

        ' Opens its own connection for this single query and disposes it with the Using block; the
        ' tree and regeneration writers do the same on every call.
        Using cn As New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
            cn.Open()
            Using cmd As OleDbCommand = cn.CreateCommand
                cmd.CommandType = CommandType.Text
                'Where Clause constants created in declarations beginning of module
                cmd.CommandText = SQLStatement.Replace("<<RecordType>>", CInt(Quarara.Valsavik.UI.FDRDataProvider.RecordType.PlotMeasurement))

                Using datardr As OleDbDataReader = cmd.ExecuteReader
                    Dim writedata As String

                    'Returns first value in table which is key. primary key of data table defined here can not match the same key table in CFIProject database
                    datardr.Read()
                    'Process each data entry returned
                    While datardr.Read
                        ' The first row was consumed by the Read above, so fields written here
                        ' start at position 2, after the type and the measurement ID; row n of the
                        ' query lands at position n.
                        Dim tableid As Integer = 0
                        If Not datardr.IsDBNull(datardr.GetOrdinal(DATA_TABLE_FIELD)) Then
                            tableid = datardr.GetInt32(datardr.GetOrdinal(DATA_TABLE_FIELD))
                        End If
                        writedata = String.Empty

                        ' Rows with a null TableID count as 0, reach none of the branches and
                        ' leave writedata empty.
                        If tableid = 2 OrElse tableid = 3 Then
                            'Measurement fields for plot or plot fuels. Supports only text and numeric fields. Single valued fields only. Most recent measurement only.
                            Dim fieldname As String = datardr.GetString(datardr.GetOrdinal(FIELD_NAME_FIELD))
                            Dim errorflag As Boolean = False

                            ' errorflag marks a value to be replaced from the last period: the
                            ' current period missing, an empty value or a negative number.
                            ' Non-numeric text is written as found.
                            If currentPlot.Measurements.ContainsKey(currentmymt) Then
                                If currentPlot.Measurements(currentmymt).ContainsKey(fieldname) Then
                                    If Not String.IsNullOrEmpty(currentPlot.Measurements(currentmymt)(fieldname)) Then
                                        If IsNumeric(currentPlot.Measurements(currentmymt)(fieldname)) Then
                                            If CSng(currentPlot.Measurements(currentmymt)(fieldname)) >= 0 Then
                                                writedata = currentPlot.Measurements(currentmymt)(fieldname)
                                            Else
                                                errorflag = True
                                            End If
                                        Else
                                            writedata = currentPlot.Measurements(currentmymt)(fieldname)
                                        End If
                                    Else
                                        errorflag = True
                                    End If
                                Else
                                    ' A column name absent from the current period's dictionary
                                    ' stops the whole download, unlike an empty value, which only
                                    ' sets errorflag.
                                    Throw New Exception(String.Format("{0} does not match a plot measurement field.", fieldname))
                                End If
                            Else
                                errorflag = True
                            End If

                            Try
                                ' The fallback runs only when ShowPastData is set for the row. For
                                ' example, a current value of -1, a last period value of 35 and
                                ' ShowPastData true gives 35. If the last value is also negative
                                ' or empty, the field stays empty.
                                If errorflag AndAlso datardr.GetBoolean(datardr.GetOrdinal(SHOW_PAST_DATA_FIELD)) Then
                                    'Need to retrieve last year's data if possible.
                                    If bfacade.LastMeasurementPeriod IsNot Nothing AndAlso Not String.IsNullOrEmpty(currentPlot.Measurements(lastmymt)(fieldname)) Then
                                        If IsNumeric(currentPlot.Measurements(lastmymt)(fieldname)) Then
                                            If CSng(currentPlot.Measurements(lastmymt)(fieldname)) >= 0 Then
                                                writedata = currentPlot.Measurements(lastmymt)(fieldname)
                                            End If
                                        Else
                                            writedata = currentPlot.Measurements(lastmymt)(fieldname)
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                Throw New Exception(String.Format("Accessing {2} encountered the following {0}'{1}'{0}message.", Environment.NewLine, ex.Message, fieldname))
                            End Try
                        ElseIf tableid = 1 Then
                            'Static fields within the data table reference a field of the SQL Query that is cast as plot(Table field). The name of the field within the table should correspond to an inventory field which is accesible via currentPlot(Table field name).
                            'Table field value cast to data type
                            Try
                                ' Only the sixteen listed column names are supported; any other
                                ' name with TableID 1 throws and stops the download. Values come
                                ' from ToString, so a Short property that an earlier upload set to
                                ' Short.MinValue for a blank field is written as -32768.
                                Select Case datardr.GetString(datardr.GetOrdinal(FIELD_NAME_FIELD))
                                    Case "Aspect"
                                        writedata = currentPlot.Aspect.ToString
                                    Case "Compartment"
                                        writedata = currentPlot.Compartment.ToString
                                    Case "CountyCode"
                                        writedata = currentPlot.CountyCode.ToString
                                    Case "Elevation"
                                        writedata = currentPlot.Elevation.ToString
                                    Case "HabitatType"
                                        writedata = currentPlot.HabitatType.ToString
                                    Case "Landform"
                                        writedata = currentPlot.Landform.ToString
                                    Case "ManagementUnit"
                                        writedata = currentPlot.ManagementUnit.ToString
                                    Case "PlotTypeID"
                                        writedata = currentPlot.PlotTypeID.ToString
                                    Case "QuadSheet"
                                        writedata = currentPlot.QuadSheet.ToString
                                    Case "SlopePercent"
                                        writedata = currentPlot.SlopePercent.ToString
                                    Case "SlopePosition"
                                        writedata = currentPlot.SlopePosition.ToString
                                    Case "SoilCode"
                                        writedata = currentPlot.SoilCode.ToString
                                    Case "StateCode"
                                        writedata = currentPlot.StateCode.ToString
                                    Case "UTMEastingCoordinate"
                                        writedata = currentPlot.UTMEastingCoordinate.ToString
                                    Case "UTMNorthingCoordinate"
                                        writedata = currentPlot.UTMNorthingCoordinate.ToString
                                    Case "UTMZone"
                                        writedata = currentPlot.UTMZone.ToString
                                    Case Else
                                        Throw New Exception(String.Format("{0} does not match a static plot field.", datardr.GetString(datardr.GetOrdinal(FIELD_NAME_FIELD))))
                                End Select
                            Catch ex As Exception
                                Throw New Exception(String.Format("Accessing static plot data encountered the following {0}'{1}'{0}message.", Environment.NewLine, ex.Message))
                            End Try
                        End If
                        ' Every row appends a field even when nothing was found, so the n-th row
                        ' always lands at position n.
                        rowitem.AppendFormat("{0}{1}", writedata, DATA_FIELD_DELIMITER)
                    End While
                End Using
            End Using
        End Using
        ' Removes the trailing comma left by the last append; when the query has no rows beyond
        ' the first, it removes the comma after the measurement ID.
        rowitem.Remove(rowitem.Length - 1, 1)

        writer.WriteLine(rowitem.ToString)
    End Sub

    'Processes tree data
    Private Sub FDRTreeDownload(ByVal controller As Quarara.Core.UI.IModuleController, ByVal currentPlot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal currentTree As Quarara.Business.Valsavik.Inventory.ITree, ByVal writer As StreamWriter)
        ' Writes up to three tree lines, one for each of the last three entries in
        ' MeasurementPeriods, starting at the last entry and stepping back. Each line holds record
        ' type 2, a newly generated GUID, then one field per fielder row of record type 2 after
        ' the first. TableID 10 or 11 reads the tree's dictionary for that period, and 8 reads
        ' SpeciesCode or TreeNumber. Other rows write the period year when their DataLabel is
        ' MEAS, and an empty field otherwise.
        Dim bfacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        Dim lineitem As StringBuilder

        'Only download tree metrics for the current and two previous periods.
        For x As Integer = bfacade.MeasurementPeriods.Count - 1 To 0 Step -1
            ' With five periods, x runs 4, 3, 2 and the method returns when x reaches 1; with two
            ' periods, both are written and the loop ends normally.
            If x < bfacade.MeasurementPeriods.Count - 3 Then
                'Return when certain year categories have been processed
                Return
            End If

            lineitem = New StringBuilder(String.Format("{0}{1}", CInt(Quarara.Valsavik.UI.FDRDataProvider.RecordType.Tree), DATA_FIELD_DELIMITER))
            Dim period As IProjectPeriod = CType(bfacade.MeasurementPeriods(x), IProjectPeriod)
            ' Each line gets its own new GUID, unrelated to the stored tree key; GetUploadTree
            ' matches trees by tree number, not by this value.
            Dim newtreekey As Guid = Guid.NewGuid

            'Tree ID
            lineitem.AppendFormat("{{{0}}}{1}", UCase(newtreekey.ToString), DATA_FIELD_DELIMITER)

            ' A fresh connection and query run for every period of every tree, so a plot with 100
            ' trees and three periods executes 300 queries.
            Using cn As New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
                cn.Open()
                Using cmd As OleDbCommand = cn.CreateCommand
                    cmd.CommandType = CommandType.Text
                    'Where Clause constants created in declarations beginning of module
                    cmd.CommandText = SQLStatement.Replace("<<RecordType>>", CInt(Quarara.Valsavik.UI.FDRDataProvider.RecordType.Tree))

                    Using datardr As OleDbDataReader = cmd.ExecuteReader
                        Dim writedata As String

                        'Returns first value in table which is key. primary key of data table defined here can not match the same key table in CFIProject database
                        datardr.Read()

                        While datardr.Read
                            Dim errorflag As Boolean
                            Dim tableid As Integer = 0
                            Dim datafield As String

                            If Not datardr.IsDBNull(datardr.GetOrdinal(DATA_TABLE_FIELD)) Then
                                tableid = datardr.GetInt32(datardr.GetOrdinal(DATA_TABLE_FIELD))
                            End If
                            writedata = String.Empty

                            If tableid = 10 OrElse tableid = 11 Then
                                'Measurement period fields of tree. Needs to test if measurement year exists.
                                errorflag = False
                                datafield = datardr.GetString(datardr.GetOrdinal(FIELD_NAME_FIELD))
                                ' Measurements is indexed by the period year before ContainsKey is
                                ' called, so the tree needs an entry for that year. A column name
                                ' missing from that entry writes ERR instead of throwing, unlike
                                ' the plot writer.
                                If currentTree.Measurements(period.PeriodYear).ContainsKey(datafield) Then
                                    If Not String.IsNullOrEmpty(currentTree.Measurements(period.PeriodYear)(datafield)) Then
                                        If IsNumeric(currentTree.Measurements(period.PeriodYear)(datafield)) Then
                                            If CSng(currentTree.Measurements(period.PeriodYear)(datafield)) >= 0 Then
                                                writedata = currentTree.Measurements(period.PeriodYear)(datafield)
                                            Else
                                                errorflag = True
                                            End If
                                        Else
                                            writedata = currentTree.Measurements(period.PeriodYear)(datafield)
                                        End If
                                    Else
                                        errorflag = True
                                    End If

                                    ' Past data is filled in only on the current period's line;
                                    ' older lines write empty fields for missing or negative
                                    ' values.
                                    If period.Number = bfacade.CurrentMeasurementPeriod.Number Then
                                        'Grab data for this field from last period if there was no data collected and flag is set for that.
                                        If errorflag AndAlso datardr.GetBoolean(datardr.GetOrdinal(SHOW_PAST_DATA_FIELD)) Then
                                            If bfacade.LastMeasurementPeriod IsNot Nothing AndAlso Not String.IsNullOrEmpty(currentTree.Measurements(bfacade.LastMeasurementPeriod.PeriodYear)(datafield)) Then
                                                If IsNumeric(currentTree.Measurements(bfacade.LastMeasurementPeriod.PeriodYear)(datafield)) Then
                                                    If CSng(currentTree.Measurements(bfacade.LastMeasurementPeriod.PeriodYear)(datafield)) >= 0 Then
                                                        writedata = currentTree.Measurements(bfacade.LastMeasurementPeriod.PeriodYear)(datafield)
                                                    End If
                                                Else
                                                    writedata = currentTree.Measurements(bfacade.LastMeasurementPeriod.PeriodYear)(datafield)
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    writedata = "ERR"
                                End If
                            ElseIf tableid = 8 Then
                                'Static fields within the data table reference a field of the SQL Query that is cast as tree. The name of the field within the table should correspond to an inventory field which is accesible via currentTree(Table field name).
                                datafield = datardr.GetString(datardr.GetOrdinal(FIELD_NAME_FIELD))

                                'Table field value cast to data type
                                Select Case datafield
                                    ' Only SpeciesCode and TreeNumber are supported as static tree
                                    ' fields; any other name writes ERR.
                                    Case "SpeciesCode"
                                        writedata = currentTree.SpeciesCode.ToString
                                    Case "TreeNumber"
                                        writedata = currentTree.TreeNumber.ToString
                                    Case Else
                                        writedata = "ERR"
                                End Select
                            Else
                                ' Rows for other tables are identified by DataLabel; a MEAS row
                                ' receives the period year of this line, and any other label gives
                                ' an empty field.
                                datafield = datardr.GetString(datardr.GetOrdinal(DATA_LABEL_FIELD))

                                If datafield = "MEAS" Then
                                    writedata = period.PeriodYear.ToString
                                End If
                            End If
                            ' As in the plot writer, a field is appended for every row so
                            ' positions match the query's row order.
                            lineitem.AppendFormat("{0}{1}", writedata, DATA_FIELD_DELIMITER)
                        End While
                    End Using
                End Using
            End Using
            lineitem.Remove(lineitem.Length - 1, 1)

            writer.WriteLine(lineitem.ToString)

        Next

    End Sub

    'Processes regeneration data
    Private Sub FDRRegenDownload(ByVal controller As Quarara.Core.UI.IModuleController, ByVal currentPlot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal currentRegenItem As Quarara.Business.Valsavik.Inventory.IRegen, ByVal writer As StreamWriter)
        ' Writes a single regeneration line, record type 3, only when the item belongs to the
        ' current period year; other items produce nothing. The line carries the item's own
        ' RegenKey, so GetUploadRegen can look the same item up by that key, followed by one field
        ' per fielder row of record type 3 after the first.
        Dim bfacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        Dim lineitem As StringBuilder

        If currentRegenItem.PeriodYear = bfacade.CurrentMeasurementPeriod.PeriodYear Then
            lineitem = New StringBuilder(String.Format("{0}{1}", CInt(Quarara.Valsavik.UI.FDRDataProvider.RecordType.Regen), DATA_FIELD_DELIMITER))

            'RegenID
            lineitem.AppendFormat("{{{0}}}{1}", UCase(currentRegenItem.RegenKey.ToString), DATA_FIELD_DELIMITER)

            Using cn As New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
                cn.Open()
                Using cmd As OleDbCommand = cn.CreateCommand
                    cmd.CommandType = CommandType.Text
                    'Where Clause constants created in declarations beginning of module
                    cmd.CommandText = SQLStatement.Replace("<<RecordType>>", CInt(Quarara.Valsavik.UI.FDRDataProvider.RecordType.Regen))

                    Using datardr As OleDbDataReader = cmd.ExecuteReader
                        Dim writedata As String

                        'Returns first value in table which is key. primary key of data table defined here can not match the same key table in CFIProject database
                        datardr.Read()

                        While datardr.Read
                            Dim tableid As Integer = 0
                            Dim datafield As String
                            If Not datardr.IsDBNull(datardr.GetOrdinal(DATA_TABLE_FIELD)) Then
                                tableid = datardr.GetInt32(datardr.GetOrdinal(DATA_TABLE_FIELD))
                            End If
                            writedata = String.Empty

                            ' TableID 6 or 7 reads LogElements by column name. An empty or
                            ' negative value gives an empty field, text is written as is, and a
                            ' missing key writes ERR. Rows of any other table add an empty field,
                            ' and there is no fallback to an earlier period.
                            If tableid = 6 Or tableid = 7 Then
                                'Measurement period fields
                                datafield = datardr.GetString(datardr.GetOrdinal(FIELD_NAME_FIELD))
                                If currentRegenItem.LogElements.ContainsKey(datafield) Then
                                    If Not String.IsNullOrEmpty(currentRegenItem.LogElements(datafield)) Then
                                        If IsNumeric(currentRegenItem.LogElements(datafield)) Then
                                            If CSng(currentRegenItem.LogElements(datafield)) >= 0 Then
                                                writedata = currentRegenItem.LogElements(datafield)
                                            End If
                                        Else
                                            writedata = currentRegenItem.LogElements(datafield)
                                        End If
                                    End If

                                Else
                                    writedata = "ERR"
                                End If
                            End If
                            lineitem.AppendFormat("{0}{1}", writedata, DATA_FIELD_DELIMITER)
                        End While
                    End Using
                End Using
            End Using
            ' Drops the trailing comma before the line is written.
            lineitem.Remove(lineitem.Length - 1, 1)

            writer.WriteLine(lineitem.ToString)
        End If
    End Sub
#End Region

#Region "Data Upload Methods"
    ''' <summary>
    ''' Lets the user pick several files and runs ProcessUploadDataFile on each in turn with one
    ''' shared status log, then shows that log. Most problems in a file are logged and end only that
    ''' file, after which the loop moves on to the next one.
    ''' </summary>
    Public Sub FDRUpload(ByVal controller As IModuleController)
        'Process:
        'checks that data file version is correct
        'splits each record into its fields
        'if plot header data then gets plot object and fills it
        'if tree data then retrieves the tree and fills the data for the period
        'if regen data then retrieves the regen item and fills its data.
        'Asks user for data files to upload.
        Dim uploaddlg As New OpenFileDialog
        ' The first filter entry, selected by FilterIndex 1, lists .out and .csv files; the second
        ' allows any file.
        uploaddlg.Filter = "Completed CFI Plot files (*.out;*.csv)|*.out;*.csv|All files (*.*)|*.*"
        uploaddlg.FilterIndex = 1
        uploaddlg.Multiselect = True

        If uploaddlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            'Create status log to log upload result information.
            Dim uploadlog As New StatusLog

            'Save current cursor on main form, then set cursor to wait cursor.
            Dim prevcursor As Cursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor

            'Displays a progress dialog with a progress meter and a cancel button.
            Dim progressmeter As New ProgressDialogForm
            progressmeter.Text = "Uploading Plot Data"
            progressmeter.SecondaryLabel.Text = String.Empty
            ' Maximum is set per file by ProcessUploadDataFile once the record count is known.
            progressmeter.SecondaryProgressBar.Maximum = 0
            progressmeter.Show()

            'Go through each file and process the plot data inside the file.
            progressmeter.PrimaryProgressBar.Maximum = uploaddlg.FileNames.Length
            For filecount As Integer = 0 To uploaddlg.FileNames.Length - 1
                ' The label is set before the value advances, so with three files it shows Plots 0
                ' of 3, then 1 of 3, then 2 of 3.
                progressmeter.PrimaryLabel.Text = String.Format("Plots  {0} of {1}", progressmeter.PrimaryProgressBar.Value, progressmeter.PrimaryProgressBar.Maximum)
                Dim plotname As String = uploaddlg.FileNames(filecount).ToString
                ProcessUploadDataFile(controller, plotname, uploadlog, progressmeter)
                progressmeter.PrimaryProgressBar.Value += 1
            Next
            progressmeter.Close()

            'Display upload log to user
            ShowUploadStatusLog(controller, uploadlog)
        End If
    End Sub

    'Displays the upload log to the user.
    Private Sub ShowUploadStatusLog(ByVal controller As IModuleController, ByVal uploadlog As StatusLog)

        Dim logwindow As New StatusLogViewer(uploadlog)
        logwindow.Text = "Upload Log"
        ' Show, not ShowDialog, so the log window stays open on its own after the upload returns.
        logwindow.Show()
    End Sub
    'Processes a plot data file
    Private Sub ProcessUploadDataFile(ByVal controller As IModuleController, ByVal filename As String, ByVal uploadlog As StatusLog, ByVal progressmeter As ProgressDialogForm)
        'Plot header information comes from first line to import and subsequent lines are plot measurement, tree and regeneration records.

        Dim datafileparts() As String
        Dim delimiter As Char = ","c
        ' File-level category for this file, with a Records child for the record type checks;
        ' later plot, tree and regeneration categories hang beneath the file category, and abort
        ' notes are appended to their Name.
        Dim datalogstatus As New DataFileStatusLogCategory(filename, uploadlog)
        Dim datarecordlogstatus As New DataLineStatusLogCategory("Records", datalogstatus, uploadlog)
        Dim dataline() As String
        Dim plotheaderitem() As String = Nothing
        Dim currentplot As IPlot = Nothing
        Dim currenttree As ITree = Nothing
        Dim linecount As Integer = 0
        Dim plotlogentry As PlotStatusLogCategory = Nothing
        Dim treelogentry As TreeStatusLogCategory = Nothing
        Dim branchtreelog As TreeBranchStatusLogCategory = Nothing
        Dim regenlogentry As RegenBranchStatusLogCategory = Nothing
        Dim currentregenitem As Quarara.Business.Valsavik.Inventory.IRegen

        'Get all the data records in the file. Checks each record for recordtype. Can handle header or non header values.
        Try
            ' Reading, splitting and version checking log their own failures; here the file
            ' category is only marked as aborted and the file is skipped.
            datafileparts = GetUploadFileRecords(controller, filename, datalogstatus)
        Catch ex As Exception
            datalogstatus.Name &= "-" & "data file upload aborted."
            Exit Sub
        End Try

        'Checks each record in the plot data file to verify that it contains the correct record description. 
        Try
            ' Every line's record type is checked before any data is applied, so a single bad type
            ' stops the file before the plot is touched.
            CheckUploadRecords(controller, datafileparts, datarecordlogstatus)
        Catch ex As Exception
            datalogstatus.Name &= "-" & "data file upload aborted."
            Exit Sub
        End Try

        ' The secondary bar counts lines; each handled record sets Value to its own line number.
        progressmeter.SecondaryProgressBar.Maximum = datafileparts.Length

        For Each recordline As String In datafileparts
            System.Windows.Forms.Application.DoEvents()

            linecount += 1
            ' Split keeps empty fields, so a,,b gives three parts and an empty measurement stays
            ' at its position.
            dataline = recordline.Split(delimiter)
            Dim linerecordtype As Integer = Integer.MinValue
            Try
                ' Types were already validated by CheckUploadRecords, so this conversion normally
                ' succeeds; if it fails, the file ends with no further log entry.
                linerecordtype = GetUploadRecordType(controller, dataline)
            Catch ex As Exception
                Exit Sub
            End Try

            Select Case linerecordtype
                ' The first header creates or fetches the plot and is kept as plotheaderitem, from
                ' which SetUploadPlotData later reads the measurement date; a second header logs a
                ' failure and stops the file.
                Case RecordType.PlotHeader
                    If IsNothing(currentplot) Then
                        currentplot = GetUploadPlot(controller, dataline)
                        plotheaderitem = dataline
                        plotlogentry = New PlotStatusLogCategory(currentplot.PlotNumber.ToString, datalogstatus, uploadlog)
                        Dim newlogitem As IStatusLogItem = New PlotStatusLogItem("Get Header", "Plot header retrieved.", StatusLogItemStatusType.Success)
                        plotlogentry.AddLogItem(newlogitem)
                    Else
                        'Semantic error occurs when a new header record is encountered after a plotheader has already been encountered before.
                        Dim errormessage As String = "A plot header record has already been processed."
                        Dim newlogitem As IStatusLogItem = New PlotStatusLogItem("Second Header", errormessage, StatusLogItemStatusType.Fail)
                        plotlogentry.AddLogItem(newlogitem)
                        plotlogentry.Name &= "-" & "Plot data upload aborted."
                        Exit Sub
                    End If
                    progressmeter.SecondaryLabel.Text = String.Format("Plot - {0}", currentplot.PlotNumber)
                    progressmeter.SecondaryProgressBar.Value = linecount
                Case RecordType.PlotMeasurement
                    ' Measurement lines before any header are skipped. A failure inside
                    ' ProcessUploadPlotData has been logged there and ends this file.
                    If Not IsNothing(currentplot) Then
                        Try
                            ProcessUploadPlotData(controller, currentplot, plotheaderitem, dataline, plotlogentry, uploadlog)
                        Catch ex As Exception
                            Exit Sub
                        End Try
                    End If
                    progressmeter.SecondaryProgressBar.Value = linecount
                Case RecordType.Tree
                    Console.WriteLine("Before " & dataline(TreeMeasurementIndex.TreeNumber))
                    If Not String.IsNullOrEmpty(TreeMeasurementIndex.TreeNumber.ToString) Then
                        ' Angle-bracket marker characters are removed from the tree number in
                        ' place before it is tested or converted; SetUploadTreeData strips the
                        ' same characters from every field.
                        dataline(TreeMeasurementIndex.TreeNumber) = Replace(dataline(TreeMeasurementIndex.TreeNumber), ">", "")
                        dataline(TreeMeasurementIndex.TreeNumber) = Replace(dataline(TreeMeasurementIndex.TreeNumber), "<", "")
                    End If
                    Console.WriteLine("After " & dataline(TreeMeasurementIndex.TreeNumber))
                    Dim testval As Integer = InStr(dataline(TreeMeasurementIndex.TreeNumber), ">")
                    If testval <> 0 Then
                        Console.WriteLine(dataline(TreeMeasurementIndex.TreeNumber))
                    End If

                    ' One tree branch category per file, created on the first tree line and shared
                    ' by every tree line that follows.
                    If IsNothing(branchtreelog) Then
                        branchtreelog = New TreeBranchStatusLogCategory(plotlogentry, uploadlog)
                    End If

                    ' A blank or non-numeric tree number skips only this line, logging a failure
                    ' under the tree branch. A number above 32767 passes this test and then makes
                    ' CShort throw on the next line.
                    If String.IsNullOrEmpty(dataline(TreeMeasurementIndex.TreeNumber)) OrElse Not IsNumeric(dataline(TreeMeasurementIndex.TreeNumber)) Then
                        Dim newlogitem As IStatusLogItem = New TreeStatusLogItem(String.Format("{0} Missing Tree Number", dataline(TreeMeasurementIndex.TreeID)), "Data upload for record aborted.", StatusLogItemStatusType.Fail)
                        branchtreelog.AddLogItem(newlogitem)
                    Else
                        ' Consecutive lines for the same tree number reuse currenttree and its log
                        ' category; a different number fetches or creates that tree through
                        ' GetUploadTree. For lines for trees 7, 7, 8, 7 there are three lookups,
                        ' and the last 7 finds its existing category under the key branchID-7.
                        If currenttree Is Nothing OrElse Not currenttree.TreeNumber.Equals(CShort(dataline(TreeMeasurementIndex.TreeNumber))) Then
                            'currenttree may be empty or set to a different tree, so the tree for this record is retrieved.
                            currenttree = GetUploadTree(controller, currentplot, dataline)
                            'check if log entry exists for this treenumber
                            If Not uploadlog.StatusLogItems.ContainsKey(String.Format("{0}-{1}", branchtreelog.ID, currenttree.TreeNumber.ToString)) Then
                                treelogentry = New TreeStatusLogCategory(currenttree.TreeNumber.ToString, branchtreelog, uploadlog)
                            Else
                                'If status log already exists for this tree position.
                                treelogentry = CType(uploadlog.StatusLogItems(String.Format("{0}-{1}", branchtreelog.ID, currenttree.TreeNumber.ToString)), TreeStatusLogCategory)
                            End If
                        End If

                        progressmeter.SecondaryLabel.Text = String.Format("Plot - {0}  Tree - {1}", currentplot.PlotNumber, currenttree.TreeNumber)
                        ProcessUploadTreeData(controller, currenttree, dataline, treelogentry, uploadlog)
                        progressmeter.SecondaryProgressBar.Value = linecount
                    End If
                Case RecordType.Regen
                    ' Regeneration branch category, created once per file on the first
                    ' regeneration line.
                    If IsNothing(regenlogentry) Then
                        regenlogentry = New RegenBranchStatusLogCategory(plotlogentry, uploadlog)
                    End If
                    ' The item is fetched or created from the RegenKey before the duplicate check
                    ' below, so a duplicate line still performs that lookup but sets and saves
                    ' nothing through this method.
                    currentregenitem = GetUploadRegen(controller, currentplot, dataline)
                    progressmeter.SecondaryLabel.Text = String.Format("Plot - {0}  Regen - {1}", currentplot.PlotNumber, currentregenitem.RegenKey)
                    Dim regenitemkey As String = String.Format("{0}-{1}-{2}", dataline(RegenMeasurementIndex.SpeciesCode), dataline(RegenMeasurementIndex.IDBH), dataline(RegenMeasurementIndex.MinorPlotNumber))
                    Dim reglogentry As RegenStatusLogCategory = Nothing
                    'This is only relevant to the first time a regen is input. There should not be duplicate regeneration entries from the same crew for the same period. 
                    If Not uploadlog.StatusLogItems.ContainsKey(String.Format("{0}-{1}", regenlogentry.ID, dataline(RegenMeasurementIndex.RegenKey))) Then
                        reglogentry = New RegenStatusLogCategory(dataline(RegenMeasurementIndex.RegenKey), regenlogentry, uploadlog)
                    Else
                        ' A RegenKey already logged in this file marks the line as a duplicate;
                        ' the failure is logged under the earlier entry, and Exit Select skips
                        ' only this line.
                        reglogentry = CType(uploadlog.StatusLogItems(String.Format("{0}-{1}", regenlogentry.ID, dataline(RegenMeasurementIndex.RegenKey))), RegenStatusLogCategory)
                        Dim newlogitem As IStatusLogItem = New RegenStatusLogItem(String.Format("{0} Contains Duplicate Data", dataline(RegenMeasurementIndex.RegenKey)), "Duplicate data upload aborted.", StatusLogItemStatusType.Fail)
                        reglogentry.AddLogItem(newlogitem)
                        Exit Select
                    End If
                    ProcessUploadRegenData(controller, currentregenitem, dataline, reglogentry, uploadlog)
                    progressmeter.SecondaryProgressBar.Value = linecount
                Case RecordType.Fuel
                    'Fuel records are not processed.
            End Select
        Next

    End Sub
    'Retrieves data from file
    Private Function GetUploadFileRecords(ByVal controller As Quarara.Core.UI.IModuleController, ByVal datafilepath As String, ByVal logcategory As Quarara.Valsavik.UI.StatusLogging.DataFileStatusLogCategory) As String()
        ' Runs the file checks in order and returns the split lines. Each step logs to the file
        ' category and throws on failure, so the caller sees one exception and the log shows which
        ' step stopped.
        Dim readdata As String = String.Empty
        Dim readdatarecords() As String

        readdata = LoadUploadFileData(controller, datafilepath, logcategory)

        readdatarecords = GetUploadDataLines(controller, readdata, logcategory)

        ' The version is read from the first line only, which therefore has to be the header line.
        Dim readversion As Single = GetUploadFormatVersion(controller, readdatarecords(0), logcategory)

        CheckUploadFileVersion(controller, readversion, logcategory)

        Return readdatarecords
    End Function
    'Opens and reads file data text into memory
    Private Function LoadUploadFileData(ByVal controller As Quarara.Core.UI.IModuleController, ByVal datafilepath As String, ByVal logcategory As Quarara.Valsavik.UI.StatusLogging.DataFileStatusLogCategory) As String
        ' The entry starts as Fail with empty text and becomes Success only after the whole file
        ' is read, and the Finally adds it in every case. Exceptions not listed below, such as a
        ' missing file, pass through with the entry still Fail and its text empty.
        Dim logentry As IStatusLogItem = New DataFileStatusLogItem("Access", String.Empty, StatusLogItemStatusType.Fail)
        Dim recorddata As String = String.Empty
        Dim recordmessage As String = String.Empty

        Try
            'Attempt to access data from data file
            Using datafile As New FileStream(datafilepath, FileMode.Open, FileAccess.Read, FileShare.Read)
                Using reader As New StreamReader(datafile)
                    ' The whole file is read into one string; the StreamReader detects a byte
                    ' order mark and otherwise reads UTF-8.
                    recorddata = reader.ReadToEnd
                    reader.Close()
                End Using
            End Using
            recordmessage = "File is accessable."
            logentry.Status = StatusLogItemStatusType.Success
        Catch ex As SecurityException
            recordmessage = "Permissions do not allow access to plot file."
            Throw New FDRDataProviderException(recordmessage, ex)
        Catch ex As UnauthorizedAccessException
            recordmessage = "File system does not allow read access to plot file."
            Throw New FDRDataProviderException(recordmessage, ex)
        Catch ex As PathTooLongException
            recordmessage = "Specified plot file path is too long."
            Throw New FDRDataProviderException(recordmessage, ex)
        Catch ex As ArgumentException
            recordmessage = "Plot file can not be read."
            Throw New FDRDataProviderException(recordmessage, ex)
        Finally
            logentry.LogText = recordmessage
            logcategory.AddLogItem(logentry)
        End Try

        Return recorddata
    End Function
    'Parses readdata and adds each line to a list
    Private Function GetUploadDataLines(ByVal controller As Quarara.Core.UI.IModuleController, ByVal data As String, ByVal logcategory As Quarara.Valsavik.UI.StatusLogging.DataFileStatusLogCategory) As String()
        ' Logs Data Presence as Fail unless at least one non-empty line remains after splitting.
        Dim logentry As IStatusLogItem = New DataFileStatusLogItem("Data Presence", String.Empty, StatusLogItemStatusType.Fail)
        Dim datalines() As String = Nothing
        Dim logmessage As String

        If String.IsNullOrEmpty(data) Then
            logmessage = "Data file contains no data."
            logentry.LogText = logmessage
            logcategory.AddLogItem(logentry)

            Throw New FDRDataProviderException(logmessage)
        Else
            ' RemoveEmptyEntries drops the empty piece between CR and LF and any blank lines, so
            ' a, CR LF, CR LF, b yields two records; a file of only line breaks yields none and is
            ' rejected below.
            datalines = data.Split(Data_Record_Separaters, StringSplitOptions.RemoveEmptyEntries)

            If datalines.Length < 1 Then
                logmessage = "Data file contains no data."
                logentry.LogText = logmessage
                logcategory.AddLogItem(logentry)

                Throw New FDRDataProviderException(logmessage)
            Else
                logentry.LogText = "Data file contains data"
                logentry.Status = StatusLogItemStatusType.Success
                logcategory.AddLogItem(logentry)
            End If
        End If

        Return datalines
    End Function
    'Returns the data file format version from the header record
    Private Function GetUploadFormatVersion(ByVal controller As Quarara.Core.UI.IModuleController, ByVal versiondata As String, ByVal logcategory As Quarara.Valsavik.UI.StatusLogging.DataFileStatusLogCategory) As Single
        ' Reads field 2 of the first record. The index lookup sits outside the Try, so a first
        ' line with fewer than three fields raises IndexOutOfRangeException without a log entry.
        Dim logentry As IStatusLogItem = New DataFileStatusLogItem("Get Version", String.Empty, StatusLogItemStatusType.Fail)
        Dim versiondataparts() As String = versiondata.Split(DATA_FIELD_DELIMITER)
        Dim readversiondata As String = versiondataparts(PlotHeaderIndex.Version)
        Dim readversion As Single
        Dim logmessage As String = String.Empty
        Try
            ' CSng follows the current culture, and any text it cannot convert is logged as an
            ' undeterminable format version.
            readversion = CSng(readversiondata)
            logmessage = "Data file format version determined."
            logentry.Status = StatusLogItemStatusType.Success
        Catch ex As Exception
            logmessage = "Unable to determine data file format version."
            Throw New FDRDataProviderException(logmessage, ex)
        Finally
            logentry.LogText = logmessage
            logcategory.AddLogItem(logentry)
        End Try
        Return readversion
    End Function
    'Checks that the upload file version matches the required version
    Private Sub CheckUploadFileVersion(ByVal controller As Quarara.Core.UI.IModuleController, ByVal versiondata As Single, ByVal logcategory As Quarara.Valsavik.UI.StatusLogging.DataFileStatusLogCategory)
        Dim logentry As IStatusLogItem = New DataFileStatusLogItem("Check Version", String.Empty, StatusLogItemStatusType.Fail)

        ' Any difference from REQUIRED_DATA_FILE_VERSION, higher or lower, rejects the file.
        If versiondata <> REQUIRED_DATA_FILE_VERSION Then
            Dim logmessage As String = "Incorrect plot data file version."
            logentry.LogText = logmessage
            logcategory.AddLogItem(logentry)

            Throw New FDRDataProviderException(logmessage)
        Else
            logentry.LogText = "Correct plot data file version."
            logentry.Status = StatusLogItemStatusType.Success
            logcategory.AddLogItem(logentry)
        End If
    End Sub
    'Cycles through records and checks each to make sure record is correct
    Private Sub CheckUploadRecords(ByVal controller As IModuleController, ByVal records() As String, logcategory As DataLineStatusLogCategory)
        ' Checks every line's type and stops at the first bad one, because CheckUploadRecordType
        ' throws; each line before it has logged its own success entry.
        Dim linenumber As Integer = 0
        Dim currentrecordtype As String = String.Empty

        For Each record As String In records
            linenumber += 1
            ' Split always returns at least one element, so element 0 exists for every record.
            Dim values() As String = record.Split(DATA_FIELD_DELIMITER)

            currentrecordtype = values(RECORD_TYPE_INDEX)
            CheckUploadRecordType(controller, currentrecordtype, linenumber, logcategory)
        Next
    End Sub
    'Compares the record type value of a record with the list of known record types.
    Private Sub CheckUploadRecordType(ByVal controller As Quarara.Core.UI.IModuleController, ByVal typedata As String, ByVal linenumber As Integer, ByVal logcategory As DataLineStatusLogCategory)
        Dim typevalue As Integer = Integer.MinValue
        Dim errormessage As String = String.Empty
        Dim logentry As IStatusLogItem = New DataFileStatusLogItem(String.Format("Record {0} Type Check", linenumber), String.Empty, StatusLogItemStatusType.Fail)
        Dim validtype As Boolean
        Try
            ' CInt rounds text with a fraction instead of failing, so 1.6 is taken as type 2; text
            ' that is not numeric fails and is logged as an invalid record type.
            typevalue = CInt(typedata)
        Catch ex As Exception
            errormessage = "Invalid record type."
            logentry.LogText = errormessage
            logcategory.AddLogItem(logentry)
            Throw New FDRDataProviderException(errormessage, ex)
        End Try
        validtype = False
        ' Compares against each defined RecordType value, so 0 to 4 pass, while 5 or -1 is logged
        ' as invalid and stops the file.
        For Each knowntype As RecordType In [Enum].GetValues(GetType(RecordType))
            If typevalue.Equals(knowntype) Then
                validtype = True
            End If
        Next

        If validtype Then
            errormessage = String.Format("Record type {0} is valid.", typedata)
            logentry.LogText = errormessage
            logentry.Status = StatusLogItemStatusType.Success
            logcategory.AddLogItem(logentry)
        Else
            errormessage = String.Format("Record type {0} is invalid.", typedata)
            logentry.LogText = errormessage
            logcategory.AddLogItem(logentry)
            Throw New FDRDataProviderException(errormessage)
        End If
    End Sub
    'Retrieves the record type from the record assuming the record is in the correct format.
    Private Function GetUploadRecordType(ByVal controller As Quarara.Core.UI.IModuleController, ByVal dataline() As String) As Integer
        ' No checks are made here; the caller relies on CheckUploadRecords having already passed
        ' every line.
        Dim dataType As Integer = Integer.MinValue
        dataType = CInt(dataline(RECORD_TYPE_INDEX))
        Return dataType
    End Function
    'Helper function to create an object associated with the plotfile being processed.
    Private Function GetUploadPlot(ByVal controller As Quarara.Core.UI.IModuleController, ByVal plotdata() As String) As Quarara.Business.Valsavik.Inventory.IPlot
        'Verifies if plot is new or exists already, creates new plot if new or retrieves plot from db when not new
        Dim currentplot As Quarara.Business.Valsavik.Inventory.IPlot = Nothing
        Dim currentplotid As Guid
        ' The New Guid constructor accepts the braced form written by FDRHeaderDownload; text in
        ' no GUID format throws, and ProcessUploadDataFile does not catch it at this call.
        currentplotid = New Guid(plotdata(PlotHeaderIndex.PlotID))
        Dim bfacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade

        'If the plot already exists in the database the get plot will return the existing plot. This is the expected process for repetitive crew.
        If bfacade.PlotExists(currentplotid) Then
            ' An existing plot is returned as stored; its number is not replaced here from the
            ' header.
            currentplot = bfacade.GetPlot(currentplotid)
        Else
            'If an existing plot is not identified then create a new plot and set the plot number to the data file reading.
            currentplot = bfacade.NewPlot(bfacade.CFIProject.ProjectID, currentplotid)
            ' A new plot with a blank number gets Int32.MinValue, the same MinValue convention the
            ' upload uses for other blank numeric fields.
            If String.IsNullOrEmpty(plotdata(PlotHeaderIndex.PlotNumber)) Then
                currentplot.PlotNumber = Int32.MinValue
            Else
                currentplot.PlotNumber = CInt(plotdata(PlotHeaderIndex.PlotNumber))
            End If

        End If
        Return currentplot
    End Function

    Private Function GetUploadTree(ByVal controller As Quarara.Core.UI.IModuleController, ByVal containingplot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal treedata() As String) As Quarara.Business.Valsavik.Inventory.ITree
        Dim currenttree As Quarara.Business.Valsavik.Inventory.ITree = Nothing
        Dim treenumber As Short
        Dim bfacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade

        ' A blank number becomes Short.MinValue, but ProcessUploadDataFile has already rejected
        ' blank and non-numeric tree numbers before calling this.
        If String.IsNullOrEmpty(treedata(TreeMeasurementIndex.TreeNumber)) Then
            treenumber = Short.MinValue
        Else
            treenumber = CShort(treedata(TreeMeasurementIndex.TreeNumber))
        End If

        For Each treeitem As IPlotTreesItem In containingplot.PlotTrees
            containingplot.PlotNumber.ToString("0000")
            'Holds the full tree number with 6 digit plot number and 4 digit zero padded tree number - P######-XXXX
            Dim fulltreenumber As String = String.Concat("P", containingplot.PlotNumber.ToString("000000"), "-", treeitem.TreeNumber.ToString("0000"))

            ' GetTree is looked up by the full tree number: P, the plot number padded to six
            ' digits, a dash and the tree number padded to four, so plot 42 tree 7 gives
            ' P000042-0007. The loop stops at the first matching number.
            If treeitem.TreeNumber = treenumber Then
                currenttree = bfacade.GetTree(fulltreenumber)
                Exit For
            End If
        Next

        'Create the tree if plot does not contain the tree previously
        If currenttree Is Nothing Then
            Dim newtreekey As Guid
            newtreekey = Guid.NewGuid
            'The new tree is created with the trees guid and the plot guid and the tree number is set
            currenttree = bfacade.NewTree(containingplot.PlotID, newtreekey)
            ' A tree not found in PlotTrees is created with a fresh key under this plot and given
            ' the file's tree number.
            currenttree.TreeNumber = treenumber
        End If

        Return currenttree
    End Function

    Private Function GetUploadRegen(ByVal controller As Quarara.Core.UI.IModuleController, ByVal containingplot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal regendata() As String) As Quarara.Business.Valsavik.Inventory.IRegen
        Dim currentregen As Quarara.Business.Valsavik.Inventory.IRegen = Nothing
        Dim currentregenid As Guid
        ' The RegenKey from the file is reused as the item's key, so a line written by
        ' FDRRegenDownload updates the item it came from, while an unknown key creates a new item
        ' with that key under this plot.
        currentregenid = New Guid(regendata(RegenMeasurementIndex.RegenKey))
        Dim bfacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade

        If bfacade.RegenExists(currentregenid) Then
            currentregen = bfacade.GetRegen(currentregenid)
        Else
            currentregen = bfacade.NewRegen(containingplot.PlotID, currentregenid)
        End If
        Return currentregen
    End Function

    'Calls each of the routines to process plot data. A log is passed to populate to keep track of the plot data processing status
    Private Sub ProcessUploadPlotData(ByVal controller As IModuleController, ByVal aplot As IPlot, ByVal plotheadervalues As String(), ByVal recordvalues As String(), ByVal plotlogentry As PlotStatusLogCategory, ByVal uploadlog As StatusLog)
        'Each plot data starts with header information followed by measurement period data infomation
        Dim fieldlogentry As New PlotFieldsStatusLogCategory(plotlogentry, uploadlog)

        'Saves some plot metadata about when the plot was measured and who measured the plot. This info is in the header of the data file.
        Try
            ' Header and measurement values are applied first; any exception there aborts before
            ' Save is called, so this method does not save a partly filled plot.
            SetUploadPlotData(controller, aplot, plotheadervalues, recordvalues, fieldlogentry)
            fieldlogentry.Name &= "-" & "Field data retrieved."
        Catch ex As Exception
            'If there is an error accessing the plot data then throw an exception and stop the processing of plot data.
            plotlogentry.Name &= "-" & "Plot data upload aborted."
            ' A bare Exception with no message is enough here: the details are already in the log,
            ' and ProcessUploadDataFile only needs the signal to stop the file.
            Throw New System.Exception()
        End Try

        'Process the measurements to add the data to the database.
        Dim savepload As New PlotSaveStatusLogCategory(plotlogentry, uploadlog)

        'Save the populated plot object
        Try
            aplot.Save()
            'If the item has already been saved the save does nothing and no error is returned
            Dim newlogitem As IStatusLogItem = New PlotStatusLogItem("Measurement Data Save", "Plot measurements saved to database.", StatusLogItemStatusType.Success)
            savepload.AddLogItem(newlogitem)
            savepload.Name &= "-" & "Plot data saved to database."
        Catch ex As Exception
            'If the plot save failed then throw an exception. This can occur if the database can not be saved to or there is a validation error.
            Dim newlogitem As IStatusLogItem = New PlotStatusLogItem("Measurement Data Save", "Plot measurements not saved to database. " & ex.Message, StatusLogItemStatusType.Fail)
            savepload.AddLogItem(newlogitem)
            savepload.Name &= "-" & "Plot data save aborted."
            plotlogentry.Name &= "-" & "Plot data upload aborted."
            Throw New System.Exception()
        End Try
    End Sub

    'Currently this method only adds a tree with pre-existing branch information.
    'If for some reason the data file did not contain the original data the measurement would not be uploaded.
    Private Sub ProcessUploadTreeData(ByVal controller As IModuleController, ByVal atree As ITree, ByVal recordvalues As String(), ByVal treelogentry As TreeStatusLogCategory, ByVal uploadlog As StatusLog)
        Dim bfacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        ' MeasurementYear text from the line; the checks below reject it when it is empty, not
        ' numeric, or earlier than the PeriodYear that GetPeriodForYear returns for it.
        Dim period As String = recordvalues(TreeMeasurementIndex.MeasurementYear)

        If String.IsNullOrEmpty(period) Then
            Dim newlogitem As IStatusLogItem = New TreeStatusLogItem(String.Format("{0} Missing Measurement Date", recordvalues(TreeMeasurementIndex.TreeID)), "Record data upload aborted.", StatusLogItemStatusType.Fail)
            treelogentry.AddLogItem(newlogitem)
        ElseIf IsNumeric(period) AndAlso bfacade.GetPeriodsForProject(bfacade.CFIProject.ProjectID).GetPeriodForYear(CInt(period)).PeriodYear > CInt(period) Then
            Dim newlogitem As IStatusLogItem = New TreeStatusLogItem(String.Format("{0} Invalid Measurement Date", recordvalues(TreeMeasurementIndex.TreeID)), "Record data upload aborted.", StatusLogItemStatusType.Fail)
            treelogentry.AddLogItem(newlogitem)
        ElseIf Not IsNumeric(period) Then
            Dim newlogitem As IStatusLogItem = New TreeStatusLogItem(String.Format("{0} Invalid Measurement Date", recordvalues(TreeMeasurementIndex.TreeID)), "Record data upload aborted.", StatusLogItemStatusType.Fail)
            treelogentry.AddLogItem(newlogitem)
        Else
            Dim periodlogentry As TreePeriodsStatusLogCategory = Nothing
            Dim fieldlogentry As TreeFieldsStatusLogCategory = Nothing

            ' The log holds one period category per tree and period; if one already exists for
            ' this tree and period, the line counts as a repeat and is skipped with a failure
            ' entry.
            If Not uploadlog.StatusLogItems.ContainsKey(String.Format("{0}-{1}-Period", treelogentry.ID, period)) Then
                periodlogentry = New TreePeriodsStatusLogCategory(period, treelogentry, uploadlog)
                fieldlogentry = New TreeFieldsStatusLogCategory(periodlogentry, uploadlog)
            Else
                Dim newlogitem As IStatusLogItem = New TreeStatusLogItem(String.Format("Measurement data for {0} period already uploaded.", period), String.Format("Record {0} data upload aborted.", recordvalues(TreeMeasurementIndex.TreeID)), StatusLogItemStatusType.Fail)
                treelogentry.AddLogItem(newlogitem)
                Exit Sub
            End If

            'Saves the tree measurement data for the period.
            Try
                SetUploadTreeData(controller, atree, recordvalues, fieldlogentry)
                fieldlogentry.Name &= "-" & "Field data retrieved."

            Catch ex As Exception
                'If there is an error accessing the tree data then stop the processing of tree data.
                periodlogentry.Name = String.Concat(fieldlogentry.Name, "-Period data upload aborted.")
                ' Unlike the plot path, a tree failure ends only this line, and the file continues
                ' with the next record.
                Exit Sub
            End Try

            'Process storage area to add the data to the database.
            Dim saveload As New TreeSaveStatusLogCategory(periodlogentry, uploadlog)

            'Save the populated tree object
            Try
                atree.Save()
                'If the item has already been saved the save does nothing and no error is returned
                Dim newlogitem As IStatusLogItem = New TreeStatusLogItem("Measurement Period Save", "Period measurements saved to database.", StatusLogItemStatusType.Success)
                saveload.AddLogItem(newlogitem)
                saveload.Name &= "-" & "Period data saved to database."
            Catch ex As Exception
                'If the tree save failed the error is logged. This can occur if the database can not be saved to or there is a validation error.
                Dim newlogitem As IStatusLogItem = New TreeStatusLogItem("Measurement Period Save", ex.Message, StatusLogItemStatusType.Fail)
                saveload.AddLogItem(newlogitem)
                saveload.Name &= "-" & "Period data save aborted."
                periodlogentry.Name = String.Concat(treelogentry.Name, "-Period data upload aborted.")
                Exit Sub
            End Try
        End If
    End Sub

    'Currently this method only adds a regeneration item with pre-existing log information.
    'If for some reason the data file did not contain the original data the measurement would not be uploaded.
    Private Sub ProcessUploadRegenData(ByVal controller As IModuleController, ByVal aregen As IRegen, ByVal recordvalues As String(), ByVal regenlogentry As RegenStatusLogCategory, ByVal uploadlog As StatusLog)
        Dim fieldlogentry As RegenFieldsStatusLogCategory

        ' Species and IDBH must both be present and, once converted with CInt, non-negative. A
        ' non-numeric value makes CInt throw here instead of being logged, and the upload loop
        ' does not catch that exception.
        If String.IsNullOrEmpty(recordvalues(RegenMeasurementIndex.SpeciesCode)) OrElse String.IsNullOrEmpty(recordvalues(RegenMeasurementIndex.IDBH)) Then
            Dim newlogitem As IStatusLogItem = New RegenStatusLogItem(String.Format("{0} Invalid Regen Record", recordvalues(RegenMeasurementIndex.RegenKey)), "Record data upload aborted.", StatusLogItemStatusType.Fail)
            regenlogentry.AddLogItem(newlogitem)
        ElseIf CInt(recordvalues(RegenMeasurementIndex.SpeciesCode)) < 0 OrElse CInt(recordvalues(RegenMeasurementIndex.IDBH)) < 0 Then
            Dim newlogitem As IStatusLogItem = New RegenStatusLogItem(String.Format("{0} Invalid Regen Record", recordvalues(RegenMeasurementIndex.RegenKey)), "Record data upload aborted.", StatusLogItemStatusType.Fail)
            regenlogentry.AddLogItem(newlogitem)
        Else
            fieldlogentry = New RegenFieldsStatusLogCategory(regenlogentry, uploadlog)

            Try
                SetUploadRegenData(controller, aregen, recordvalues, fieldlogentry)
                fieldlogentry.Name &= "-" & "Field data retrieved."
            Catch ex As Exception
                'If there is an error accessing the regen data then stop the processing of regen data.
                regenlogentry.Name = String.Concat(fieldlogentry.Name, "-Regen data upload aborted.")
                ' As with trees, a field failure ends only this regeneration line, and the file
                ' continues.
                Exit Sub
            End Try

            'Process storage area to add the data to the database.
            Dim saveload As New RegenSaveStatusLogCategory(regenlogentry, uploadlog)

            'Save the populated regen object
            Try
                aregen.Save()
                'If the item has already been saved the save does nothing and no error is returned
                Dim newlogitem As IStatusLogItem = New RegenStatusLogItem("Regen Measurement Save", "Regen measurements saved to database.", StatusLogItemStatusType.Success)
                saveload.AddLogItem(newlogitem)
                saveload.Name &= "-" & "Regen data saved to database."
            Catch ex As Exception
                'If the regen save failed the error is logged. This can occur if the database can not be saved to or there is a validation error.
                Dim newlogitem As IStatusLogItem = New RegenStatusLogItem("Regen Measurement Save", ex.Message, StatusLogItemStatusType.Fail)
                saveload.AddLogItem(newlogitem)
                saveload.Name &= "-" & "Regen data save aborted."
                regenlogentry.Name = String.Concat(fieldlogentry.Name, "-Regen data upload aborted.")
                Exit Sub
            End Try
        End If
    End Sub

    'Attempts to access measurement variables from plot data. Accessing data variables for measurements outside of the last year does not work at this point.
    Private Sub SetUploadPlotData(ByVal controller As IModuleController, ByVal aplot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal plotdata() As String, ByVal measurementdata() As String, ByVal fieldlogentry As PlotFieldsStatusLogCategory)
        ' Copies the header and plot measurement lines onto the plot object in two passes over the
        ' fielder query: first record type 0 against the header line, then record type 1 against
        ' the measurement line. In both passes the n-th row read maps to position n of its line,
        ' counting from 1. Blank numeric fields become MinValue markers, and each row with a
        ' TableID adds one entry to the field log.
        Dim plotheaderdatatable As Integer, plotmeasureddatatable As Integer

        Dim bfacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        ' All values are stored under the period whose year contains the header's measurement
        ' date; a date that CDate cannot parse throws here, before any field is set.
        Dim measurementperiod As Integer = bfacade.MeasurementPeriods.GetPeriodForYear(CDate(plotdata(PlotHeaderIndex.MeasurementDate)).Year).PeriodYear

        Using cn As New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
            cn.Open()
            Using updatecmd As OleDbCommand = cn.CreateCommand
                updatecmd.CommandType = CommandType.Text
                'Where Clause constants created in declarations beginning of module
                updatecmd.CommandText = SQLStatement.Replace("<<RecordType>>", CInt(Quarara.Valsavik.UI.FDRDataProvider.RecordType.PlotHeader))

                ' No row is skipped in this pass, so the first header row maps to position 1, the
                ' plot ID.
                Dim datafieldloc As Integer = 0

                Using datardr As OleDbDataReader = updatecmd.ExecuteReader
                    While datardr.Read
                        datafieldloc += 1
                        plotheaderdatatable = 0
                        If Not datardr.IsDBNull(datardr.GetOrdinal(DATA_TABLE_FIELD)) Then
                            plotheaderdatatable = datardr.GetInt32(datardr.GetOrdinal(DATA_TABLE_FIELD))
                        End If

                        ' Marker brackets are removed from the header value in place; the array is
                        ' the header kept by ProcessUploadDataFile, so the stripped text persists
                        ' there.
                        If Not String.IsNullOrEmpty(plotdata(datafieldloc)) Then
                            plotdata(datafieldloc) = Replace(plotdata(datafieldloc), ">", "")
                            plotdata(datafieldloc) = Replace(plotdata(datafieldloc), "<", "")
                        End If

                        ' TableID 2 or 3 stores into the period's measurement dictionary, and 1
                        ' handles only PlotNumber; other header rows are read but not stored.
                        If plotheaderdatatable = 2 OrElse plotheaderdatatable = 3 Then
                            'Measurement Period Fields. Field must be in Plot or Plot Fuels.
                            Dim fieldname As String = datardr.GetString(datardr.GetOrdinal(FIELD_NAME_FIELD))
                            If fieldname.Equals("MeasurementDate") Then
                                'The date in the file may have the wrong format so this is a way to address this requirement.
                                Dim measdate As Date = CType(plotdata(datafieldloc), Date)
                                ' The date is parsed and stored through Date.ToString, so it is
                                ' saved in the current culture's general format, whatever form the
                                ' file used.
                                aplot.Measurements(measurementperiod)(fieldname) = measdate.ToString
                            Else
                                aplot.Measurements(measurementperiod)(fieldname) = plotdata(datafieldloc)
                            End If

                        ElseIf plotheaderdatatable = 1 Then
                            'Plot data fields. This section deals with non measurement fields.
                            Dim fieldname As String = datardr.GetString(datardr.GetOrdinal(FIELD_NAME_FIELD))

                            'Table field value cast to data type
                            Select Case fieldname
                                Case "PlotNumber"
                                    If String.IsNullOrEmpty(plotdata(datafieldloc)) Then
                                        aplot.PlotNumber = Integer.MinValue
                                    Else
                                        aplot.PlotNumber = CInt(plotdata(datafieldloc))
                                    End If
                            End Select
                        End If
                    End While
                End Using
            End Using

            ' Second pass over the same open connection, this time for the plot measurement
            ' fields.
            Using updatecmd As OleDbCommand = cn.CreateCommand
                updatecmd.CommandType = CommandType.Text

                'Where Clause constants created in declarations beginning of module
                updatecmd.CommandText = SQLStatement.Replace("<<RecordType>>", CInt(Quarara.Valsavik.UI.FDRDataProvider.RecordType.PlotMeasurement))

                ' Position again counts from 1, which in the downloaded line is the measurement ID
                ' written in place of the first row's value.
                Dim datafieldloc As Integer = 0
                Using datardr As OleDbDataReader = updatecmd.ExecuteReader
                    While datardr.Read
                        datafieldloc += 1
                        Dim fieldname As String = String.Empty
                        Dim logmessage As String = String.Empty
                        Dim itemlabel As String = String.Empty
                        ' The entry starts with an empty label and message and Success status;
                        ' Name is filled from DataLabel when TableID is present, and the Finally
                        ' sets its text.
                        Dim logentry As IStatusLogItem = New PlotStatusLogItem(itemlabel, logmessage, StatusLogItemStatusType.Success)

                        plotmeasureddatatable = 0
                        If Not datardr.IsDBNull(datardr.GetOrdinal(DATA_TABLE_FIELD)) Then
                            plotmeasureddatatable = datardr.GetInt32(datardr.GetOrdinal(DATA_TABLE_FIELD))
                            fieldname = datardr.GetString(datardr.GetOrdinal(FIELD_NAME_FIELD))
                            itemlabel = datardr.GetString(datardr.GetOrdinal(DATA_LABEL_FIELD))
                            logentry.Name = itemlabel
                        End If

                        Try
                            ' Table 2 or 3 values are stored as text with no conversion. Indexing
                            ' measurementdata throws IndexOutOfRangeException when the line has
                            ' fewer fields than the query has rows, and the first Catch reports
                            ' that position.
                            If plotmeasureddatatable = 2 OrElse plotmeasureddatatable = 3 Then
                                'Measurement Period Fields. Supports only text and numeric fields. Does not handle unbounded fields.
                                aplot.Measurements(measurementperiod)(fieldname) = measurementdata(datafieldloc)
                            ElseIf plotmeasureddatatable = 1 Then
                                'Plot data fields. 
                                Select Case fieldname
                                    ' Each Short field maps blank text to Short.MinValue and
                                    ' otherwise converts with CShort, so 35 becomes 35, while
                                    ' 40000 overflows and is reported as an error at that
                                    ' position.
                                    Case "Aspect"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.Aspect = Short.MinValue
                                        Else
                                            aplot.Aspect = CShort(measurementdata(datafieldloc))
                                        End If
                                    Case "Compartment"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.Compartment = Short.MinValue
                                        Else
                                            aplot.Compartment = CShort(measurementdata(datafieldloc))
                                        End If
                                    Case "CountyCode"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.CountyCode = Short.MinValue
                                        Else
                                            aplot.CountyCode = CShort(measurementdata(datafieldloc))
                                        End If
                                    Case "Elevation"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.Elevation = Short.MinValue
                                        Else
                                            aplot.Elevation = CShort(measurementdata(datafieldloc))
                                        End If
                                    Case "HabitatType"
                                        ' HabitatType is copied as text, and a blank stays blank
                                        ' rather than taking a MinValue marker.
                                        aplot.HabitatType = measurementdata(datafieldloc)
                                    Case "Landform"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.Landform = Short.MinValue
                                        Else
                                            aplot.Landform = CShort(measurementdata(datafieldloc))
                                        End If
                                    Case "ManagementUnit"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.ManagementUnit = Short.MinValue
                                        Else
                                            aplot.ManagementUnit = CShort(measurementdata(datafieldloc))
                                        End If
                                    Case "PlotTypeID"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.PlotTypeID = Short.MinValue
                                        Else
                                            aplot.PlotTypeID = CShort(measurementdata(datafieldloc))
                                        End If
                                    Case "QuadSheet"
                                        'No QuadSheet value is stored in the data file
                                    Case "SlopePercent"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.SlopePercent = Short.MinValue
                                        Else
                                            aplot.SlopePercent = CShort(measurementdata(datafieldloc))
                                        End If
                                    Case "SlopePosition"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.SlopePosition = Short.MinValue
                                        Else
                                            aplot.SlopePosition = CShort(measurementdata(datafieldloc))
                                        End If
                                    Case "SoilCode"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.SoilCode = Short.MinValue
                                        Else
                                            aplot.SoilCode = CShort(measurementdata(datafieldloc))
                                        End If
                                    Case "StateCode"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.StateCode = Short.MinValue
                                        Else
                                            aplot.StateCode = CShort(measurementdata(datafieldloc))
                                        End If
                                    ' The UTM coordinates use Integer, so blanks become
                                    ' Integer.MinValue and values up to 2147483647 fit.
                                    Case "UTMEastingCoordinate"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.UTMEastingCoordinate = Integer.MinValue
                                        Else
                                            aplot.UTMEastingCoordinate = CInt(measurementdata(datafieldloc))
                                        End If
                                    Case "UTMNorthingCoordinate"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.UTMNorthingCoordinate = Integer.MinValue
                                        Else
                                            aplot.UTMNorthingCoordinate = CInt(measurementdata(datafieldloc))
                                        End If
                                    Case "UTMZone"
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.UTMZone = Short.MinValue
                                        Else
                                            aplot.UTMZone = CShort(measurementdata(datafieldloc))
                                        End If
                                    Case "PerAcreExpansion"
                                        'In general the per acre expansion will be null, but in working sin files null is not allowed
                                        If String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                            aplot.PerAcreExpansion = Short.MinValue
                                        Else
                                            aplot.PerAcreExpansion = CShort(measurementdata(datafieldloc))
                                        End If

                                End Select
                            End If

                            ' The log shows the raw value, or [EMPTY] for a blank field.
                            If Not String.IsNullOrEmpty(measurementdata(datafieldloc)) Then
                                logmessage = measurementdata(datafieldloc)
                            Else
                                logmessage = "[EMPTY]"
                            End If
                        Catch ex As System.IndexOutOfRangeException
                            ' A line shorter than the query stops the upload of this plot, and the
                            ' message names the first missing position.
                            logmessage = String.Format("No measurement data at position {0} in data file.", datafieldloc)
                            logentry.LogText = logmessage
                            logentry.Status = StatusLogItemStatusType.Fail
                            Throw New FDRDataProviderException(logmessage, ex)
                        Catch ex As Exception
                            logmessage = String.Format("Error processing data file at position {0}.", datafieldloc)
                            logentry.Status = StatusLogItemStatusType.Fail
                            Throw New FDRDataProviderException(logmessage, ex)
                        Finally
                            ' Rows with a null table ID are not logged.
                            If plotmeasureddatatable <> 0 Then
                                logentry.LogText = logmessage
                                fieldlogentry.AddLogItem(logentry)
                            End If
                        End Try
                    End While
                End Using
            End Using
        End Using
    End Sub
    'Attempts to access measurement variables from tree data.
    Private Sub SetUploadTreeData(ByVal controller As IModuleController, ByVal atree As Quarara.Business.Valsavik.Inventory.ITree, ByVal measurementdata As String(), ByVal fieldlogentry As TreeFieldsStatusLogCategory)
        ' Applies one tree line to the tree for the period found from its MeasurementYear field.
        ' Query rows map to line positions from 1. TableID 10 or 11 values go into that period's
        ' measurement dictionary as text. TableID 8 sets SpeciesCode or TreeNumber only when the
        ' period is the current one, so older lines cannot change those tree values.
        Dim treemeasureddatatable As Integer
        Dim bfacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        Dim measurementperiod As Integer = 0

        ' The caller has already checked that MeasurementYear is numeric.
        measurementperiod = bfacade.MeasurementPeriods.GetPeriodForYear(CInt(measurementdata(TreeMeasurementIndex.MeasurementYear))).PeriodYear
        Using cn As New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
            cn.Open()
            Using updatecmd As OleDbCommand = cn.CreateCommand
                updatecmd.CommandType = CommandType.Text
                'Where Clause constants created in declarations beginning of module
                updatecmd.CommandText = SQLStatement.Replace("<<RecordType>>", CInt(Quarara.Valsavik.UI.FDRDataProvider.RecordType.Tree))

                Dim treedatafieldloc As Integer = 0
                Using datardr As OleDbDataReader = updatecmd.ExecuteReader
                    While datardr.Read
                        treedatafieldloc += 1
                        Dim fieldname As String = String.Empty
                        Dim logmessage As String = String.Empty
                        Dim itemlabel As String = String.Empty
                        Dim logentry As IStatusLogItem = New TreeStatusLogItem(itemlabel, logmessage, StatusLogItemStatusType.Success)

                        treemeasureddatatable = 0
                        If Not datardr.IsDBNull(datardr.GetOrdinal(DATA_TABLE_FIELD)) Then
                            treemeasureddatatable = datardr.GetInt32(datardr.GetOrdinal(DATA_TABLE_FIELD))
                            fieldname = datardr.GetString(datardr.GetOrdinal(FIELD_NAME_FIELD))
                            itemlabel = datardr.GetString(datardr.GetOrdinal(DATA_LABEL_FIELD))
                            logentry.Name = itemlabel
                        End If

                        'Removes the marker characters from the value.
                        If Not String.IsNullOrEmpty(measurementdata(treedatafieldloc)) Then
                            ' Stripping happens before the Try, so a line shorter than the query
                            ' fails here with a plain IndexOutOfRangeException, which
                            ' ProcessUploadTreeData logs as an aborted period.
                            measurementdata(treedatafieldloc) = Replace(measurementdata(treedatafieldloc), ">", "")
                            measurementdata(treedatafieldloc) = Replace(measurementdata(treedatafieldloc), "<", "")
                        End If

                        Try
                            'Sets measurement values
                            If treemeasureddatatable = 10 OrElse treemeasureddatatable = 11 Then
                                'Measurement Period Fields
                                atree.Measurements(measurementperiod)(fieldname) = measurementdata(treedatafieldloc)

                            ElseIf treemeasureddatatable = 8 Then
                                'Tree data fields
                                If measurementperiod = bfacade.MeasurementPeriods.CurrentMeasurementPeriod.PeriodYear Then
                                    'Static fields within the data table reference a field of the SQL Query that is cast as tree(Table field). The name of the field within the table should correspond to an inventory field which is accesible via currentTree(Table field name).
                                    'Table field value cast to data type
                                    Select Case fieldname
                                        Case "SpeciesCode"
                                            If String.IsNullOrEmpty(measurementdata(treedatafieldloc)) Then
                                                atree.SpeciesCode = Short.MinValue
                                            Else
                                                atree.SpeciesCode = CShort(measurementdata(treedatafieldloc))
                                            End If
                                        Case "TreeNumber"
                                            If String.IsNullOrEmpty(measurementdata(treedatafieldloc)) Then
                                                atree.TreeNumber = Short.MinValue
                                            Else
                                                atree.TreeNumber = CShort(measurementdata(treedatafieldloc))
                                            End If
                                    End Select
                                End If
                            End If

                            ' The logged message is the cleaned value, or [EMPTY] for a blank.
                            If Not String.IsNullOrEmpty(measurementdata(treedatafieldloc)) Then
                                logmessage = measurementdata(treedatafieldloc)
                            Else
                                logmessage = "[EMPTY]"
                            End If
                        Catch ex As System.IndexOutOfRangeException
                            logmessage = String.Format("No measurement data for at position {0} in data file.", treedatafieldloc)
                            logentry.LogText = logmessage
                            logentry.Status = StatusLogItemStatusType.Fail
                            Throw New FDRDataProviderException(logmessage, ex)
                        Catch ex As Exception
                            logmessage = String.Format("Error processing data file at position {0}.", treedatafieldloc)
                            logentry.Status = StatusLogItemStatusType.Fail
                            Throw New FDRDataProviderException(logmessage, ex)
                        Finally
                            ' Rows whose TableID is null are never logged, though their field is
                            ' still cleaned of markers.
                            If treemeasureddatatable <> 0 Then
                                logentry.LogText = logmessage
                                fieldlogentry.AddLogItem(logentry)
                            End If
                        End Try
                    End While
                End Using
            End Using
        End Using
    End Sub
    'Attempts to access measurement variables from regeneration data.
    Private Sub SetUploadRegenData(ByVal controller As IModuleController, ByVal aregenitem As Quarara.Business.Valsavik.Inventory.IRegen, ByVal measurementdata As String(), ByVal fieldlogentry As RegenFieldsStatusLogCategory)
        ' Applies one regeneration line to LogElements. Query rows map to line positions from 1,
        ' and only TableID 6 or 7 values are stored, as text. Other rows that have a TableID are
        ' logged but not stored.
        Dim regenmeasureddatatable As Integer
        Dim bfacade As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
        Dim measurementperiod As Integer = 0

        measurementperiod = bfacade.MeasurementPeriods.GetPeriodForYear(CInt(measurementdata(RegenMeasurementIndex.SpeciesCode))).PeriodYear
        Using cn As New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
            cn.Open()
            Using updatecmd As OleDbCommand = cn.CreateCommand
                updatecmd.CommandType = CommandType.Text
                'Where Clause constants created in declarations beginning of module
                updatecmd.CommandText = SQLStatement.Replace("<<RecordType>>", CInt(Quarara.Valsavik.UI.FDRDataProvider.RecordType.Regen))

                Dim regendatafieldloc As Integer = 0

                Using datardr As OleDbDataReader = updatecmd.ExecuteReader
                    While datardr.Read
                        regendatafieldloc += 1
                        Dim fieldname As String = String.Empty
                        Dim logmessage As String = String.Empty
                        Dim itemlabel As String = String.Empty
                        Dim logentry As IStatusLogItem = New RegenStatusLogItem(itemlabel, logmessage, StatusLogItemStatusType.Success)

                        regenmeasureddatatable = 0
                        If Not datardr.IsDBNull(datardr.GetOrdinal(DATA_TABLE_FIELD)) Then
                            regenmeasureddatatable = datardr.GetInt32(datardr.GetOrdinal(DATA_TABLE_FIELD))
                            fieldname = datardr.GetString(datardr.GetOrdinal(FIELD_NAME_FIELD))
                            itemlabel = datardr.GetString(datardr.GetOrdinal(DATA_LABEL_FIELD))
                            logentry.Name = itemlabel
                        End If

                        'Removes the marker characters from the value.
                        Console.WriteLine("Before " & measurementdata(regendatafieldloc))
                        If Not String.IsNullOrEmpty(measurementdata(regendatafieldloc)) Then
                            measurementdata(regendatafieldloc) = Replace(measurementdata(regendatafieldloc), ">", "")
                            measurementdata(regendatafieldloc) = Replace(measurementdata(regendatafieldloc), "<", "")
                        End If

                        Try
                            'Sets measurement values
                            If regenmeasureddatatable = 6 OrElse regenmeasureddatatable = 7 Then
                                'Measurement Period Fields
                                aregenitem.LogElements(fieldname) = measurementdata(regendatafieldloc)
                            End If

                            If Not String.IsNullOrEmpty(measurementdata(regendatafieldloc)) Then
                                logmessage = measurementdata(regendatafieldloc)
                            Else
                                ' Blank fields are logged with this fixed text in place of a
                                ' value.
                                logmessage = "[EMPTY] retrieved."
                            End If
                        Catch ex As System.IndexOutOfRangeException
                            logmessage = String.Format("No measurement data for at position {0} in data file.", regendatafieldloc)
                            logentry.LogText = logmessage
                            logentry.Status = StatusLogItemStatusType.Fail
                            Throw New FDRDataProviderException(logmessage, ex)
                        Catch ex As Exception
                            logmessage = String.Format("Error processing data file at position {0}.", regendatafieldloc)
                            logentry.Status = StatusLogItemStatusType.Fail
                            Throw New FDRDataProviderException(logmessage, ex)
                        Finally
                            If regenmeasureddatatable <> 0 Then
                                logentry.LogText = logmessage
                                fieldlogentry.AddLogItem(logentry)
                            End If
                        End Try
                    End While
                End Using
            End Using
        End Using
    End Sub
#End Region

#Region "Data Presence Check Methods"
    ''' <summary>
    ''' Writes the field code list, which asks for a save location, and then the validation rules
    ''' file, which always goes to the database directory; cancelling the save dialog skips only the
    ''' code list.
    ''' </summary>
    Public Sub FDRParameterFiles(ByVal controller As IModuleController)
        FDRCodeList(controller)
        FDRValidationFile(controller)
    End Sub
    ''' <summary>
    ''' Writes an 80-column fixed-width listing of every fielder column, ordered by record type and
    ''' DataOrder, with one header line per field and, for coded fields, one line per code shown in
    ''' the recorder. A few known field names are checked against their expected DataLabel first;
    ''' the first mismatch shows a message and stops, leaving the lines written so far in the file.
    ''' </summary>
    Private Sub FDRCodeList(ByVal controller As IModuleController)
        Dim reportlnprintstring As String
        Dim file As String
        Dim reportfile As StreamWriter
        ' Starts as x so the first row always writes a header line; after that a header line is
        ' written each time the field name differs from the previous row's.
        Dim prevheader As String = "x"
        Dim fieldname As String
        Dim datalabel As String = ""
        Dim labelerror As Boolean = False
        Dim datalabelexpected As String = ""

        'Get the output directory locaiton
        Dim dlgsave As New SaveFileDialog
        dlgsave.InitialDirectory = CType(controller, VALSAVIKController).DBDirectory
        dlgsave.FileName = "FieldCodes.txt"
        If dlgsave.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        file = dlgsave.FileName
        ' Creates or overwrites the chosen file; it is closed on both the normal exit and the
        ' label-mismatch exit.
        reportfile = New StreamWriter(file)


        Using cn As New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
            cn.Open()
            Using cmd As OleDbCommand = cn.CreateCommand
                cmd.CommandType = CommandType.Text

                ' Coded fields (DataType 2) come back once per code with ShowInFDR set, and other
                ' fields come back regardless of codes. A coded field with no shown codes is
                ' excluded by the WHERE clause, and the LEFT JOIN keeps non-coded fields that have
                ' no code rows at all.
                cmd.CommandText = "SELECT CFIFielderColumns.RecordType, " & _
                                  "       CFIFielderColumns.DataOrder, " & _
                                  "       AppColumns.ColumnName, " & _
                                  "       CFIFielderColumns.DataLabel, " & _
                                  "       CFIFielderColumns.DataType, " & _
                                  "       CFIFielderColumns.DataLock, " & _
                                  "       AppColumnCodes.Code, " & _
                                  "       AppColumnCodes.CodeLabel, " & _
                                  "       AppColumnCodes.ShowInFDR " & _
                                  "FROM (AppColumns " & _
                                  "RIGHT JOIN CFIFielderColumns ON AppColumns.ID = CFIFielderColumns.ColumnID) " & _
                                  "LEFT JOIN AppColumnCodes ON CFIFielderColumns.ColumnID = AppColumnCodes.ColumnID " & _
                                  "WHERE (CFIFielderColumns.DataType = 2 AND AppColumnCodes.ShowInFDR = True) OR CFIFielderColumns.DataType <> 2 " & _
                                  "ORDER BY CFIFielderColumns.RecordType, " & _
                                  "CFIFielderColumns.DataOrder, " & _
                                  "AppColumnCodes.CodeLabel;"

                'Write the field code list
                Using datardr As OleDbDataReader = cmd.ExecuteReader
                    While datardr.Read()
                        ' Each line starts as 80 spaces, and fields are dropped into fixed columns
                        ' with the Mid statement, which never lengthens the string and copies at
                        ' most the given length.
                        reportlnprintstring = Space(80)
                        ' The name used for the header comparison and the label test falls back to
                        ' DataLabel, then to NoDBField, when ColumnName is null.
                        If Not datardr.IsDBNull(datardr.GetOrdinal(FIELD_NAME_FIELD)) Then
                            fieldname = datardr.GetString(datardr.GetOrdinal(FIELD_NAME_FIELD))
                        Else
                            If Not datardr.IsDBNull(datardr.GetOrdinal(DATA_LABEL_FIELD)) Then
                                fieldname = datardr.GetString(datardr.GetOrdinal(DATA_LABEL_FIELD))
                            Else
                                fieldname = "NoDBField"
                            End If
                        End If

                        If Not datardr.IsDBNull(datardr.GetOrdinal(DATA_LABEL_FIELD)) Then
                            datalabel = datardr.GetString(datardr.GetOrdinal(DATA_LABEL_FIELD))
                        Else
                            datalabel = "NoDBField"
                        End If

                        'Check the data label expected for the current field name.  QA/QC check!
                        labelerror = False
                        ' Eleven known field names each require a specific DataLabel, compared
                        ' after upper-casing the label; names not listed pass without a check.
                        Select Case fieldname
                            Case "MeasurementDate"
                                datalabelexpected = "MEASDATE"
                                If UCase(datalabel) <> datalabelexpected Then labelerror = True
                            Case "PlotNumber"
                                datalabelexpected = "PLOT"
                                If UCase(datalabel) <> datalabelexpected Then labelerror = True
                            Case "TreeID"
                                datalabelexpected = "GUID"
                                If UCase(datalabel) <> datalabelexpected Then labelerror = True
                            Case "TreePeriod"
                                datalabelexpected = "MEAS"
                                If UCase(datalabel) <> datalabelexpected Then labelerror = True
                            Case "TreeNumber"
                                datalabelexpected = "TREE"
                                If UCase(datalabel) <> datalabelexpected Then labelerror = True
                            Case "TreeDBH"
                                datalabelexpected = "DBH"
                                If UCase(datalabel) <> datalabelexpected Then labelerror = True
                            Case "TreeHeight"
                                datalabelexpected = "HGHT"
                                If UCase(datalabel) <> datalabelexpected Then labelerror = True
                            Case "TreeTaperDiameter"
                                datalabelexpected = "TAPER"
                                If UCase(datalabel) <> datalabelexpected Then labelerror = True
                            Case "TreeClass"
                                datalabelexpected = "CLASS"
                                If UCase(datalabel) <> datalabelexpected Then labelerror = True
                            Case "TreeStatus"
                                datalabelexpected = "STATUS"
                                If UCase(datalabel) <> datalabelexpected Then labelerror = True
                            Case "TreeHistory"
                                datalabelexpected = "HISTORY"
                                If UCase(datalabel) <> datalabelexpected Then labelerror = True
                        End Select

                        If labelerror Then
                            MsgBox("Invalid Data Label for Field: " & fieldname & " Label: " & datalabel & " Expected: " & datalabelexpected & ". Unload Stopped")
                            reportfile.Close()
                            Exit Sub
                        Else
                            If fieldname <> prevheader Then
                                If Not datardr.IsDBNull(datardr.GetOrdinal(RECORD_TYPE_FIELD)) Then
                                    ' Column layout: record type at 1, order at 7 to 8, code at 11
                                    ' to 15, a dash at 17, description from 19, data label at 52
                                    ' to 59, data type at 65 and lock at 69. The description may
                                    ' fill 34 characters, ending at column 52, and the label
                                    ' written afterwards overwrites that column.
                                    Mid(reportlnprintstring, 1, 1) = String.Format("{0,1:n0}", datardr.GetValue(datardr.GetOrdinal(RECORD_TYPE_FIELD)))
                                End If

                                If Not datardr.IsDBNull(datardr.GetOrdinal(FIELDER_ORDER_FIELD)) Then
                                    Mid(reportlnprintstring, 7, 2) = String.Format("{0,2:n0}", datardr.GetValue(datardr.GetOrdinal(FIELDER_ORDER_FIELD)))
                                End If

                                ' On a field's header line the code column holds -1 and the
                                ' description holds placeholder text; real codes appear only on
                                ' the code lines below.
                                Mid(reportlnprintstring, 11, 5) = "-1"
                                Mid(reportlnprintstring, 17, 1) = "-"
                                Mid(reportlnprintstring, 19, 34) = "< Replace Me >"
                                If Not datardr.IsDBNull(datardr.GetOrdinal(DATA_LABEL_FIELD)) Then
                                    Mid(reportlnprintstring, 52, 8) = datardr.GetString(datardr.GetOrdinal(DATA_LABEL_FIELD))
                                End If

                                If Not datardr.IsDBNull(datardr.GetOrdinal("DataType")) Then
                                    Mid(reportlnprintstring, 65, 1) = String.Format("{0,1:n0}", datardr.GetValue(datardr.GetOrdinal("DataType")))
                                End If

                                If Not datardr.IsDBNull(datardr.GetOrdinal("DataLock")) Then
                                    Mid(reportlnprintstring, 69, 1) = String.Format("{0,1:n0}", datardr.GetValue(datardr.GetOrdinal("DataLock")))
                                End If

                                reportfile.WriteLine(reportlnprintstring)
                                prevheader = fieldname
                            End If

                            If Not datardr.IsDBNull(datardr.GetOrdinal("DataType")) Then
                                If datardr.GetInt16(datardr.GetOrdinal("DataType")) = 2 Then  'This check only looks at fields with multiple codes.
                                    reportlnprintstring = Space(80)

                                    If Not datardr.IsDBNull(datardr.GetOrdinal(RECORD_TYPE_FIELD)) Then
                                        Mid(reportlnprintstring, 1, 1) = String.Format("{0,1:n0}", datardr.GetValue(datardr.GetOrdinal(RECORD_TYPE_FIELD)))
                                    End If

                                    If Not datardr.IsDBNull(datardr.GetOrdinal(FIELDER_ORDER_FIELD)) Then
                                        Mid(reportlnprintstring, 7, 2) = String.Format("{0,2:n0}", datardr.GetValue(datardr.GetOrdinal(FIELDER_ORDER_FIELD)))
                                    End If

                                    If Not datardr.IsDBNull(datardr.GetOrdinal("Code")) Then
                                        Mid(reportlnprintstring, 11, 5) = datardr.GetString(datardr.GetOrdinal("Code"))
                                    End If

                                    Mid(reportlnprintstring, 17, 1) = "-"

                                    If Not datardr.IsDBNull(datardr.GetOrdinal("CodeLabel")) Then
                                        ' The description is the code, a spaced dash and the code
                                        ' label, cut to 34 characters by Mid; code 3 with label
                                        ' Dead reads 3 - Dead.
                                        Mid(reportlnprintstring, 19, 34) = datardr.GetString(datardr.GetOrdinal("Code")) & " - " & datardr.GetString(datardr.GetOrdinal("CodeLabel"))
                                    End If


                                    If Not datardr.IsDBNull(datardr.GetOrdinal(DATA_LABEL_FIELD)) Then
                                        Mid(reportlnprintstring, 52, 8) = datardr.GetString(datardr.GetOrdinal(DATA_LABEL_FIELD))
                                    End If

                                    If Not datardr.IsDBNull(datardr.GetOrdinal("DataType")) Then
                                        Mid(reportlnprintstring, 65, 1) = String.Format("{0,1:n0}", datardr.GetValue(datardr.GetOrdinal("DataType")))
                                    End If

                                    If Not datardr.IsDBNull(datardr.GetOrdinal("DataLock")) Then
                                        Mid(reportlnprintstring, 69, 1) = String.Format("{0,1:n0}", datardr.GetValue(datardr.GetOrdinal("DataLock")))
                                    End If

                                    reportfile.WriteLine(reportlnprintstring)
                                End If
                            End If
                        End If
                    End While
                End Using
            End Using
        End Using

        ' Reached only when every label check passed; the listing is complete once the file is
        ' closed.
        reportfile.Close()
    End Sub
    ''' <summary>
    ''' Serialises the business facade's validation list to ValidationRules.xml in the database
    ''' directory as indented UTF-8 XML, replacing any existing file with that name.
    ''' </summary>
    Private Sub FDRValidationFile(ByVal controller As IModuleController)
        Dim xdocument As New XmlDocument
        Dim xdoc As XmlNode = Nothing
        ' The writer creates the file as soon as it is constructed, outside the Try, so a failure
        ' to open the path is raised to the caller rather than shown in the message box.
        Dim xtw As New XmlTextWriter(String.Format("{0}\{1}", CType(controller, VALSAVIKController).DBDirectory, "ValidationRules.xml"), System.Text.Encoding.UTF8)
        Dim valrulecollection As IValidationCollection = CType(controller, VALSAVIKController).BusinessFacade.ValidationList
        xtw.Formatting = Formatting.Indented

        xdoc = xdocument.CreateNode(Xml.XmlNodeType.Element, String.Empty, "ValidationRules", String.Empty)

        Try
            xtw.WriteStartDocument()
            ' The list's own XML node is copied through its navigator; False means default
            ' attributes are not written.
            xtw.WriteNode(valrulecollection.ToXMLNode(xdocument, "", "").CreateNavigator, False)
            xtw.WriteEndDocument()
        Catch ex As Exception
            MsgBox("Writing the validation rules file encountered the following: " & ex.Message)
        Finally
            ' Errors while writing are reported to the user, and the writer is closed in every case, so
            ' the file can be left partly written.
            xtw.Close()
        End Try
    End Sub
#End Region
End Module
