' Represents one inventory plot as an editable record, loaded from and written to an OLE DB
' database. It holds the plot's site fields, its measurement values for each period, its tree and
' regeneration lists, and its error-check state. Factory methods build either a new plot, whose
' periods are loaded empty under a generated ID, or a stored one through Fetch; both paths finish
' by registering and running error checks. Every property setter goes through OnPropertyChanged,
' which sets the dirty flag, rechecks rules and raises events, while measurement changes are also
' found by comparing the period dictionaries with a snapshot. Save picks delete, insert or update
' from the deleted, new and dirty flags, and the insert and update paths write the plot row first
' and the period rows after it on the same connection.
Imports System.Data.OleDb

Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Validation.Core

Namespace Inventory

    Partial Public Class Plot
        Implements IPlot _
                    , IMeasurementRecord _
                    , IErrorCheckedObject _
                    , System.ComponentModel.INotifyPropertyChanged

#Region "Members"

        ''' <summary>
        ''' Snapshot of _PlotMeasurements, retaken by MakePeriodsSnapshot after a load or a period
        ''' write, and compared by MeasurementPeriodsAreDirty. While it is empty, as on a new plot
        ''' before its first insert, the comparison never reports a change.
        ''' </summary>
        Private _PlotMeasurementsCopy As New SortedDictionary(Of Integer, Dictionary(Of String, String))

        ''' <summary>
        ''' Almost every method needs this: connection string, query texts, periods, table info and
        ''' validation service. The lazy ErrorCheckRules getter dereferences it, so every property
        ''' setter depends on it being set.
        ''' </summary>
        Private _Controller As LibraryController = Nothing

        ''' <summary>
        ''' A new plot has an ID from the start, so its period queries and child lists can use it
        ''' before the first insert; Fetch replaces it with the stored ID.
        ''' </summary>
        Private _PlotID As Guid = Guid.NewGuid
        ''' <summary>
        ''' Not settable from outside: PlotNumberChanged derives it from PlotNumber, or Fetch reads
        ''' it.
        ''' </summary>
        Private _PlotKey As String = String.Empty
        Private _ProjectID As Guid = Guid.Empty
        ''' <summary>
        ''' -1 is the default here and in the Short fields below for a value neither loaded nor
        ''' assigned, and DoInsertUpdate writes such defaults unchanged.
        ''' </summary>
        Private _PlotNumber As Integer = -1
        Private _PlotTypeID As Short = -1
        Private _StateCode As Short = -1
        Private _CountyCode As Short = -1
        Private _ManagementUnit As Short = -1
        Private _Compartment As Short = -1
        Private _QuadSheet As Short = -1
        Private _Elevation As Short = -1
        Private _Aspect As Short = -1
        Private _SlopePercent As Short = -1
        Private _SlopePosition As Short = -1
        Private _HabitatType As String = String.Empty
        Private _Landform As Short = -1
        Private _SoilCode As Short = -1
        Private _UTMNorthingCoordinate As Integer = -1
        Private _UTMEastingCoordinate As Integer = -1
        Private _UTMZone As Short = -1
        Private _PerAcreExpansion As Short = -1
        ''' <summary>
        ''' Today carries no time of day, so the created and updated stamps are whole dates.
        ''' </summary>
        Private _CreatedDate As DateTime = Today
        Private _UpdDate As DateTime = Today
        Private _UpdUser As String = "N/A"
        ''' <summary>
        ''' Measurement values per period, keyed by period year; each entry maps column name to text
        ''' as read by LoadPeriodMeasurements. The sorted keys keep years ascending, which
        ''' HasMeasurementField relies on when it takes the last key as the latest period.
        ''' </summary>
        Private _PlotMeasurements As New SortedDictionary(Of Integer, Dictionary(Of String, String))
        Private _PlotTrees As IPlotTrees = Nothing
        Private _PlotRegen As IPlotRegenList = Nothing

        Private _recordType As MeasurementRecordType = MeasurementRecordType.Plot
        Private _errorCheckedRecordType As ErrorCheckedRecordType = ErrorCheckedRecordType.Plot

        ''' <summary>
        ''' Set only by Remove and never cleared; Save reads it together with _isNew.
        ''' </summary>
        Private _isDeleted As Boolean = False
        Private _isDirty As Boolean = False
        ''' <summary>
        ''' Cleared by Fetch and by every Save that completes.
        ''' </summary>
        Private _isNew As Boolean = True

        ''' <summary>
        ''' Created lazily by the ErrorCheckRules property, not by the constructors.
        ''' </summary>
        Private _ErrorChecks As IErrorCheckRules

#End Region

#Region "Properties"

        ''' <summary>
        ''' One ID serves as the plot ID, the measurement record ID and the error-checked record ID.
        ''' </summary>
        Public ReadOnly Property PlotID As Guid Implements IPlot.PlotID, IMeasurementRecord.RecordID, IErrorCheckedObject.RecordID
            Get
                Return _PlotID
            End Get
        End Property

        Public ReadOnly Property PlotKey As String Implements IPlot.PlotKey
            Get
                Return _PlotKey
            End Get
        End Property

        Public Property ProjectID As Guid Implements IPlot.ProjectID
            Get
                Return _ProjectID
            End Get
            Set(value As Guid)
                ' Each setter compares first, so an unchanged assignment raises no events, runs no
                ' rules and leaves the dirty flag alone.
                If Not _ProjectID.Equals(value) Then
                    _ProjectID = value
                    OnPropertyChanged("ProjectID")
                End If
            End Set
        End Property

        Public Property PlotNumber As Integer Implements IPlot.PlotNumber
            Get
                Return _PlotNumber
            End Get
            Set(value As Integer)
                ' A changed number also rewrites PlotKey through PlotNumberChanged, which handles
                ' the PropertyChanged event raised here. OnPropertyChanged checks rules before
                ' raising that event, so rules checked for PlotNumber still see the previous key.
                If Not _PlotNumber.Equals(value) Then
                    _PlotNumber = value
                    OnPropertyChanged("PlotNumber")
                End If
            End Set
        End Property

        Public Property PlotTypeID As Short Implements IPlot.PlotTypeID
            Get
                Return _PlotTypeID
            End Get
            Set(value As Short)
                If Not _PlotTypeID.Equals(value) Then
                    _PlotTypeID = value
                    OnPropertyChanged("PlotTypeID")
                End If
            End Set
        End Property

        Public Property StateCode As Short Implements IPlot.StateCode
            Get
                Return _StateCode
            End Get
            Set(value As Short)
                If Not _StateCode.Equals(value) Then
                    _StateCode = value
                    OnPropertyChanged("StateCode")
                End If
            End Set
        End Property

        Public Property CountyCode As Short Implements IPlot.CountyCode
            Get
                Return _CountyCode
            End Get
            Set(value As Short)
                If Not _CountyCode.Equals(value) Then
                    _CountyCode = value
                    OnPropertyChanged("CountyCode")
                End If
            End Set
        End Property

        Public Property ManagementUnit As Short Implements IPlot.ManagementUnit
            Get
                Return _ManagementUnit
            End Get
            Set(value As Short)
                If Not _ManagementUnit.Equals(value) Then
                    _ManagementUnit = value
                    OnPropertyChanged("ManagementUnit")
                End If
            End Set
        End Property

        Public Property Compartment As Short Implements IPlot.Compartment
            Get
                Return _Compartment
            End Get
            Set(value As Short)
                If Not _Compartment.Equals(value) Then
                    _Compartment = value
                    OnPropertyChanged("Compartment")
                End If
            End Set
        End Property

        Public Property QuadSheet As Short Implements IPlot.QuadSheet
            Get
                Return _QuadSheet
            End Get
            Set(value As Short)
                If Not _QuadSheet.Equals(value) Then
                    _QuadSheet = value
                    OnPropertyChanged("QuadSheet")
                End If
            End Set
        End Property

        Public Property Elevation As Short Implements IPlot.Elevation
            Get
                Return _Elevation
            End Get
            Set(value As Short)
                If Not _Elevation.Equals(value) Then
                    _Elevation = value
                    OnPropertyChanged("Elevation")
                End If
            End Set
        End Property

        Public Property Aspect As Short Implements IPlot.Aspect
            Get
                Return _Aspect
            End Get
            Set(value As Short)
                If Not _Aspect.Equals(value) Then
                    _Aspect = value
                    OnPropertyChanged("Aspect")
                End If
            End Set
        End Property

        Public Property SlopePercent As Short Implements IPlot.SlopePercent
            Get
                Return _SlopePercent
            End Get
            Set(value As Short)
                If Not _SlopePercent.Equals(value) Then
                    _SlopePercent = value
                    OnPropertyChanged("SlopePercent")
                End If
            End Set
        End Property

        Public Property SlopePosition As Short Implements IPlot.SlopePosition
            Get
                Return _SlopePosition
            End Get
            Set(value As Short)
                If Not _SlopePosition.Equals(value) Then
                    _SlopePosition = value
                    OnPropertyChanged("SlopePosition")
                End If
            End Set
        End Property

        Public Property HabitatType As String Implements IPlot.HabitatType
            Get
                Return _HabitatType
            End Get
            Set(value As String)
                ' Nothing is stored as an empty string, so the Equals call below never receives a
                ' null value.
                If value Is Nothing Then value = String.Empty
                If Not _HabitatType.Equals(value) Then
                    _HabitatType = value
                    OnPropertyChanged("HabitatType")
                End If
            End Set
        End Property

        Public Property Landform As Short Implements IPlot.Landform
            Get
                Return _Landform
            End Get
            Set(value As Short)
                If Not _Landform.Equals(value) Then
                    _Landform = value
                    OnPropertyChanged("Landform")
                End If
            End Set
        End Property

        Public Property SoilCode As Short Implements IPlot.SoilCode
            Get
                Return _SoilCode
            End Get
            Set(value As Short)
                If Not _SoilCode.Equals(value) Then
                    _SoilCode = value
                    OnPropertyChanged("SoilCode")
                End If
            End Set
        End Property

        Public Property UTMNorthingCoordinate As Integer Implements IPlot.UTMNorthingCoordinate
            Get
                Return _UTMNorthingCoordinate
            End Get
            Set(value As Integer)
                If Not _UTMNorthingCoordinate.Equals(value) Then
                    _UTMNorthingCoordinate = value
                    OnPropertyChanged("UTMNorthingCoordinate")
                End If
            End Set
        End Property

        Public Property UTMEastingCoordinate As Integer Implements IPlot.UTMEastingCoordinate
            Get
                Return _UTMEastingCoordinate
            End Get
            Set(value As Integer)
                If Not _UTMEastingCoordinate.Equals(value) Then
                    _UTMEastingCoordinate = value
                    OnPropertyChanged("UTMEastingCoordinate")
                End If
            End Set
        End Property

        Public Property UTMZone As Short Implements IPlot.UTMZone
            Get
                Return _UTMZone
            End Get
            Set(value As Short)
                If Not _UTMZone.Equals(value) Then
                    _UTMZone = value
                    OnPropertyChanged("UTMZone")
                End If
            End Set
        End Property

        Public Property PerAcreExpansion As Short Implements IPlot.PerAcreExpansion
            Get
                Return _PerAcreExpansion
            End Get
            Set(value As Short)
                If Not _PerAcreExpansion.Equals(value) Then
                    _PerAcreExpansion = value
                    OnPropertyChanged("PerAcreExpansion")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only Fetch and Insert set the underlying field.
        ''' </summary>
        Public ReadOnly Property CreatedDate As Date Implements IPlot.CreatedDate
            Get
                Return _CreatedDate
            End Get
        End Property

        ''' <summary>
        ''' DoInsertUpdate sets this and LastUpdateUser on each insert or update, or Fetch reads
        ''' them.
        ''' </summary>
        Public ReadOnly Property UpdatedDate As Date Implements IPlot.UpdatedDate
            Get
                Return _UpdDate
            End Get
        End Property

        Public ReadOnly Property LastUpdateUser As String Implements IPlot.LastUpdateUser
            Get
                Return _UpdUser
            End Get
        End Property

        ''' <summary>
        ''' Returns the live dictionary. Edits made through it bypass ChangeMeasurement and raise no
        ''' events, but IsDirty still catches changed values for fields present in the snapshot.
        ''' </summary>
        Public ReadOnly Property Measurements As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements IMeasurementRecord.Measurements
            Get
                Return _PlotMeasurements
            End Get
        End Property

        ''' <summary>
        ''' Assigned by the new-plot constructor or by Fetch; no member replaces it afterwards.
        ''' </summary>
        Public ReadOnly Property PlotTrees As IPlotTrees Implements IPlot.PlotTrees
            Get
                Return (_PlotTrees)
            End Get
        End Property

        Public ReadOnly Property PlotRegen As IPlotRegenList Implements IPlot.PlotRegen
            Get
                Return (_PlotRegen)
            End Get
        End Property

        Public ReadOnly Property RecordType As MeasurementRecordType Implements IMeasurementRecord.RecordType
            Get
                Return _recordType
            End Get
        End Property

        ''' <summary>
        ''' Private, so the record type is reachable only through IErrorCheckedObject.
        ''' </summary>
        Private ReadOnly Property ErrorCheckedRecordType As ErrorCheckedRecordType Implements IErrorCheckedObject.RecordType
            Get
                Return _errorCheckedRecordType
            End Get
        End Property

        Public ReadOnly Property IsDeleted As Boolean Implements IMeasurementRecord.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property

        Public ReadOnly Property IsDirty As Boolean Implements IMeasurementRecord.IsDirty
            Get
                ' True when a setter or ChangeMeasurement has fired since the last Save, or when
                ' any snapshot value differs from its current value.
                Return _isDirty _
                         OrElse MeasurementPeriodsAreDirty()
            End Get
        End Property

        Public ReadOnly Property IsNew As Boolean Implements IMeasurementRecord.IsNew
            Get
                Return _isNew
            End Get
        End Property

        Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
            Get
                ' Built on first use, passing this plot to the validation service, so _Controller
                ' must be assigned before any setter or rule check runs.
                If _ErrorChecks Is Nothing Then
                    _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
                End If

                Return _ErrorChecks
            End Get
        End Property

        Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements IPlot.BrokenErrorChecks, IErrorCheckedObject.BrokenErrorChecks
            Get
                ' Asks the rule set for its broken rules on every read; IsValid goes through here,
                ' so each IsValid call repeats that work.
                Return ErrorCheckRules.GetBrokenErrorCheckRules()
            End Get
        End Property

        Public ReadOnly Property IsValid As Boolean Implements IErrorCheckedObject.IsValid
            Get
                Return BrokenErrorChecks.Count = 0
            End Get
        End Property

        ''' <summary>
        ''' Both loading constructors call this after the data is in place and before CheckRules.
        ''' </summary>
        Private Sub AddErrorChecks()
            _Controller.ValidationService.AddErrorChecks(ErrorCheckRules)
        End Sub

