' Stores one analysis run's settings through OleDb stored procedures: title, DBH class limits,
' report and volume options, and which plots to use. Property setters and the owned specification
' list raise change events and feed the dirty flag, and Save reads the new, dirty and deleted
' flags to choose insert, update or delete. Evaluate carries out the run. It selects and filters
' plots, writes the plot list and a parameter file into a folder named after the title, and can
' build FVS grouping rows. It then launches each project generator and collects the .PRT output
' files. Instances come only from NewAnalysisRun or GetAnalysisRun.
Imports System.ComponentModel
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Validation.Core
Imports System.IO

Namespace Analysis
Public Class AnalysisRun
    Implements IAnalysisRun

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Compared against the upper-cased file extension, so files ending in .prt or .Prt are also
    ''' collected.
    ''' </summary>
    Private Const PRINT_FILE_EXTENSION As String = ".PRT"

    'Backing fields for properties 
    Private _Controller As LibraryController = Nothing
    Private _RunID As Guid = Guid.Empty
    Private _ProjectID As Guid = Guid.Empty
    Private _Title As String = String.Empty
    Private _Description As String = String.Empty
    Private _MeasurementYear As Integer = 0
    Private _VolumeOption As Short = 0
    ''' <summary>
    ''' The five DBH limits below are written zero-padded into the parameter file, so the defaults
    ''' give "001 005 009 021 041" ahead of the fixed trailing 002.
    ''' </summary>
    Private _SeedlingMaxDBH As Short = 1
    Private _SaplingMaxDBH As Short = 5
    Private _PoleTimberMaxDBH As Short = 9
    Private _SmallSawMaxDBH As Short = 21
    Private _LargeSawMaxDBH As Short = 41
    ''' <summary>
    ''' The parameter file labels this value as 1 for a summary report and 2 for a by-species
    ''' report, so new runs default to by species.
    ''' </summary>
    Private _ReportOptions As Integer = 2
    ''' <summary>
    ''' A new run's first footnote starts as the creation timestamp text; Fetch overwrites it when
    ''' the stored value is not null.
    ''' </summary>
    Private _FootNoteOne As String = Now.ToString
    Private _FootNoteTwo As String = String.Empty
    Private _PlotSelectionBasis As Short = 0
    Private _PlotList As String = String.Empty

    ''' <summary>
    ''' Replaced as a whole by Evaluate and Fetch rather than edited in place.
    ''' </summary>
    Private RunPrintFileList As New List(Of String)

    ''' <summary>
    ''' Declared WithEvents so that ListChanged on whichever collection is currently assigned
    ''' reaches the handler at the end of the class; assigning a new collection moves the
    ''' subscription to it.
    ''' </summary>
    Private WithEvents _AnalysisRunSpecificationsCollection As AnalysisRunSpecifications = Nothing

    Private _CreatedDate As DateTime = Today
    Private _UpdDate As DateTime = Today
    Private _UpdUser As String = "N/A"
    Private _isDeleted As Boolean = False
    Private _isDirty As Boolean = False
    ''' <summary>
    ''' Stays True for objects from the new-run constructor; Fetch and Save clear it.
    ''' </summary>
    Private _isNew As Boolean = True
    Private _ErrorChecks As IErrorCheckRules

#Region "Property Declarations"

    Public ReadOnly Property RunID() As Guid Implements IAnalysisRun.RunID
        Get
            Return _RunID
        End Get
    End Property

    Public ReadOnly Property ProjectID() As Guid Implements IAnalysisRun.ProjectID
        Get
            Return _ProjectID
        End Get
    End Property

    Public Property Title() As String Implements IAnalysisRun.Title
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            ' Setters raise a notification only when the value actually changes, so assigning the
            ' same value leaves the run clean.
            If Not _Title.Equals(value) Then
                _Title = value
                OnPropertyChanged("Title")
            End If
        End Set
    End Property

    Public Property Description() As String Implements IAnalysisRun.Description
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as an empty string, so later Equals calls on the field always have
            ' an instance to call on; FootNoteOne, FootNoteTwo and PlotList do the same.
            If IsNothing(value) Then value = String.Empty
            If Not _Description.Equals(value) Then
                _Description = value
                OnPropertyChanged("Description")
            End If
        End Set
    End Property

    Public Property MeasurementYear() As Integer Implements IAnalysisRun.MeasurementYear
        Get
            Return _MeasurementYear
        End Get
        Set(ByVal value As Integer)
            If Not _MeasurementYear.Equals(value) Then
                _MeasurementYear = value
                OnPropertyChanged("MeasurementYear")
            End If
        End Set
    End Property

    Public Property VolumeOption() As Short Implements IAnalysisRun.VolumeOption
        Get
            Return _VolumeOption
        End Get
        Set(ByVal value As Short)
            If Not _VolumeOption.Equals(value) Then
                _VolumeOption = value
                OnPropertyChanged("VolumeOption")
            End If
        End Set
    End Property

    Public Property SeedlingMaxDBH() As Short Implements IAnalysisRun.SeedlingMaxDBH
        Get
            Return _SeedlingMaxDBH
        End Get
        Set(ByVal value As Short)
            If Not _SeedlingMaxDBH.Equals(value) Then
                _SeedlingMaxDBH = value
                OnPropertyChanged("SeedlingMaxDBH")
            End If
        End Set
    End Property

    Public Property SaplingMaxDBH() As Short Implements IAnalysisRun.SaplingMaxDBH
        Get
            Return _SaplingMaxDBH
        End Get
        Set(ByVal value As Short)
            If Not _SaplingMaxDBH.Equals(value) Then
                _SaplingMaxDBH = value
                OnPropertyChanged("SaplingMaxDBH")
            End If
        End Set
    End Property

    Public Property PoleTimberMaxDBH() As Short Implements IAnalysisRun.PoleTimberMaxDBH
        Get
            Return _PoleTimberMaxDBH
        End Get
        Set(ByVal value As Short)
            If Not _PoleTimberMaxDBH.Equals(value) Then
                _PoleTimberMaxDBH = value
                OnPropertyChanged("PoleTimberMaxDBH")
            End If
        End Set
    End Property

    Public Property SmallSawMaxDBH() As Short Implements IAnalysisRun.SmallSawMaxDBH
        Get
            Return _SmallSawMaxDBH
        End Get
        Set(ByVal value As Short)
            If Not _SmallSawMaxDBH.Equals(value) Then
                _SmallSawMaxDBH = value
                OnPropertyChanged("SmallSawMaxDBH")
            End If
        End Set
    End Property

    Public Property LargeSawMaxDBH() As Short Implements IAnalysisRun.LargeSawMaxDBH
        Get
            Return _LargeSawMaxDBH
        End Get
        Set(ByVal value As Short)
            If Not _LargeSawMaxDBH.Equals(value) Then
                _LargeSawMaxDBH = value
                OnPropertyChanged("LargeSawMaxDBH")
            End If
        End Set
    End Property

    Public Property ReportOptions() As Integer Implements IAnalysisRun.ReportOptions
        Get
            Return _ReportOptions
        End Get
        Set(ByVal value As Integer)
            If Not _ReportOptions.Equals(value) Then
                _ReportOptions = value
                OnPropertyChanged("ReportOptions")
            End If
        End Set
    End Property

    Public Property FootNoteOne() As String Implements IAnalysisRun.FootNoteOne
        Get
            Return _FootNoteOne
        End Get
        Set(ByVal value As String)
            If IsNothing(value) Then value = String.Empty
            If Not _FootNoteOne.Equals(value) Then
                _FootNoteOne = value
                OnPropertyChanged("FootNoteOne")
            End If
        End Set
    End Property

    Public Property FootNoteTwo() As String Implements IAnalysisRun.FootNoteTwo
        Get
            Return _FootNoteTwo
        End Get
        Set(ByVal value As String)
            If IsNothing(value) Then value = String.Empty
            If Not _FootNoteTwo.Equals(value) Then
                _FootNoteTwo = value
                OnPropertyChanged("FootNoteTwo")
            End If
        End Set
    End Property

    Public Property PlotSelectionBasis() As Short Implements IAnalysisRun.PlotSelectionBasis
        Get
            Return _PlotSelectionBasis
        End Get
        Set(ByVal value As Short)
            If Not _PlotSelectionBasis.Equals(value) Then
                _PlotSelectionBasis = value
                OnPropertyChanged("PlotSelectionBasis")
            End If
        End Set
    End Property

    Public Property PlotList() As String Implements IAnalysisRun.PlotList
        Get
            Return _PlotList
        End Get
        Set(ByVal value As String)
            If IsNothing(value) Then value = String.Empty
            If Not _PlotList.Equals(value) Then
                _PlotList = value
                OnPropertyChanged("PlotList")
            End If
        End Set
    End Property

    Public ReadOnly Property PrintFileList() As IList(Of String) Implements IAnalysisRun.PrintFileList
        Get
            ' Wraps the list that is current at the time of the call; after Evaluate or Fetch
            ' replaces the list, a wrapper obtained earlier still shows the old file names.
            Return RunPrintFileList.AsReadOnly
        End Get
    End Property

    Public ReadOnly Property AnalysisRunSpecificationsList() As IAnalysisRunSpecifications Implements IAnalysisRun.AnalysisRunSpecificationsList
        Get
            Return _AnalysisRunSpecificationsCollection
        End Get
    End Property


    Public ReadOnly Property CreatedDate() As Date Implements IAnalysisRun.CreatedDate
        Get
            Return _CreatedDate
        End Get
    End Property

    Public ReadOnly Property UpdatedDate() As Date Implements IAnalysisRun.UpdatedDate
        Get
            Return _UpdDate
        End Get
    End Property

    Public ReadOnly Property LastUpdateUser() As String Implements IAnalysisRun.LastUpdateUser
        Get
            Return _UpdUser
        End Get
    End Property

    Public ReadOnly Property IsDeleted() As Boolean Implements IAnalysisRun.IsDeleted
        Get
            Return _isDeleted
        End Get
    End Property

    Public ReadOnly Property IsDirty() As Boolean Implements IAnalysisRun.IsDirty
        Get
            ' Edits made only to the specifications also count as changes, so Save runs Update
            ' even when no run field changed.
            Return _isDirty OrElse AnalysisRunSpecificationsList.IsDirty
        End Get
    End Property

    Public ReadOnly Property IsNew() As Boolean Implements IAnalysisRun.IsNew
        Get
            Return _isNew
        End Get
    End Property

    Public Sub Evaluate() Implements IAnalysisRun.Evaluate
        ' The plot numbers for the controller's current measurement period are used later to write
        ' the plot file in period order and to map IDs to numbers.
        Dim plotListForPeriod As Inventory.PlotNumberList = Inventory.PlotNumberList.GetPlotNumberListForPeriod(_Controller, _Controller.CurrentMeasurementPeriod.PeriodID)

        Dim perAcreExpansion As Double = 0.0
        Dim parentProject As ProjectManagement.IAnalysisProject = ProjectManagement.AnalysisProject.GetAnalysisProject(_Controller, _ProjectID)
        Dim outdir As New System.IO.DirectoryInfo(parentProject.CFIDataPath)
        Dim RunDir As New System.IO.DirectoryInfo(parentProject.ProjectPath)
        Dim diRun As System.IO.DirectoryInfo = Nothing

        RunDir = New System.IO.DirectoryInfo(parentProject.ProjectPath)

        ' Title is used as a search pattern, which can match more than one folder, so an exact
        ' name check picks the run folder; if none matches it is created under the project path.
        For Each di As System.IO.DirectoryInfo In RunDir.GetDirectories(Me.Title)
            If di.Name.Equals(Me.Title) Then
                diRun = di
                Exit For
            End If
        Next
        If diRun Is Nothing Then diRun = RunDir.CreateSubdirectory(Me.Title)

        Dim actualplotlist As List(Of Guid)

        ' The connection is opened once here and used only by PlotListWriter; the plot filtering
        ' and parameter writing open their own data access.
        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            ' perAcreExpansion starts at 0.0 and is filled by reference, then passed to
            ' ParameterWriter as the plot acreage.
            actualplotlist = PlotListGeneration(perAcreExpansion)
            PlotListWriter(cn, plotListForPeriod, actualplotlist, diRun.FullName)
            ParameterWriter(perAcreExpansion, diRun.FullName)
            ' RunCFI.txt in the CFI data folder holds a single line: the run folder path with a
            ' trailing separator. Each generator below receives this file's path as its argument.
            Using write As New StreamWriter(outdir.FullName.TrimEnd("\"c) &
                                            System.IO.Path.DirectorySeparatorChar & "RunCFI.txt")
                write.WriteLine(diRun.FullName & System.IO.Path.DirectorySeparatorChar)
            End Using


            For Each AG As ProjectManagement.IAnalysisGenerator In parentProject.Generators
                Dim filename1 As New IO.FileInfo(outdir.FullName.TrimEnd("\"c) &
                                    System.IO.Path.DirectorySeparatorChar & AG.FileName)
                Dim filename2 As New IO.FileInfo(outdir.FullName.TrimEnd("\"c) &
                                    System.IO.Path.DirectorySeparatorChar & "RunCFI.txt")
                ' Both paths are quoted so folders that contain spaces reach the generator as
                ' single arguments.
                Dim ShellCmd As String = String.Format("""{0}"" ""{1}""", filename1.FullName, filename2.FullName)
                Try
                    ' Each generator runs in turn, and Shell waits up to 30000 ms for it before
                    ' moving on to the next one.
                    Shell(ShellCmd, AppWinStyle.NormalFocus, True, 30000)
                Catch ex As System.IO.FileNotFoundException
                    Throw New Exception("Error occurred executing the following file:" & Environment.NewLine & parentProject.ProjectPath & AG.FileName, ex)
                End Try
            Next

            ' Collected after all generators have run, so the list reflects the .PRT files they
            ' left in the run folder.
            RunPrintFileList = BuildRunPrintFileList(diRun)
        End Using
    End Sub

    ''' <summary>
    ''' Returns the full paths of the .PRT files directly in the folder; a missing folder yields an
    ''' empty list, not an error.
    ''' </summary>
    Public Shared Function BuildRunPrintFileList(ByVal fileFolder As DirectoryInfo) As List(Of String)

        Dim returnValue As New List(Of String)
        If fileFolder.Exists Then
            For Each FI As FileInfo In fileFolder.GetFiles
                If UCase(FI.Extension).Equals(PRINT_FILE_EXTENSION) Then
                    returnValue.Add(FI.FullName)
                End If
            Next
        End If
        Return returnValue

    End Function

    ''' <summary>
    ''' Builds the run's plot ID list in three stages. It selects by basis, drops plots that fail
    ''' any specification, and then sums per-acre expansion over the plots that remain into the
    ''' ByRef argument, which accumulates onto whatever value the caller passed in.
    ''' </summary>
    Public Function PlotListGeneration(ByRef perAcreExpansion As Double) As List(Of Guid)

        Dim plotListForPeriod As Inventory.PlotNumberList = Inventory.PlotNumberList.GetPlotNumberListForPeriod(_Controller, _Controller.CurrentMeasurementPeriod.PeriodID)

        Dim returnList As New List(Of Guid)
        ' Entries are compared as exact text against each plot number, so "3,7" selects plots 3
        ' and 7, while an entry with spaces such as " 7" matches nothing.
        Dim selected As String() = PlotList.Split(","c)
        Dim plotProcessList As New Inventory.PlotProcessList(_Controller)
        ' Worked case: with period plots 3, 5 and 7 and PlotList "3,7", Inclusive keeps 3 and 7
        ' and Exclusive keeps 5. The All basis ignores PlotList and keeps every plot.
        If PlotSelectionBasis <> PlotBasisType.All Then
            For Each pnitem As Inventory.IPlotNumberListItem In plotListForPeriod
                Select Case PlotSelectionBasis
                    Case PlotBasisType.Inclusive
                        If selected.Contains(pnitem.PlotNumber.ToString) Then returnList.Add(pnitem.PlotID)
                    Case PlotBasisType.Exclusive
                        If Not selected.Contains(pnitem.PlotNumber.ToString) Then returnList.Add(pnitem.PlotID)
                End Select
            Next
        Else
            For Each pnitem As Inventory.PlotNumberListItem In plotListForPeriod
                returnList.Add(pnitem.PlotID)
            Next
        End If

        plotProcessList.IDAcceptList = returnList
        Dim plot As Inventory.IPlot = plotProcessList.NextItem
        Do Until plot Is Nothing
            For Each spec As IAnalysisRunSpecification In _AnalysisRunSpecificationsCollection
                ' A plot is dropped at its first failing specification; the remaining
                ' specifications are not evaluated for it.
                If Not spec.Evaluate(plot) Then
                    returnList.Remove(plot.PlotID)
                    Exit For
                End If
            Next
            plot = plotProcessList.NextItem
        Loop

        ' The second pass walks a fresh list restricted to the IDs that survived the specification
        ' filter.
        plotProcessList = New Inventory.PlotProcessList(_Controller)
        plotProcessList.IDAcceptList = returnList
        plot = plotProcessList.NextItem
        Do Until plot Is Nothing
            ' A negative value is read as a reciprocal, so -5 adds 1/5 = 0.2, while a positive 0.1
            ' adds 0.1 directly; those two plots give 0.3.
            If plot.PerAcreExpansion < 0 Then
                perAcreExpansion += 1.0 / Math.Abs(plot.PerAcreExpansion)
            Else
                perAcreExpansion += plot.PerAcreExpansion

            End If
            plot = plotProcessList.NextItem
        Loop

        Return returnList
    End Function

    ''' <summary>
    ''' Writes CFIAnalysisRun.plt with one plot number per line for the run's plots. When the user
    ''' answers yes at a prompt, it also rebuilds the AnalysisRunPlots table and creates an FVS
    ''' group for the run by copying the All_Plots stand rows and the group keywords under the run's
    ''' name.
    ''' </summary>
    Public Sub PlotListWriter(cn As OleDb.OleDbConnection, allPlotList As Inventory.PlotNumberList _
                              , actualPlotList As List(Of Guid), runPath As String)
        Dim parentProject As ProjectManagement.IAnalysisProject = ProjectManagement.AnalysisProject.GetAnalysisProject(_Controller, _ProjectID)
        Dim GroupNameinFVS As String = Me.Title
        ' FVS group names carry underscores for spaces, so the title "North Ridge" becomes group
        ' "North_Ridge".
        GroupNameinFVS = Replace(Me.Title, " ", "_")
        Dim FVSPrompt As String = "Do you want to Generate a FVS Grouping (Y/N)"
        Dim FVSTitle As String = "Gen FVS"
        Dim [Default] As String = "N"
        Dim FVS As String = UCase(InputBox(FVSPrompt, FVSTitle, [Default]))
        ' An empty answer, which InputBox also returns on Cancel, counts as the default "N". Only
        ' a first letter of Y, in either case, turns on the FVS steps.
        If FVS = "" Then FVS = [Default]
        If UCase(Mid(FVS, 1, 1)) = "Y" Then
            Using cmd As OleDb.OleDbCommand = cn.CreateCommand
                Dim cmdText As String

                ' Dropping the table fails when it does not exist yet, and that error is swallowed
                ' so the create statement can always follow.
                Try
                    cmdText = "Drop Table AnalysisRunPlots"
                    cmd.CommandText = cmdText
                    cmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                cmdText = "create Table AnalysisRunPlots (PlotNumber Long, Stand_ID Text(255), FVSTitle Text(255))"
                cmd.CommandText = cmdText
                cmd.ExecuteNonQuery()

                cmdText = "delete rows from FVS_StandInit where groups = ?"
                cmd.CommandText = cmdText
                cmd.Parameters.Clear()
                ' Only the group with exactly this name is cleared, so Run_A leaves Run_AB
                ' alone.
                cmd.Parameters.AddWithValue("groups", GroupNameinFVS)
                cmd.ExecuteNonQuery()

                cmdText = "delete rows from FVS_GroupAddFilesAndKeywords where groups = ?"
                cmd.CommandText = cmdText
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("groups", GroupNameinFVS)
                cmd.ExecuteNonQuery()

            End Using
        End If


        ' The file is overwritten on each run. Plot numbers are written in the order of the
        ' period's list, not the order of actualPlotList, and plots not in the period list are
        ' left out.
        Using writer As New StreamWriter(runPath & "\CFIAnalysisRun.plt", False)
        Using Accesscmd As OleDb.OleDbCommand = cn.CreateCommand
            For Each pln As Inventory.IPlotNumberListItem In allPlotList
                For Each runPlot As Guid In actualPlotList
                    If pln.PlotID.Equals(runPlot) Then
                        writer.WriteLine(pln.PlotNumber)
                        If UCase(Mid(FVS, 1, 1)) = "Y" Then
                            ' The stand ID is PLT followed by the plot number padded to six digits
                            ' and wrapped in quotes for the SQL, so plot 42 gives 'PLT000042'.
                            Dim FVSID As String = "'PLT" & pln.PlotNumber.ToString("000000") & "'"
                            Dim cmdText As String
                            cmdText = "INSERT INTO AnalysisRunPlots ( PlotNumber,Stand_ID,FVSTitle ) SELECT " &
                                                pln.PlotNumber.ToString & "," & FVSID & ", ?;"
                            With Accesscmd
                                .CommandText = cmdText
                                .Parameters.Clear()
                                .Parameters.AddWithValue("FVSTitle", GroupNameinFVS)
                                .ExecuteNonQuery()
                            End With
                        End If

                    End If
                Next
            Next
        End Using
        End Using
        If UCase(Mid(FVS, 1, 1)) = "Y" Then
            Using cmd As OleDb.OleDbCommand = cn.CreateCommand

                With cmd
                    Dim cmdText As String

                    ' The index is created after all rows are inserted; the table was freshly
                    ' created above, so the index name does not already exist on it.
                    cmdText = "create index Stand_ID on AnalysisRunPlots (Stand_ID)"
                    cmd.CommandText = cmdText
                    cmd.ExecuteNonQuery()

                    ' Copies each stand row from groups matching All_Plots for the run's plots,
                    ' joined on Stand_ID, and writes the run's group name from
                    ' AnalysisRunPlots.FVSTitle into Groups.
                    cmdText = "INSERT INTO FVS_StandInit ( Stand_ID, PlotNumber, Variant, Inv_Year, Groups, AddFiles, FVSKeywords,                             Latitude, Longitude, Region, Forest, District, Compartment, Location, Ecoregion,                             PV_Code, PV_Ref_Code, Age, Aspect, Slope, Elevation, ElevFt, Basal_Area_Factor, Inv_Plot_Size,                             Brk_DBH, Num_Plots, NonStk_Plots, Sam_Wt, Stk_Pcnt, DG_Trans, DG_Measure, HTG_Trans, HTG_Measure,                              Mort_Measure, Max_BA, Max_SDI, Site_Species, Site_Index, Model_Type, Physio_Region, Forest_Type,                              State, County, Fuel_Model, Fuel_0_25_H, Fuel_25_1_H, Fuel_1_3_H, Fuel_3_6_H, Fuel_6_12_H, Fuel_12_20_H,                              Fuel_20_35_H, Fuel_35_50_H, Fuel_gt_50_H, Fuel_0_25_S, Fuel_25_1_S, Fuel_1_3_S, Fuel_3_6_S, Fuel_6_12_S,                              Fuel_12_20_S, Fuel_20_35_S, Fuel_35_50_S, Fuel_gt_50_S, Fuel_Litter, Fuel_Duff, Photo_Ref, Photo_code ) SELECT FVS_StandInit.Stand_ID, FVS_StandInit.PlotNumber, FVS_StandInit.Variant, FVS_StandInit.Inv_Year, AnalysisRunPlots.FVSTitle,                              FVS_StandInit.AddFiles, FVS_StandInit.FVSKeywords, FVS_StandInit.Latitude, FVS_StandInit.Longitude,                              FVS_StandInit.Region, FVS_StandInit.Forest, FVS_StandInit.District, FVS_StandInit.Compartment,                              FVS_StandInit.Location, FVS_StandInit.Ecoregion, FVS_StandInit.PV_Code, FVS_StandInit.PV_Ref_Code,                              FVS_StandInit.Age, FVS_StandInit.Aspect, FVS_StandInit.Slope, FVS_StandInit.Elevation, FVS_StandInit.ElevFt,                              FVS_StandInit.Basal_Area_Factor, FVS_StandInit.Inv_Plot_Size, FVS_StandInit.Brk_DBH, FVS_StandInit.Num_Plots,                              FVS_StandInit.NonStk_Plots, FVS_StandInit.Sam_Wt, FVS_StandInit.Stk_Pcnt, FVS_StandInit.DG_Trans,                              FVS_StandInit.DG_Measure, FVS_StandInit.HTG_Trans, FVS_StandInit.HTG_Measure, FVS_StandInit.Mort_Measure,                              FVS_StandInit.Max_BA, FVS_StandInit.Max_SDI, FVS_StandInit.Site_Species, FVS_StandInit.Site_Index,                              FVS_StandInit.Model_Type, FVS_StandInit.Physio_Region, FVS_StandInit.Forest_Type, FVS_StandInit.State,                             FVS_StandInit.County, FVS_StandInit.Fuel_Model, FVS_StandInit.Fuel_0_25_H, FVS_StandInit.Fuel_25_1_H,                              FVS_StandInit.Fuel_1_3_H, FVS_StandInit.Fuel_3_6_H, FVS_StandInit.Fuel_6_12_H, FVS_StandInit.Fuel_12_20_H,                              FVS_StandInit.Fuel_20_35_H, FVS_StandInit.Fuel_35_50_H, FVS_StandInit.Fuel_gt_50_H, FVS_StandInit.Fuel_0_25_S,                              FVS_StandInit.Fuel_25_1_S, FVS_StandInit.Fuel_1_3_S, FVS_StandInit.Fuel_3_6_S, FVS_StandInit.Fuel_6_12_S,                              FVS_StandInit.Fuel_12_20_S, FVS_StandInit.Fuel_20_35_S, FVS_StandInit.Fuel_35_50_S, FVS_StandInit.Fuel_gt_50_S,                              FVS_StandInit.Fuel_Litter, FVS_StandInit.Fuel_Duff, FVS_StandInit.Photo_Ref, FVS_StandInit.Photo_code FROM AnalysisRunPlots INNER JOIN FVS_StandInit ON AnalysisRunPlots.Stand_ID = FVS_StandInit.Stand_ID WHERE (((FVS_StandInit.Groups) Like '%All_Plots%' ));"
                    cmd.CommandText = cmdText
                    cmd.ExecuteNonQuery()

                    ' The run's group receives the same add-files and keywords as the ALL_Plots
                    ' group.
                    cmdText = "INSERT INTO FVS_GroupAddFilesAndKeywords ( Addfiles, FVSKeywords, Groups ) SELECT FVS_GroupAddFilesAndKeywords.Addfiles, FVS_GroupAddFilesAndKeywords.FVSKeywords, ? FROM FVS_GroupAddFilesAndKeywords WHERE (((FVS_GroupAddFilesAndKeywords.Groups)='ALL_Plots'));"
                    cmd.CommandText = cmdText
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("Groups", GroupNameinFVS)
                    cmd.ExecuteNonQuery()

                End With
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Overwrites CFIAnalysisRun.txt in the run folder with fixed-width lines. Each line has a
    ''' label padded to 20 characters followed by its value, and the generators presumably read
    ''' these by position.
    ''' </summary>
    Public Sub ParameterWriter(perAcreExpansion As Double, runPath As String)
        Dim parentProject As ProjectManagement.IAnalysisProject = ProjectManagement.AnalysisProject.GetAnalysisProject(_Controller, ProjectID)
        Dim proj As ProjectManagement.Project = ProjectManagement.Project.GetProject(_Controller, ProjectID)
        Using writer As New StreamWriter(runPath & "\CFIAnalysisRun.txt", False)

        Dim periods As ProjectManagement.Periods = ProjectManagement.Periods.GetPeriodsForProject(_Controller, ProjectID)
        Dim numberMeasurementPeriods As Integer = periods.Count
        With parentProject
            writer.WriteLine("Project Name        " & Title)
            writer.WriteLine("Project Description " & Description)
            writer.WriteLine("Project Folder      " & .ProjectPath)
            writer.WriteLine("CFIDataPath Folder  " & .CFIDataPath)
            writer.WriteLine("Datafile Name       " & .TUNFileName)
            writer.WriteLine("Datafile Ref Name   " & .REFFileName)
            writer.WriteLine("Reservation         " & proj.ReservationCode & " " & _Controller.CFIReservation.ForestName)
            ' Writes the period count and then each year right-aligned in four columns, so three
            ' periods give "3,1998 2008 2018 ".
            writer.Write("Mes Periods         " & CStr(numberMeasurementPeriods) & ",")
            For Each prd As ProjectManagement.Period In periods
                writer.Write(String.Format("{0,4:n0}", prd.PeriodYear.ToString) & Space(1))
            Next
            writer.WriteLine()
            ' Each specification writes one sort line of field name, year, comparator name and
            ' value set; the "{End}" line after the loop closes the list.
            For Each spec As IAnalysisRunSpecification In AnalysisRunSpecificationsList
                writer.WriteLine("Project Sort        " & spec.FieldName & " " & spec.MeasurementYear & " " & System.Enum.GetName(GetType(ComparatorType), spec.ComparisonTypeID) & " " & spec.ValueSet)
            Next
            writer.WriteLine("Project Sort        {End}")
            writer.WriteLine("Report Option       " & CStr(ReportOptions) & "         '1=Summary/2=By Species")
            writer.WriteLine("DBH class limit     " & SeedlingMaxDBH.ToString("000") & Space(1) &
                             SaplingMaxDBH.ToString("000") & Space(1) & PoleTimberMaxDBH.ToString("000") & Space(1) &
                             SmallSawMaxDBH.ToString("000") & Space(1) & LargeSawMaxDBH.ToString("000") & Space(1) &
                             "002")
            writer.WriteLine("Volume selection    " & CStr(VolumeOption))
            writer.WriteLine("Measurement Unit    1111111    'NWRO Only -NWRO trend reports")
            writer.WriteLine("Footnote1:          " & FootNoteOne)
            writer.WriteLine("Footnote2:          " & FootNoteTwo)
            writer.WriteLine("Print Options       111111111111111111111111111111111111111111111")
            ' The summed expansion from PlotListGeneration, rounded to two decimals, so 0.3 is
            ' written as 0.30.
            writer.WriteLine("Plot Acres          " & perAcreExpansion.ToString("F2"))
        End With

        End Using
    End Sub

    Public Sub AssignAnalysisRunSpecificationList(list As IAnalysisRunSpecifications)
        ' Nothing is ignored and the current list kept. Any other value must be the concrete
        ' AnalysisRunSpecifications type, or DirectCast throws.
        If Not IsNothing(list) Then _AnalysisRunSpecificationsCollection = DirectCast(list, AnalysisRunSpecifications)
    End Sub

#End Region

#Region "Notifications"
    ''' <summary>
    ''' The copy gets specifications of its own, new ones under its own run ID with the values of
    ''' this run's, so saving or deleting the copy leaves this run's specifications alone. Setting
    ''' the properties marks the new run as changed.
    ''' </summary>
    Public Function CopyAnalysisRun(ByVal parentproject As ProjectManagement.IProject) As IAnalysisRun Implements IAnalysisRun.CopyAnalysisRun
        ' The copy is a new, unsaved run under the given project, and nothing is written to the
        ' database until its Save is called.
        Dim run As AnalysisRun = AnalysisRun.NewAnalysisRun(_Controller, CType(parentproject, ProjectManagement.Project))
        run.Title = Title & " (Copy)"
        run.Description = Description
        run.MeasurementYear = MeasurementYear
        run.VolumeOption = VolumeOption
        run.SeedlingMaxDBH = SeedlingMaxDBH
        run.SaplingMaxDBH = SaplingMaxDBH
        run.PoleTimberMaxDBH = PoleTimberMaxDBH
        run.SmallSawMaxDBH = SmallSawMaxDBH
        run.LargeSawMaxDBH = LargeSawMaxDBH
        run.ReportOptions = ReportOptions
        run.FootNoteOne = FootNoteOne
        run.FootNoteTwo = FootNoteTwo
        run.PlotSelectionBasis = PlotSelectionBasis
        run.PlotList = PlotList

        For Each spec As IAnalysisRunSpecification In AnalysisRunSpecificationsList
            ' Add returns the new specification, which the With block fills from the source
            ' specification.
            With run.AnalysisRunSpecificationsList.Add(run.RunID)
                .MeasurementYear = spec.MeasurementYear
                .ProjectPeriodID = spec.ProjectPeriodID
                .FieldNameID = spec.FieldNameID
                .ComparisonTypeID = spec.ComparisonTypeID
                .ValueSet = spec.ValueSet
            End With
        Next
        Return run
    End Function

    Public Sub Save() Implements IAnalysisRun.Save

        ' Order of the checks matters. A deleted saved run is removed; a new run not marked
        ' deleted is inserted; a saved run with changes is updated. A run that is both new and
        ' deleted reaches no branch and is never written.
        If IsDeleted AndAlso Not IsNew Then
            Delete()

        ElseIf IsNew AndAlso Not IsDeleted Then
            Insert()

        ElseIf Not IsNew AndAlso IsDirty Then
            Update()

        End If

        ' Flags are cleared in every case, so after Save even a deleted run reports not new and
        ' not dirty.
        _isDirty = False
        _isNew = False
    End Sub

    Public Sub Remove() Implements IAnalysisRun.Remove
        ' Only marks the run; the database row goes away on the next Save.
        _isDeleted = True

    End Sub