#End Region

#Region "Events"

        ''' <summary>
        ''' Raised by OnPropertyChanged for every field and measurement change, without naming the
        ''' field.
        ''' </summary>
        Public Event DataChanged() Implements IMeasurementRecord.DataChanged

        ''' <summary>
        ''' PlotNumberChanged also handles this event inside the class.
        ''' </summary>
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Constructors"

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Loads the period dictionaries for the generated PlotID. No measurement rows exist for
        ''' that ID yet, so every column is entered with NO_VALUE. No snapshot is taken here.
        ''' </summary>
        Private Sub New(controller As LibraryController)
            _Controller = controller
            Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                LoadPeriods(cn, PlotID)
            End Using
            ' The lists of the fresh PlotID, empty, as a fetched plot without trees has them.
            _PlotTrees = Inventory.PlotTrees.GetPlotTrees(_Controller, PlotID)
            _PlotRegen = PlotRegenList.GetPlotRegenList(_Controller, PlotID)
            ' Rules are added and checked only after the periods and lists exist, so any rule
            ' reading them sees loaded data.
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub

        ''' <summary>
        ''' Fetch assigns the fields directly rather than through the setters, so loading raises no
        ''' change events and leaves the plot clean.
        ''' </summary>
        Private Sub New(controller As LibraryController, plotID As Guid)
            _Controller = controller
            Fetch(plotID)
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub

#End Region

#Region "Factory Methods"

        ''' <summary>
        ''' The constructor has already stored the controller; SetController assigns the same
        ''' reference again. ProjectID goes through its setter, so when projectID differs from
        ''' Guid.Empty the new plot starts dirty and the ProjectID rules rerun.
        ''' </summary>
        Public Shared Function NewPlot(controller As LibraryController, projectID As Guid) As Plot
            Dim plt As New Plot(controller)

            plt.SetController(controller)
            plt.ProjectID = projectID
            Return plt
        End Function

        ''' <summary>
        ''' A new plot under the ID it was recorded with, so a file imported again finds it.
        ''' </summary>
        Public Shared Function NewPlot(controller As LibraryController, projectID As Guid, plotID As Guid) As Plot
            Dim plt As Plot = NewPlot(controller, projectID)

            ' Written to the field directly, so no event fires and no rule reruns. The period
            ' dictionaries and child lists were obtained in the constructor under the generated
            ' ID.
            plt._PlotID = plotID
            Return plt
        End Function

        Public Shared Function GetPlot(controller As LibraryController, plotID As Guid) As Plot
            Return New Plot(controller, plotID)
        End Function

#End Region

#Region "Save() and Remove() Methods"

        ''' <summary>
        ''' Flags choose the action: removed and stored means Delete, new and not removed means
        ''' Insert, stored and dirty means Update. If a write throws, the flags below are not
        ''' reached and stay as they were. A new plot that was removed writes nothing here but still
        ''' loses its new flag, so a later Save takes the Delete path.
        ''' </summary>
        Public Sub Save() Implements IMeasurementRecord.Save

            If IsDeleted AndAlso Not IsNew Then
                Delete()
            ElseIf IsNew AndAlso Not IsDeleted Then
                Insert()
            ElseIf Not IsNew AndAlso IsDirty Then
                Update()
            End If

            _isDirty = False
            _isNew = False

        End Sub

        ''' <summary>
        ''' Only marks the plot; nothing reaches the database until Save.
        ''' </summary>
        Public Sub Remove() Implements IMeasurementRecord.Remove
            _isDeleted = True
        End Sub

#End Region

#Region "Controller methods"

        ''' <summary>
        ''' Takes the interface type but stores into a LibraryController field, so the argument must
        ''' be that class at run time.
        ''' </summary>
        Public Sub SetController(controller As ILibraryController) Implements IPlot.SetController
            _Controller = controller
        End Sub

#End Region

#Region "Fetch Method"

        ''' <summary>
        ''' Reads the plot row, then the periods and snapshot on the same open connection, then the
        ''' child lists through their own factories.
        ''' </summary>
        Private Sub Fetch(plotID As Guid)

            Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()

                Using cm As OleDbCommand = cn.CreateCommand
                    With cm
                        .CommandType = CommandType.Text
                        ' The factory supplies the select text for this object; it binds the
                        ' single PlotID parameter.
                        .CommandText = _Controller.QueryDefinitionFactory(Me).RetrieveText()
                        .Parameters.AddWithValue("PlotID", plotID)
                    End With

                    Using dr As OleDbDataReader = cm.ExecuteReader
                        ' Only the first row is read, and the column reads below need that row to
                        ' exist.
                        dr.Read()

                        ' A null column keeps the field's default: a null PlotID leaves the
                        ' generated ID, and a null numeric column leaves -1.
                        If Not dr.IsDBNull(dr.GetOrdinal("PlotID")) Then
                            _PlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("PlotKey")) Then
                            _PlotKey = dr.GetString(dr.GetOrdinal("PlotKey"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("ProjectID")) Then
                            _ProjectID = dr.GetGuid(dr.GetOrdinal("ProjectID"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("PlotNumber")) Then
                            _PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("PlotTypeID")) Then
                            _PlotTypeID = dr.GetInt16(dr.GetOrdinal("PlotTypeID"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("StateCode")) Then
                            _StateCode = dr.GetInt16(dr.GetOrdinal("StateCode"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("CountyCode")) Then
                            _CountyCode = dr.GetInt16(dr.GetOrdinal("CountyCode"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("ManagementUnit")) Then
                            _ManagementUnit = dr.GetInt16(dr.GetOrdinal("ManagementUnit"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("Compartment")) Then
                            _Compartment = dr.GetInt16(dr.GetOrdinal("Compartment"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("QuadSheet")) Then
                            _QuadSheet = dr.GetInt16(dr.GetOrdinal("QuadSheet"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("Elevation")) Then
                            _Elevation = dr.GetInt16(dr.GetOrdinal("Elevation"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("Aspect")) Then
                            _Aspect = dr.GetInt16(dr.GetOrdinal("Aspect"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("SlopePercent")) Then
                            _SlopePercent = dr.GetInt16(dr.GetOrdinal("SlopePercent"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("SlopePosition")) Then
                            _SlopePosition = dr.GetInt16(dr.GetOrdinal("SlopePosition"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("HabitatType")) Then
                            _HabitatType = dr.GetString(dr.GetOrdinal("HabitatType"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("Landform")) Then
                            _Landform = dr.GetInt16(dr.GetOrdinal("Landform"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("SoilCode")) Then
                            _SoilCode = dr.GetInt16(dr.GetOrdinal("SoilCode"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("UTMNorthingCoordinate")) Then
                            _UTMNorthingCoordinate = dr.GetInt32(dr.GetOrdinal("UTMNorthingCoordinate"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("UTMEastingCoordinate")) Then
                            _UTMEastingCoordinate = dr.GetInt32(dr.GetOrdinal("UTMEastingCoordinate"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("UTMZone")) Then
                            _UTMZone = dr.GetInt16(dr.GetOrdinal("UTMZone"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("PerAcreExpansion")) Then
                            _PerAcreExpansion = dr.GetInt16(dr.GetOrdinal("PerAcreExpansion"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("Created")) Then
                            _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("Updated")) Then
                            _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))
                        End If
                        If Not dr.IsDBNull(dr.GetOrdinal("UpdUser")) Then
                            _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))
                        End If

                    End Using

                End Using

                ' Periods load under the ID read from the row and are then copied to the snapshot,
                ' so freshly loaded values count as unchanged.
                LoadPeriods(cn, _PlotID)
                MakePeriodsSnapshot()

                _PlotTrees = Inventory.PlotTrees.GetPlotTrees(_Controller, _PlotID)
                _PlotRegen = PlotRegenList.GetPlotRegenList(_Controller, _PlotID)
            End Using


            ' The field defaults mark a plot as new, so a fetched plot must clear that here.
            _isDirty = False
            _isNew = False

        End Sub

        ''' <summary>
        ''' Adds one dictionary per controller period, keyed by its year, then fills it from the
        ''' per-period stored procedure. The dictionary is added before it is filled, so a failing
        ''' query leaves a partial entry; two periods with the same year make Add throw.
        ''' </summary>
        Private Sub LoadPeriods(cn As OleDbConnection, ByRef plotID As Guid)

            For Each prd As ProjectPeriod In _Controller.MeasurementPeriods
                Dim prdmeasurements As New Dictionary(Of String, String)
                _PlotMeasurements.Add(prd.PeriodYear, prdmeasurements)

                Using cm As OleDbCommand = cn.CreateCommand
                    With cm
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "_prjVALSAVIK_GetPlotMeasurementsForPeriod"
                        .Parameters.AddWithValue("PlotID", plotID)
                        .Parameters.AddWithValue("PeriodID", prd.PeriodID)
                    End With

                    Using dr As OleDbDataReader = cm.ExecuteReader
                        LoadPeriodMeasurements(dr, prdmeasurements)
                    End Using

                End Using
            Next
        End Sub

        ''' <summary>
        ''' Fills one period's dictionary from the first row of the reader. Column names are taken
        ''' even when no row exists, so every period gets every column, set to NO_VALUE when the row
        ''' is missing or the column is null. A duplicate column name makes Add throw.
        ''' </summary>
        Private Sub LoadPeriodMeasurements(dr As OleDbDataReader, measurements As Dictionary(Of String, String))

            Dim fieldname As String = String.Empty
            Dim fieldvalue As String = String.Empty
            Dim ix As Integer = 0

            dr.Read()
            For ix = 0 To dr.FieldCount - 1

                fieldname = dr.GetName(ix)

                ' HasRows covers the case where Read found nothing; reading a value then would
                ' fail.
                If dr.HasRows Then

                    If Not dr.IsDBNull(ix) Then

                        ' IsDate is true for a Date value and for text that parses as a date, so
                        ' both are rewritten as a short date in the current culture; a stored date
                        ' and time keeps only its date part.
                        If IsDate(dr.GetValue(ix)) Then
                            fieldvalue = Date.Parse(dr.GetValue(ix).ToString).ToShortDateString
                        Else
                            fieldvalue = dr.GetValue(ix).ToString
                        End If
                    Else
                        fieldvalue = NO_VALUE
                    End If

                Else
                    fieldvalue = NO_VALUE
                End If

                measurements.Add(fieldname, fieldvalue)
            Next

        End Sub

#End Region

#Region "Insert and Update Methods"

        ''' <summary>
        ''' Writes the plot row, then the rows and values of every period on one connection, and
        ''' finally retakes the snapshot.
        ''' </summary>
        Private Sub Insert()

            Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()

                Using cm As OleDbCommand = cn.CreateCommand
                    ' The creation date is set only here, so it records the day of the first
                    ' insert.
                    _CreatedDate = Today

                    cm.CommandText = _Controller.QueryDefinitionFactory(Me).CreateText()

                    DoInsertUpdate(cm)

                End Using

                InsertPeriods(cn)
                MakePeriodsSnapshot()

            End Using

        End Sub

        ''' <summary>
        ''' Rewrites the plot row on every update. Period rows are written only when a measurement
        ''' differs from the snapshot, and the snapshot is then retaken.
        ''' </summary>
        Private Sub Update()

            Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()

                Using cm As OleDbCommand = cn.CreateCommand
                    cm.CommandText = _Controller.QueryDefinitionFactory(Me).UpdateText()
                    DoInsertUpdate(cm)
                End Using

                If MeasurementPeriodsAreDirty() Then
                    UpdatePeriods(cn)
                    MakePeriodsSnapshot()
                End If

            End Using

        End Sub

        ''' <summary>
        ''' Stamps the update date and user, then binds every plot field. OLE DB text commands match
        ''' parameters by position, not by name, so this order must match the placeholder order in
        ''' both the create and the update text from the query factory.
        ''' </summary>
        Private Sub DoInsertUpdate(cm As OleDbCommand)

            _UpdDate = Today
            ' The same fixed user text is recorded on every write.
            _UpdUser = "appuser"

            Dim retID As Integer = 0

            With cm
                .CommandType = CommandType.Text

                .Parameters.AddWithValue("PlotID", _PlotID)
                .Parameters.AddWithValue("ProjectID", _ProjectID)
                .Parameters.AddWithValue("PlotNumber", _PlotNumber)
                .Parameters.AddWithValue("PlotTypeID", _PlotTypeID)
                .Parameters.AddWithValue("PlotKey", _PlotKey)
                .Parameters.AddWithValue("StateCode", _StateCode)
                .Parameters.AddWithValue("CountyCode", _CountyCode)
                .Parameters.AddWithValue("ManagementUnit", _ManagementUnit)
                .Parameters.AddWithValue("Compartment", _Compartment)
                .Parameters.AddWithValue("QuadSheet", _QuadSheet)
                .Parameters.AddWithValue("Elevation", _Elevation)
                .Parameters.AddWithValue("Aspect", _Aspect)
                .Parameters.AddWithValue("SlopePercent", _SlopePercent)
                .Parameters.AddWithValue("SlopePosition", _SlopePosition)
                .Parameters.AddWithValue("HabitatType", _HabitatType)
                .Parameters.AddWithValue("LandForm", _Landform)
                .Parameters.AddWithValue("SoilCode", _SoilCode)
                .Parameters.AddWithValue("UTMNorthing", _UTMNorthingCoordinate)
                .Parameters.AddWithValue("UTMEasting", _UTMEastingCoordinate)
                .Parameters.AddWithValue("UTMZone", _UTMZone)
                .Parameters.AddWithValue("PerAcreExpansion", _PerAcreExpansion)
                .Parameters.AddWithValue("Created", _CreatedDate)
                .Parameters.AddWithValue("Updated", _UpdDate)
                .Parameters.AddWithValue("UpdUser", _UpdUser)
                ' retID is never changed, so RetrievalID is always bound as 0.
                .Parameters.AddWithValue("RetrievalID", retID)

                .ExecuteNonQuery()

            End With

        End Sub

        ''' <summary>
        ''' Flags the plot row as deleted; the row stays in the table.
        ''' </summary>
        Private Sub Delete()

            Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()

                Using cm As OleDbCommand = cn.CreateCommand
                    cm.CommandType = CommandType.Text
                    cm.CommandText = _Controller.QueryDefinitionFactory(Me).DeleteText()
                    cm.Parameters.AddWithValue("PlotID", _PlotID)
                    ' Always True here, since Save calls Delete only for a removed plot.
                    cm.Parameters.AddWithValue("Delete", _isDeleted)
                    cm.ExecuteNonQuery()
                End Using

            End Using

        End Sub

        ''' <summary>
        ''' Inserts the period rows for each loaded year, mapping the year back to its period, then
        ''' runs UpdatePeriods on the same connection to write the values. By then each row has been
        ''' inserted, so UpdatePeriods normally finds it and only updates.
        ''' </summary>
        Private Sub InsertPeriods(cn As OleDbConnection)

            For Each yr As Integer In _PlotMeasurements.Keys
                Dim apd As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(yr)
                InsertPeriod(cn, apd)
            Next

            'POSSIBLY very bad workaround
            UpdatePeriods(cn)

        End Sub

        ''' <summary>
        ''' Generates a new MeasurementID and a key built from the plot key and the two-digit period
        ''' number; PlotKey P000042 in period 3 gives P000042-03. Both are also written into the
        ''' in-memory period through ChangeMeasurement, so UpdatePeriod later sends matching values.
        ''' Those calls mark the plot dirty, and Save clears the flag afterwards.
        ''' </summary>
        Private Sub InsertPeriod(cn As OleDbConnection, aperiod As IProjectPeriod)

            Dim measurementID As Guid = Guid.NewGuid
            Dim plotMeasKey As String = String.Format("{0}-{1:00}", _PlotKey, aperiod.Number)

            ' ChangeMeasurement throws for a field the period lacks, hence the guard. The
            ' PlotMeasKey guard below looks only at the latest period's fields.
            If Measurements(aperiod.PeriodYear).ContainsKey("MeasurementID") Then
                ChangeMeasurement(aperiod.PeriodYear, _
                                                "MeasurementID", _
                                                measurementID.ToString)
            End If

            If HasMeasurementField("PlotMeasKey") Then
                ChangeMeasurement(aperiod.PeriodYear, _
                                                "PlotMeasKey", _
                                                plotMeasKey)
            End If

            Using cm As OleDbCommand = cn.CreateCommand
                With cm
                    .CommandType = CommandType.Text
                    .CommandText = CType(_Controller.QueryDefinitionFactory(Me), PlotQueryDefinition).CreatePlotMeasurementText()
                    .Parameters.AddWithValue("MeasurementID", measurementID)
                    .Parameters.AddWithValue("PlotMeasKey", plotMeasKey)
                    .Parameters.AddWithValue("PlotID", _PlotID)
                    .Parameters.AddWithValue("PlotKey", _PlotKey)
                    .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                    .Parameters.AddWithValue("PeriodNumber", aperiod.Number)
                    ' Created and Updated come from the properties, which DoInsertUpdate has
                    ' already stamped during this save.
                    .Parameters.AddWithValue("Created", CreatedDate)
                    .Parameters.AddWithValue("Updated", UpdatedDate)
                    .Parameters.AddWithValue("UpdUser", LastUpdateUser)
                    .ExecuteNonQuery()

                    ' Cleared because the second text binds its own two positional parameters. The
                    ' custom row shares the MeasurementID and key with the row just inserted.
                    .Parameters.Clear()

                    .CommandText = CType(_Controller.QueryDefinitionFactory(Me), PlotQueryDefinition).CreatePlotCustomMeasurementText()
                    .Parameters.AddWithValue("MeasurementID", measurementID)
                    .Parameters.AddWithValue("PlotMeasKey", plotMeasKey)
                    .ExecuteNonQuery()

                End With
            End Using

        End Sub

        ''' <summary>
        ''' For each loaded year, creates the period rows first if the database has none, then
        ''' updates them. MeasurementExistsInPeriod opens its own connection for each check.
        ''' </summary>
        Private Sub UpdatePeriods(cn As OleDbConnection)

            For Each yr As Integer In _PlotMeasurements.Keys
                Dim apd As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(yr)

                If Not MeasurementExistsInPeriod(_Controller, Me, apd) Then
                    InsertPeriod(cn, apd)
                End If

                UpdatePeriod(cn, apd)
            Next

        End Sub

        ''' <summary>
        ''' Makes one stored procedure call per period. The key parameters come first, then
        ''' TableInfo.AddParameters runs for the measurement table and then the custom table with
        ''' the whole dictionary and this period's year, then the stamps. Parameters are bound in
        ''' the order added, so the procedure's parameter list must follow it.
        ''' </summary>
        Private Sub UpdatePeriod(cn As OleDbConnection, aperiod As IProjectPeriod)

            Dim tableName As String = String.Empty
            Dim retrievalID As Integer = 0

            Using cm As OleDbCommand = cn.CreateCommand
                With cm
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "_prjVALSAVIK_UpdatePlotMeasurement"
                    .Parameters.AddWithValue("PlotID", _PlotID)
                    .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                    ' Same format as in InsertPeriod, so the key written here matches the one
                    ' inserted.
                    .Parameters.AddWithValue("PlotMeasKey", _
                            String.Format("{0}-{1:00}", _PlotKey, aperiod.Number))
                    .Parameters.AddWithValue("PlotKey", _PlotKey)
                    .Parameters.AddWithValue("PeriodNumber", aperiod.Number)

                    tableName = _Controller.TableInfo.PlotMeasurements
                    _Controller.TableInfo.AddParameters(_PlotMeasurements, cm, tableName, aperiod.PeriodYear)

                    tableName = _Controller.TableInfo.PlotCustomMeasurements
                    _Controller.TableInfo.AddParameters(_PlotMeasurements, cm, tableName, aperiod.PeriodYear)

                    .Parameters.AddWithValue("Created", CreatedDate)
                    .Parameters.AddWithValue("Updated", UpdatedDate)
                    .Parameters.AddWithValue("UpdUser", LastUpdateUser)
                    .Parameters.AddWithValue("RetrievalID", retrievalID)

                    .ExecuteNonQuery()

                End With
            End Using

        End Sub
#End Region

#Region "Property Changed"

        ''' <summary>
        ''' Shared by every setter and by ChangeMeasurement. It marks the record dirty, rechecks
        ''' only the rules for this name, then raises both events, so listeners see rule results
        ''' that are already current. For a measurement the name is its column name.
        ''' </summary>
        Private Sub OnPropertyChanged(fieldname As String)
            _isDirty = True
            ErrorCheckRules.CheckRules(fieldname)
            RaiseEvent DataChanged()
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(fieldname))
        End Sub

        ''' <summary>
        ''' Keeps PlotKey in step with PlotNumber as P plus at least six digits: 42 gives P000042
        ''' and 1234567 gives P1234567. Because it runs from the event, the key changes without an
        ''' event, a rule check or a dirty mark of its own.
        ''' </summary>
        Private Sub PlotNumberChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
            Select Case e.PropertyName
                Case "PlotNumber"
                    _PlotKey = String.Format("P{0:000000}", _PlotNumber)
            End Select
        End Sub

#End Region

#Region "Measurement Manipulation Methods"

        ''' <summary>
        ''' An unknown year or field gives an empty string instead of throwing; a field that was
        ''' loaded without data holds NO_VALUE instead.
        ''' </summary>
        Public Function GetMeasurementForPeriod(period As Integer, fieldName As String) As String Implements IMeasurementRecord.GetMeasurementForPeriod
            If Not _PlotMeasurements.Keys.Contains(period) Then
                Return String.Empty
            ElseIf Not _PlotMeasurements(period).Keys.Contains(fieldName) Then
                Return String.Empty
            Else
                Return _PlotMeasurements(period)(fieldName)
            End If
        End Function

        Public Function HasMeasurementPeriod(period As Integer) As Boolean Implements IMeasurementRecord.HasMeasurementPeriod
            If _PlotMeasurements.Keys.Contains(period) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Checks only the latest period, which is the last key of the sorted dictionary. Last
        ''' throws when no periods are loaded.
        ''' </summary>
        Public Function HasMeasurementField(fieldName As String) As Boolean Implements IMeasurementRecord.HasMeasurementField
            Dim maxPeriod As Integer = _PlotMeasurements.Keys.Last
            If _PlotMeasurements(maxPeriod).Keys.Contains(fieldName) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Unlike GetMeasurementForPeriod, an unknown year or field throws KeyNotFoundException
        ''' here. Nothing is stored as an empty string, and an equal value is ignored, so no event
        ''' fires.
        ''' </summary>
        Public Sub ChangeMeasurement(periodyear As Integer, fieldname As String, value As String) Implements IMeasurementRecord.ChangeMeasurement
            If value Is Nothing Then value = String.Empty
            If Not _PlotMeasurements(periodyear)(fieldname).Equals(value) Then
                _PlotMeasurements(periodyear)(fieldname) = value
                OnPropertyChanged(fieldname)
            End If
        End Sub
#End Region

#Region "Period Clone/Modified methods"

        ''' <summary>
        ''' Rebuilds the snapshot from scratch with fresh dictionaries. Strings are immutable, so
        ''' copying the references is enough to keep later edits from reaching it.
        ''' </summary>
        Private Sub MakePeriodsSnapshot()
            _PlotMeasurementsCopy.Clear()
            Dim periodCopy As Dictionary(Of String, String)
            For Each yr As Integer In _PlotMeasurements.Keys
                periodCopy = New Dictionary(Of String, String)
                _PlotMeasurementsCopy.Add(yr, periodCopy)
                For Each fld As String In _PlotMeasurements(yr).Keys
                    Dim value As String = _PlotMeasurements(yr)(fld)
                    periodCopy.Add(fld, value)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Walks the snapshot rather than the live data and stops at the first difference: a 2020
        ''' field that reads 12.5 in the snapshot and 13 now returns True at once. Fields or years
        ''' added after the snapshot are never compared.
        ''' </summary>
        Private Function MeasurementPeriodsAreDirty() As Boolean
            Dim changed As Boolean = False
            For Each yr As Integer In _PlotMeasurementsCopy.Keys
                For Each fld As String In _PlotMeasurementsCopy(yr).Keys
                    Dim currentValue As String = _PlotMeasurements(yr)(fld)
                    Dim snapshotValue As String = _PlotMeasurementsCopy(yr)(fld)
                    changed = Not snapshotValue.Equals(currentValue)
                    If changed Then Return changed
                Next
            Next
            Return changed
        End Function

#End Region

#Region "Static methods"

        ''' <summary>
        ''' Asks whether the database holds a measurement row for this plot and period, returning
        ''' true when the query yields any row. Opens its own connection, independent of any the
        ''' caller holds.
        ''' </summary>
        Public Shared Function MeasurementExistsInPeriod(controller As LibraryController, _
                                                         aplot As Plot, _
                                                         aperiod As IProjectPeriod) As Boolean
            Dim found As Boolean = False

            Using cn As New OleDbConnection(controller.DatabaseConnectionString)

                cn.Open()
                Using cm As OleDbCommand = cn.CreateCommand
                    With cm
                        .CommandType = CommandType.Text
                        .CommandText = CType(controller.QueryDefinitionFactory(aplot), PlotQueryDefinition).PlotMeasurementExistInPeriodText()
                        .Parameters.AddWithValue("PlotID", aplot.PlotID)
                        .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)

                        Using dr As OleDbDataReader = .ExecuteReader
                            found = dr.HasRows
                        End Using

                    End With
                End Using

            End Using

            Return found

        End Function

        ''' <summary>
        ''' Delegates to the overload below with the plot's ID.
        ''' </summary>
        Public Shared Function Exists(controller As LibraryController, aplot As Plot) As Boolean
            Return Exists(controller, aplot.PlotID)
        End Function

        ''' <summary>
        ''' Looks up the ID in the plots table named by TableInfo and returns true when any row
        ''' comes back.
        ''' </summary>
        Public Shared Function Exists(controller As LibraryController, aplotid As Guid) As Boolean
            Dim found As Boolean = False
            Dim plotsTable As String = controller.TableInfo.Plots

            Using cn As New OleDbConnection(controller.DatabaseConnectionString)

                cn.Open()
                Using cm As OleDbCommand = cn.CreateCommand
                    With cm
                        .CommandType = CommandType.Text
                        .CommandText = "SELECT PlotID FROM " & plotsTable & " WHERE PlotID={" & aplotid.ToString & "}"

                        Using dr As OleDbDataReader = .ExecuteReader
                            found = dr.HasRows
                        End Using

                    End With
                End Using

            End Using

            Return found

        End Function

#End Region

    End Class

End Namespace