#End Region

#Region "Change Notification"

    Private ReadOnly Property ErrorCheckRules() As IErrorCheckRules
        Get
            ' Built on first use from the controller's validation service, so _Controller must be
            ' set before any property change or check.
            If _ErrorChecks Is Nothing Then
                _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
            End If
            Return _ErrorChecks
        End Get
    End Property

    Public ReadOnly Property BrokenErrorChecks() As IBrokenErrorCheckRulesCollection Implements IAnalysisRun.BrokenErrorChecks
        Get
            Return ErrorCheckRules.GetBrokenErrorCheckRules

        End Get
    End Property

    Private Sub AddErrorChecks()


    End Sub

#End Region

#Region "Constructors"

    Private Sub New()
        ' Prevent direct creation of the object.
    End Sub

    Private Sub New(ByVal controller As LibraryController, ByVal parentproject As ProjectManagement.Project)
        _Controller = controller
        _RunID = Guid.NewGuid
        _ProjectID = parentproject.ProjectID
        ' New runs get a fresh ID and an empty specification collection, and remain IsNew until
        ' saved.
        _AnalysisRunSpecificationsCollection = AnalysisRunSpecifications.NewAnalysisRunSpecifications(controller)
        AddErrorChecks()
        ' The rules are checked once at creation so BrokenErrorChecks is current before any
        ' property is set.
        ErrorCheckRules.CheckRules()
    End Sub

    Private Sub New(ByVal controller As LibraryController, ByVal runID As Guid)
        _Controller = controller
        ' Fetch sets every field and clears the new and dirty flags before the rules are checked.
        Fetch(runID)
        AddErrorChecks()
        ErrorCheckRules.CheckRules()
    End Sub

#End Region

#Region "Create and Retrieve"

    'Creates a new object
    Public Shared Function NewAnalysisRun(ByVal controller As LibraryController, ByVal parentproject As ProjectManagement.Project) As AnalysisRun
        Return New AnalysisRun(controller, parentproject)
    End Function

    'Gets an existing object
    Public Shared Function GetAnalysisRun(ByVal controller As LibraryController, ByVal runID As Guid) As AnalysisRun
        Return New AnalysisRun(controller, runID)
    End Function

#End Region

#Region "Data Access"

    Private Sub Fetch(ByVal runID As Guid)
        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()

            Using cm As OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure

                cm.CommandText = "PRESUP_GetAnalysisRun"
                cm.Parameters.AddWithValue("RunID", runID)

                Using dr As OleDb.OleDbDataReader = cm.ExecuteReader

                    ' Only the first row is read. Null columns and a missing row leave the field
                    ' defaults in place, which keeps RunID empty when no row is found.
                    If dr.HasRows Then
                        dr.Read()
                        If Not dr.IsDBNull(dr.GetOrdinal("RunID")) Then _RunID = dr.GetGuid(dr.GetOrdinal("RunID"))
                        If Not dr.IsDBNull(dr.GetOrdinal("ProjectID")) Then _ProjectID = dr.GetGuid(dr.GetOrdinal("ProjectID"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Title")) Then _Title = dr.GetString(dr.GetOrdinal("Title"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Description")) Then _Description = dr.GetString(dr.GetOrdinal("Description"))
                        If Not dr.IsDBNull(dr.GetOrdinal("SelectedMeasurementYear")) Then _MeasurementYear = dr.GetInt32(dr.GetOrdinal("SelectedMeasurementYear"))
                        If Not dr.IsDBNull(dr.GetOrdinal("VolumeSelection")) Then _VolumeOption = dr.GetInt16(dr.GetOrdinal("VolumeSelection"))

                        If Not dr.IsDBNull(dr.GetOrdinal("SeedlingMaxDBH")) Then _SeedlingMaxDBH = dr.GetInt16(dr.GetOrdinal("SeedlingMaxDBH"))
                        If Not dr.IsDBNull(dr.GetOrdinal("SaplingMaxDBH")) Then _SaplingMaxDBH = dr.GetInt16(dr.GetOrdinal("SaplingMaxDBH"))
                        If Not dr.IsDBNull(dr.GetOrdinal("PoletimberMaxDBH")) Then _PoleTimberMaxDBH = dr.GetInt16(dr.GetOrdinal("PoletimberMaxDBH"))
                        If Not dr.IsDBNull(dr.GetOrdinal("SmallSawMaxDBH")) Then _SmallSawMaxDBH = dr.GetInt16(dr.GetOrdinal("SmallSawMaxDBH"))
                        If Not dr.IsDBNull(dr.GetOrdinal("LargeSawMaxDBH")) Then _LargeSawMaxDBH = dr.GetInt16(dr.GetOrdinal("LargeSawMaxDBH"))

                        If Not dr.IsDBNull(dr.GetOrdinal("ReportOption")) Then _ReportOptions = dr.GetInt32(dr.GetOrdinal("ReportOption"))
                        If Not dr.IsDBNull(dr.GetOrdinal("FootNote1")) Then _FootNoteOne = dr.GetString(dr.GetOrdinal("FootNote1"))
                        If Not dr.IsDBNull(dr.GetOrdinal("FootNote2")) Then _FootNoteTwo = dr.GetString(dr.GetOrdinal("FootNote2"))

                        If Not dr.IsDBNull(dr.GetOrdinal("PlotSelectionBasis")) Then _PlotSelectionBasis = dr.GetInt16(dr.GetOrdinal("PlotSelectionBasis"))
                        If Not dr.IsDBNull(dr.GetOrdinal("PlotList")) Then _PlotList = dr.GetString(dr.GetOrdinal("PlotList"))

                        If Not dr.IsDBNull(dr.GetOrdinal("Created")) Then _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Updated")) Then _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))
                        If Not dr.IsDBNull(dr.GetOrdinal("UpdUser")) Then _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))

                    End If
                End Using
            End Using
        End Using
        Dim parentproject As ProjectManagement.IAnalysisProject = ProjectManagement.AnalysisProject.GetAnalysisProject(_Controller, _ProjectID)
        ' Rebuilds the print file list from the same ProjectPath\Title folder that Evaluate writes
        ' to, so earlier output shows without rerunning.
        Dim diRun As New DirectoryInfo(parentproject.ProjectPath.TrimEnd("\"c) &
                            System.IO.Path.DirectorySeparatorChar & _Title)
        RunPrintFileList = BuildRunPrintFileList(diRun)

        ' Loaded after the run ID is set, because the specifications are looked up by _RunID.
        _AnalysisRunSpecificationsCollection = AnalysisRunSpecifications.GetAnalysisRunSpecifications(_Controller, _RunID)

        _isDirty = False
        _isNew = False
    End Sub

    Private Sub Insert()

        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()

            Using cm As OleDb.OleDbCommand = cn.CreateCommand

                ' Only inserts stamp the creation date; updates keep the date read by Fetch.
                _CreatedDate = Today
                cm.CommandText = "PRESUP_AddAnalysisRun"
                DoInsertUpdate(cm)

            End Using
        End Using

        ' Specifications are saved after the run row so they are written once their run exists.
        _AnalysisRunSpecificationsCollection.Update()

    End Sub

    Private Sub Update()

        Dim retrievalID As Integer = 0

        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()

            Using cm As OleDb.OleDbCommand = cn.CreateCommand

                cm.CommandText = "PRESUP_UpdateAnalysisRun"

                DoInsertUpdate(cm)

            End Using
        End Using

        _AnalysisRunSpecificationsCollection.Update()

    End Sub

    Private Sub DoInsertUpdate(ByVal cm As OleDb.OleDbCommand)

        ' Stamped before the parameters are added, so the stored update date and user are the
        ' values just set here.
        _UpdDate = Today
        _UpdUser = "appuser"
        Dim retrievalID As Integer = 0
        With cm

            .CommandType = CommandType.StoredProcedure


            ' OleDb parameters bind by position, not by name, so this order has to match the
            ' stored procedure's parameter order; VolumeKey, MeasurementUnit and RetrievalID are
            ' always sent as 0.
            .Parameters.AddWithValue("RunID", _RunID)
            .Parameters.AddWithValue("ProjectID", _ProjectID)
            .Parameters.AddWithValue("Title", _Title)
            .Parameters.AddWithValue("Description", _Description)
            .Parameters.AddWithValue("SelectedMeasurementYear", _MeasurementYear)
            .Parameters.AddWithValue("VolumeKey", 0)
            .Parameters.AddWithValue("VolumeSelection", _VolumeOption)
            .Parameters.AddWithValue("ReportOption", _ReportOptions)
            .Parameters.AddWithValue("MeasurementUnit", 0)

            .Parameters.AddWithValue("PlotSelectionBasis", _PlotSelectionBasis)
            .Parameters.AddWithValue("PlotList", _PlotList)

            .Parameters.AddWithValue("SeedlingMaxDBH", _SeedlingMaxDBH)
            .Parameters.AddWithValue("SaplingMaxDBH", _SaplingMaxDBH)
            .Parameters.AddWithValue("PoletimberMaxDBH", _PoleTimberMaxDBH)
            .Parameters.AddWithValue("SmallSawMaxDBH", _SmallSawMaxDBH)
            .Parameters.AddWithValue("LargeSawMaxDBH", _LargeSawMaxDBH)

            .Parameters.AddWithValue("FootNote1", _FootNoteOne)
            .Parameters.AddWithValue("FootNote2", _FootNoteTwo)

            .Parameters.AddWithValue("Created", _CreatedDate)
            .Parameters.AddWithValue("Updated", _UpdDate)
            .Parameters.AddWithValue("UpdUser", _UpdUser)
            .Parameters.AddWithValue("RetrievalID", retrievalID)

            .ExecuteNonQuery()
        End With
    End Sub

    Private Sub Delete()

        ' Specifications are removed before the run row they belong to.
        _AnalysisRunSpecificationsCollection.Delete()

        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()

            Using cm As OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure

                cm.CommandText = "PRESUP_DeleteAnalysisRun"

                cm.Parameters.AddWithValue("RunID", _RunID)

                cm.ExecuteNonQuery()
            End Using
        End Using

    End Sub

#End Region

#Region " INotifyPropertyChanged Members "

    ''' <exclude/>
    Private Sub OnPropertyChanged(ByVal fieldname As String)

        ' Any real change marks the run dirty, revalidates only the named field, and then tells
        ' listeners.
        _isDirty = True
        ErrorCheckRules.CheckRules(fieldname)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(fieldname))

    End Sub

#End Region

#Region " Routines "

    Private Function Exists(ByVal runID As Guid) As Boolean

        Dim returnValue As Boolean = False

        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cm As OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure

                cm.CommandText = "PRESUP_AnalysisRunExists"

                cm.Parameters.AddWithValue("RunID", runID)

                ' The procedure's scalar result is read as a row count, and any count above zero
                ' means the run exists.
                Dim count As Integer = CInt(cm.ExecuteScalar)

                returnValue = count > 0
            End Using
        End Using
        Return returnValue
    End Function

    Private Sub _AnalysisRunSpecificationsCollection_ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs) Handles _AnalysisRunSpecificationsCollection.ListChanged
        ' Forwards changes in the specification list as a change to the list property; _isDirty is
        ' not set, since IsDirty already reads the list's own flag.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("AnalysisRunSpecificationsList"))

    End Sub

#End Region

End Class

End Namespace
