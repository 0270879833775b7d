' Holds one plot read from an OleDb reader, together with its measurement values for each project
' period, as an item in a processing list. Load passes the reader to Fetch, which copies the plot
' columns. LoadPeriods then takes the following rows that share the same PlotID, one per period,
' into a SortedDictionary keyed by period year, and after that the child tree and regeneration
' lists are fetched. Edits go through ChangeMeasurement, which marks the item dirty, reruns the
' error checks for that field and raises change events. Save picks a persistence action from the
' purged, deleted, new and dirty flags. The controller must be set before any error check or
' database work, since both go through it.
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Valsavik.ProjectManagement
Imports System.Data.OleDb

Namespace Inventory
    ''' <remarks>
    ''' This object's usage of plot measurement periods is different in that the Measurements object is implemented as
    ''' a SortedDictionary with the period year as its key.
    ''' </remarks>
    Public Class PlotProcessListItem
        Implements IProcessListItem
        Implements IPlot

        ''' <summary>
        ''' Raised by OnPropertyChanged just before PropertyChanged, with no arguments, so a
        ''' listener learns only that some measurement changed.
        ''' </summary>
        Public Event DataChanged As IMeasurementRecord.DataChangedEventHandler Implements IMeasurementRecord.DataChanged
#Region "Implements System.ComponentModel.INotifyPropertyChanged"
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region
        ''' <summary>
        ''' Supplies the validation service, the measurement periods, the connection string and the
        ''' query definitions. Every load, save and error-check path dereferences it, so it must not
        ''' be Nothing before those run.
        ''' </summary>
        Private _Controller As LibraryController = Nothing

        Public Sub SetController(controller As ILibraryController) Implements IPlot.SetController
            ' DirectCast needs the concrete LibraryController, so any other ILibraryController
            ' implementation raises InvalidCastException. A rule set already built by
            ' ErrorCheckRules is kept, because that property only creates one when _ErrorChecks is
            ' Nothing.
            _Controller = DirectCast(controller, LibraryController)
        End Sub
        Private ReadOnly _recordType As MeasurementRecordType = MeasurementRecordType.Plot
        Public ReadOnly Property RecordType As MeasurementRecordType Implements IMeasurementRecord.RecordType
            Get
                Return _recordType
            End Get
        End Property

        ''' <summary>
        ''' -1 marks a value that was never loaded. Fetch overwrites a field only when its column is
        ''' not DBNull, so a NULL column leaves the -1 in place. The same holds for the other Short
        ''' and Integer fields below.
        ''' </summary>
        Private _Aspect As Short = -1S
        Public Property Aspect() As Short Implements IPlot.Aspect
            Get
                Return _Aspect
            End Get
            Set(value As Short)
                Throw New NotImplementedException("Aspect property setter not implemented.")
            End Set
        End Property
        Private _Compartment As Short = -1S
        Public Property Compartment() As Short Implements IPlot.Compartment
            Get
                Return _Compartment
            End Get
            Set(value As Short)
                Throw New NotImplementedException("Compartment property setter not implemented.")
            End Set
        End Property
        Private _CountyCode As Short = -1S
        Public Property CountyCode() As Short Implements IPlot.CountyCode
            Get
                Return _CountyCode
            End Get
            Set(value As Short)
                Throw New NotImplementedException("CountyCode property setter not implemented.")
            End Set
        End Property
        ''' <summary>
        ''' Stays at the day the item was constructed when the Created column is NULL. _UpdDate
        ''' behaves the same way with the Updated column.
        ''' </summary>
        Private _CreatedDate As Date = DateAndTime.Today
        Public ReadOnly Property CreatedDate As Date Implements IPlot.CreatedDate
            Get
                Return _CreatedDate
            End Get
        End Property
        Private _Elevation As Short = -1S
        Public Property Elevation() As Short Implements IPlot.Elevation
            Get
                Return _Elevation
            End Get
            Set(value As Short)
                Throw New NotImplementedException("Elevation property setter not implemented.")
            End Set
        End Property
        Private _HabitatType As String = String.Empty
        Public Property HabitatType() As String Implements IPlot.HabitatType
            Get
                Return _HabitatType
            End Get
            Set(value As String)
                Throw New NotImplementedException("HabitatType property setter not implemented.")
            End Set
        End Property
        Private _Landform As Short = -1S
        Public Property Landform() As Short Implements IPlot.Landform
            Get
                Return _Landform
            End Get
            Set(value As Short)
                Throw New NotImplementedException("Landform property setter not implemented.")
            End Set
        End Property
        ''' <summary>
        ''' Remains "N/A" when the UpdUser column is NULL, and UpdateCalculation then writes that
        ''' text back as the user.
        ''' </summary>
        Private _UpdUser As String = "N/A"
        Public ReadOnly Property LastUpdateUser As String Implements IPlot.LastUpdateUser
            Get
                Return _UpdUser
            End Get
        End Property
        Private _ManagementUnit As Short = -1S
        Public Property ManagementUnit() As Short Implements IPlot.ManagementUnit
            Get
                Return _ManagementUnit
            End Get
            Set(value As Short)
                Throw New NotImplementedException("ManagementUnit property setter not implemented.")
            End Set
        End Property
        Private _PerAcreExpansion As Short = -1S
        Public Property PerAcreExpansion() As Short Implements IPlot.PerAcreExpansion
            Get
                Return _PerAcreExpansion
            End Get
            Set(value As Short)
                Throw New NotImplementedException("PerAcreExpansion property setter not implemented.")
            End Set
        End Property
        ''' <summary>
        ''' Guid.Empty until Fetch runs. LoadPeriods compares each row's PlotID against this value
        ''' to find where this plot's rows end.
        ''' </summary>
        Private _PlotID As Guid = Guid.Empty
        Public ReadOnly Property PlotID As Guid Implements IPlot.PlotID, IMeasurementRecord.RecordID, IErrorCheckedObject.RecordID
            Get
                Return _PlotID
            End Get
        End Property
        ''' <summary>
        ''' Used as the key when loading PlotTrees, while the regeneration list is looked up by
        ''' PlotID.
        ''' </summary>
        Private _PlotKey As String = String.Empty
        Public ReadOnly Property PlotKey As String Implements IPlot.PlotKey
            Get
                Return _PlotKey
            End Get
        End Property
        Private _PlotNumber As Integer = -1
        Public Property PlotNumber() As Integer Implements IPlot.PlotNumber
            Get
                Return _PlotNumber
            End Get
            Set(value As Integer)
                Throw New NotImplementedException("PlotNumber property setter not implemented.")
            End Set
        End Property
        Private _PlotTypeID As Short = -1S
        Public Property PlotTypeID() As Short Implements IPlot.PlotTypeID
            Get
                Return _PlotTypeID
            End Get
            Set(value As Short)
                Throw New NotImplementedException("PlotTypeID property setter not implemented.")
            End Set
        End Property
        Private _ProjectID As Guid = Guid.Empty
        Public Property ProjectID() As Guid Implements IPlot.ProjectID
            Get
                Return _ProjectID
            End Get
            Set(value As Guid)
                Throw New NotImplementedException("ProjectID property setter not implemented.")
            End Set
        End Property
        Private _QuadSheet As Short = -1S
        Public Property QuadSheet() As Short Implements IPlot.QuadSheet
            Get
                Return _QuadSheet
            End Get
            Set(value As Short)
                Throw New NotImplementedException("QuadSheet property setter not implemented.")
            End Set
        End Property
        Private _SlopePercent As Short = -1S
        Public Property SlopePercent() As Short Implements IPlot.SlopePercent
            Get
                Return _SlopePercent
            End Get
            Set(value As Short)
                Throw New NotImplementedException("SlopePercent property setter not implemented.")
            End Set
        End Property
        Private _SlopePosition As Short = -1S
        Public Property SlopePosition() As Short Implements IPlot.SlopePosition
            Get
                Return _SlopePosition
            End Get
            Set(value As Short)
                Throw New NotImplementedException("SlopePosition property setter not implemented.")
            End Set
        End Property
        Private _SoilCode As Short = -1S
        Public Property SoilCode() As Short Implements IPlot.SoilCode
            Get
                Return _SoilCode
            End Get
            Set(value As Short)
                Throw New NotImplementedException("SoilCode property setter not implemented.")
            End Set
        End Property
        Private _StateCode As Short = -1S
        Public Property StateCode() As Short Implements IPlot.StateCode
            Get
                Return _StateCode
            End Get
            Set(value As Short)
                Throw New NotImplementedException("StateCode property setter not implemented.")
            End Set
        End Property
        Private _UpdDate As Date = DateAndTime.Today
        Public ReadOnly Property UpdatedDate As Date Implements IPlot.UpdatedDate
            Get
                Return _UpdDate
            End Get
        End Property
        Private _UTMEastingCoordinate As Integer = -1
        Public Property UTMEastingCoordinate() As Integer Implements IPlot.UTMEastingCoordinate
            Get
                Return _UTMEastingCoordinate
            End Get
            Set(value As Integer)
                Throw New NotImplementedException("UTMEastingCoordinate property setter not implemented.")
            End Set
        End Property
        Private _UTMNorthingCoordinate As Integer = -1
        Public Property UTMNorthingCoordinate() As Integer Implements IPlot.UTMNorthingCoordinate
            Get
                Return _UTMNorthingCoordinate
            End Get
            Set(value As Integer)
                Throw New NotImplementedException("UTMNorthingCoordinate property setter not implemented.")
            End Set
        End Property
        Private _UTMZone As Short = -1S
        Public Property UTMZone() As Short Implements IPlot.UTMZone
            Get
                Return _UTMZone
            End Get
            Set(value As Short)
                Throw New NotImplementedException("UTMZone property setter not implemented.")
            End Set
        End Property

        Private _isDeleted As Boolean = False
        Public ReadOnly Property IsDeleted() As Boolean Implements IMeasurementRecord.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property
        Private _isPurged As Boolean = False
        Public ReadOnly Property IsPurged As Boolean
            Get
                Return _isPurged
            End Get
        End Property
        ''' <summary>
        ''' Set only by OnPropertyChanged, and cleared by Fetch and Save.
        ''' </summary>
        Private _isDirty As Boolean = False
        Public ReadOnly Property IsDirty() As Boolean Implements IMeasurementRecord.IsDirty
            Get
                Return _isDirty
            End Get
        End Property
        ''' <summary>
        ''' Starts True, so an item that was constructed but never loaded counts as new in Save.
        ''' Fetch and Save both clear it.
        ''' </summary>
        Private _isNew As Boolean = True
        Public ReadOnly Property IsNew() As Boolean Implements IMeasurementRecord.IsNew
            Get
                Return _isNew
            End Get
        End Property

        Private _PlotRegen As IPlotRegenList = Nothing
        Public ReadOnly Property PlotRegen As IPlotRegenList Implements IPlot.PlotRegen
            Get
                Return _PlotRegen
            End Get
        End Property
        Private _PlotTrees As IPlotTrees = Nothing
        Public ReadOnly Property PlotTrees As IPlotTrees Implements IPlot.PlotTrees
            Get
                Return _PlotTrees
            End Get
        End Property
        ''' <summary>
        ''' Key: period year; Value: PlotMeasurements object
        ''' </summary>
        Private _PlotMeasurements As New SortedDictionary(Of Integer, Dictionary(Of String, String))
        ''' <summary>
        ''' Returns the live dictionary, not a copy. Edits made through it bypass ChangeMeasurement,
        ''' so they don't set IsDirty, rerun checks or raise events.
        ''' </summary>
        Public ReadOnly Property Measurements As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements IMeasurementRecord.Measurements
            Get
                Return _PlotMeasurements
            End Get
        End Property
        ''' <summary>
        ''' Nothing is stored as an empty string. Both indexers throw KeyNotFoundException when the
        ''' period or field is absent, unlike GetMeasurementForPeriod. The comparison is an exact
        ''' string match, so changing "12" to "12" does nothing, while "12" to "12.0" marks the item
        ''' dirty and raises events.
        ''' </summary>
        Public Sub ChangeMeasurement(periodyear As Integer, fieldname As String, value As String) Implements IMeasurementRecord.ChangeMeasurement
            If value Is Nothing Then value = String.Empty
            If _PlotMeasurements(periodyear)(fieldname).Equals(value) = False Then
                _PlotMeasurements(periodyear)(fieldname) = value
                OnPropertyChanged(fieldname)
            End If
        End Sub
        ''' <summary>
        ''' Lenient read that returns an empty string for an unknown period or field.
        ''' UpdateCalculation relies on this, so a missing PlotMeasKey becomes an empty key
        ''' parameter rather than an exception.
        ''' </summary>
        Public Function GetMeasurementForPeriod(ByVal period As Integer, ByVal fieldName As String) As String Implements IMeasurementRecord.GetMeasurementForPeriod
            If _PlotMeasurements.Keys.Contains(period) = False Then Return String.Empty
            If _PlotMeasurements(period).Keys.Contains(fieldName) = False Then Return String.Empty
            Return _PlotMeasurements(period)(fieldName)
        End Function
        Public Function HasMeasurementPeriod(period As Integer) As Boolean Implements IMeasurementRecord.HasMeasurementPeriod
            If _PlotMeasurements.Keys.Contains(period) = True Then Return True
            Return False
        End Function
        Public Function HasMeasurementField(fieldName As String) As Boolean Implements IMeasurementRecord.HasMeasurementField
            ' Only the highest period year is examined, because SortedDictionary keys ascend. With
            ' years 2015 and 2020, only 2020 is checked. On an empty dictionary, Last throws
            ' InvalidOperationException, so call this only after Load has filled the periods.
            Dim _lastPeriod As Integer = _PlotMeasurements.Keys.Last
            If _PlotMeasurements(_lastPeriod).Keys.Contains(fieldName) = True Then Return True
            Return False
        End Function
        Private ReadOnly _errorCheckedRecordType As ErrorCheckedRecordType = ErrorCheckedRecordType.Plot
        ''' <summary>
        ''' Implemented privately so that the ErrorCheckedRecordType is reachable only through
        ''' IErrorCheckedObject. The public RecordType property serves IMeasurementRecord with a
        ''' different enum.
        ''' </summary>
        Private ReadOnly Property ErrorCheckedObjectRecordType As ErrorCheckedRecordType Implements IErrorCheckedObject.RecordType
            Get
                Return _errorCheckedRecordType
            End Get
        End Property
        Public ReadOnly Property BrokenErrorChecks() As IBrokenErrorCheckRulesCollection Implements IPlot.BrokenErrorChecks, IErrorCheckedObject.BrokenErrorChecks
            Get
                ' Asks the rule set for its current broken rules on every access. Reading it goes
                ' through ErrorCheckRules and so creates the rule set even when checking was
                ' turned off in the constructor.
                Return ErrorCheckRules.GetBrokenErrorCheckRules()
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean Implements IErrorCheckedObject.IsValid
            Get
                ' Re-evaluates BrokenErrorChecks on each call, so the result reflects the latest
                ' CheckRules pass.
                Return BrokenErrorChecks.Count = 0
            End Get
        End Property
        Private Sub AddErrorChecks()
            ' Reading ErrorCheckRules here also instantiates the rule set bound to this item
            ' before the rules are registered into it.
            _Controller.ValidationService.AddErrorChecks(ErrorCheckRules)
        End Sub
        Private UseErrorChecking As Boolean
        Private _ErrorChecks As IErrorCheckRules
        Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
            Get
                ' Created lazily, once per item, with Me as the checked object. This needs
                ' _Controller to be set, otherwise a NullReferenceException results.
                If _ErrorChecks Is Nothing Then _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
                Return _ErrorChecks
            End Get
        End Property

        Friend Sub New(controller As LibraryController, includeErrorChecking As Boolean)
            ' The controller is assigned before AddErrorChecks because creating the rules goes
            ' through _Controller.ValidationService. Passing Nothing with includeErrorChecking
            ' True fails at that point.
            _Controller = controller
            UseErrorChecking = includeErrorChecking
            If UseErrorChecking = True Then AddErrorChecks()
        End Sub
        Friend Function Load(ByVal cn As OleDbConnection, ByVal dr As OleDbDataReader) As Boolean
            ' Precondition: the reader is already positioned on this plot's first row, since Fetch
            ' reads columns before any Read. The result is True when the reader is left on the
            ' first row of another plot, so the caller can build the next item and call Load again
            ' without calling Read. It is False when the rows ran out.
            Dim _rowsRemain As Boolean = Fetch(cn, dr)
            ' A full rule check runs only after all fields and periods are in place, so rules that
            ' span several fields see complete data.
            If UseErrorChecking = True Then ErrorCheckRules.CheckRules()
            Return _rowsRemain
        End Function
        Public Sub Remove() Implements IMeasurementRecord.Remove
            Throw New NotImplementedException("Remove method not implemented.")
        End Sub
        Public Sub Save() Implements IMeasurementRecord.Save
            ' Precedence is purge, then delete, then insert, then update. A loaded item that was
            ' edited through ChangeMeasurement has IsNew False and IsDirty True, so it reaches
            ' Update. A new item that is also deleted matches no branch and does nothing.
            If IsPurged = True And IsNew = False Then
                PurgeMe()
            ElseIf IsDeleted = True And IsNew = False Then
                Delete()
            ElseIf IsNew = True And IsDeleted = False Then
                Insert()
            ElseIf IsNew = False And IsDirty = True Then
                Update()
            Else
                'nothing to see here
            End If
            ' The flags are cleared whichever branch ran, including the empty one, so a second
            ' Save does nothing until another change sets IsDirty.
            _isDirty = False
            _isNew = False
        End Sub
        Private Function Fetch(ByVal cn As OleDbConnection, ByVal dr As OleDbDataReader) As Boolean
            Dim _rowsRemain As Boolean = False
            ' GetOrdinal throws IndexOutOfRangeException for a column the query does not return,
            ' so the select must include every name used here. The typed getters also need
            ' matching column types, for example Int16 for each Short field.
            If dr.IsDBNull(dr.GetOrdinal("PlotID")) = False Then _PlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))
            If dr.IsDBNull(dr.GetOrdinal("PlotKey")) = False Then _PlotKey = dr.GetString(dr.GetOrdinal("PlotKey"))
            If dr.IsDBNull(dr.GetOrdinal("ProjectID")) = False Then _ProjectID = dr.GetGuid(dr.GetOrdinal("ProjectID"))
            If dr.IsDBNull(dr.GetOrdinal("PlotNumber")) = False Then _PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))
            If dr.IsDBNull(dr.GetOrdinal("PlotTypeID")) = False Then _PlotTypeID = dr.GetInt16(dr.GetOrdinal("PlotTypeID"))
            If dr.IsDBNull(dr.GetOrdinal("StateCode")) = False Then _StateCode = dr.GetInt16(dr.GetOrdinal("StateCode"))
            If dr.IsDBNull(dr.GetOrdinal("CountyCode")) = False Then _CountyCode = dr.GetInt16(dr.GetOrdinal("CountyCode"))
            If dr.IsDBNull(dr.GetOrdinal("ManagementUnit")) = False Then _ManagementUnit = dr.GetInt16(dr.GetOrdinal("ManagementUnit"))
            If dr.IsDBNull(dr.GetOrdinal("Compartment")) = False Then _Compartment = dr.GetInt16(dr.GetOrdinal("Compartment"))
            If dr.IsDBNull(dr.GetOrdinal("QuadSheet")) = False Then _QuadSheet = dr.GetInt16(dr.GetOrdinal("QuadSheet"))
            If dr.IsDBNull(dr.GetOrdinal("Elevation")) = False Then _Elevation = dr.GetInt16(dr.GetOrdinal("Elevation"))
            If dr.IsDBNull(dr.GetOrdinal("Aspect")) = False Then _Aspect = dr.GetInt16(dr.GetOrdinal("Aspect"))
            If dr.IsDBNull(dr.GetOrdinal("SlopePercent")) = False Then _SlopePercent = dr.GetInt16(dr.GetOrdinal("SlopePercent"))
            If dr.IsDBNull(dr.GetOrdinal("SlopePosition")) = False Then _SlopePosition = dr.GetInt16(dr.GetOrdinal("SlopePosition"))
            If dr.IsDBNull(dr.GetOrdinal("HabitatType")) = False Then _HabitatType = dr.GetString(dr.GetOrdinal("HabitatType"))
            If dr.IsDBNull(dr.GetOrdinal("Landform")) = False Then _Landform = dr.GetInt16(dr.GetOrdinal("Landform"))
            If dr.IsDBNull(dr.GetOrdinal("SoilCode")) = False Then _SoilCode = dr.GetInt16(dr.GetOrdinal("SoilCode"))
            If dr.IsDBNull(dr.GetOrdinal("UTMNorthingCoordinate")) = False Then _UTMNorthingCoordinate = dr.GetInt32(dr.GetOrdinal("UTMNorthingCoordinate"))
            If dr.IsDBNull(dr.GetOrdinal("UTMEastingCoordinate")) = False Then _UTMEastingCoordinate = dr.GetInt32(dr.GetOrdinal("UTMEastingCoordinate"))
            If dr.IsDBNull(dr.GetOrdinal("UTMZone")) = False Then _UTMZone = dr.GetInt16(dr.GetOrdinal("UTMZone"))
            If dr.IsDBNull(dr.GetOrdinal("PerAcreExpansion")) = False Then _PerAcreExpansion = dr.GetInt16(dr.GetOrdinal("PerAcreExpansion"))
            If dr.IsDBNull(dr.GetOrdinal("Created")) = False Then _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))
            If dr.IsDBNull(dr.GetOrdinal("Updated")) = False Then _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))
            If dr.IsDBNull(dr.GetOrdinal("UpdUser")) = False Then _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))

            ' Must run after _PlotID is assigned, because LoadPeriods compares every row with
            ' PlotID. LoadPeriods also moves the reader past this plot's rows.
            _rowsRemain = LoadPeriods(dr)

            ' Trees reuse the caller's open connection and are keyed by PlotKey. Regeneration gets
            ' only the controller and PlotID.
            _PlotTrees = Global.Quarara.Business.Valsavik.Inventory.PlotTrees.GetPlotTrees(_Controller, _PlotKey, cn)
            _PlotRegen = PlotRegenList.GetPlotRegenList(_Controller, _PlotID)

            ' A freshly loaded item counts as an existing, clean record, so Save will not try to
            ' insert it.
            _isDirty = False
            _isNew = False
            Return _rowsRemain
        End Function
        ''' <summary>
        ''' Do...Loop While handles the current row before the first Read. With rows A/2019, A/2020,
        ''' B/2019 and the reader on the first A row, two periods are added and the function returns
        ''' True with the reader on B. If the data ends after A/2020, it returns False.
        ''' </summary>
        Private Function LoadPeriods(ByVal dr As OleDbDataReader) As Boolean
            Dim _rowsRemain As Boolean = False
            Dim _periodYear As Integer
            Dim _measurements As Dictionary(Of String, String)
            Do
                ' Unlike Fetch, this reads PlotID and ProjectPeriodID with no DBNull check, so
                ' every row needs both values.
                If PlotID.Equals(dr.GetGuid(dr.GetOrdinal("PlotID"))) = True Then
                    'find the period year; a row whose period matches none is skipped
                    Dim _periodFound As Boolean = False
                    For Each _period As ProjectPeriod In _Controller.MeasurementPeriods
                        If _period.PeriodID.Equals(dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))) = True Then
                            _periodYear = _period.PeriodYear
                            _periodFound = True
                            Exit For
                        End If
                    Next
                    ' Continue Do jumps to the Loop While test, so dr.Read still advances past the
                    ' skipped row.
                    If Not _periodFound Then Continue Do
                    _measurements = New Dictionary(Of String, String)
                    ' Add throws ArgumentException when two rows of this plot map to the same
                    ' period year.
                    _PlotMeasurements.Add(_periodYear, _measurements)
                    LoadPeriodMeasurements(dr, _measurements)
                Else
                    _rowsRemain = True
                    Exit Do 'there is a new item in the datareader
                End If
            Loop While dr.Read
            ' Every controller period that has no row for this plot gets every measurement field
            ' set to NO_VALUE. This gives each known period the full field set, so
            ' ChangeMeasurement on such a period does not hit a missing key. With periods 2015 and
            ' 2020 and only a 2020 row, 2015 is filled this way.
            For Each _projectPeriod As ProjectPeriod In _Controller.MeasurementPeriods
                If _PlotMeasurements.ContainsKey(_projectPeriod.PeriodYear) = False Then
                    Dim _emptyMeasurements As New Dictionary(Of String, String)
                    ' Field names come from the reader's schema, so they match the keys of the
                    ' periods that were loaded.
                    For i As Integer = 30 To dr.FieldCount - 1 'remaining fields are measurements, as in LoadPeriodMeasurements
                        _emptyMeasurements.Add(dr.GetName(i), NO_VALUE)
                    Next
                    _PlotMeasurements.Add(_projectPeriod.PeriodYear, _emptyMeasurements)
                End If
            Next
            Return _rowsRemain
        End Function
        Private Sub LoadPeriodMeasurements(ByVal dr As OleDbDataReader, ByVal measurements As Dictionary(Of String, String))
            Dim _fieldName As String = String.Empty
            Dim _fieldValue As String = String.Empty
            ' Columns from index 30 onward are treated as measurements, keyed by column name. A
            ' duplicate column name makes Add throw ArgumentException.
            For i As Integer = 30 To dr.FieldCount - 1 'remaining fields are measurements
                _fieldName = dr.GetName(i)
                If dr.HasRows = True Then
                    If dr.IsDBNull(i) = False Then
                        ' Values that IsDate accepts are reparsed and stored as a short date
                        ' string in the current culture, which drops any time of day. Everything
                        ' else is stored via ToString.
                        If IsDate(dr.GetValue(i)) Then
                            _fieldValue = DateTime.Parse(dr.GetValue(i).ToString).ToShortDateString
                        Else
                            _fieldValue = dr.GetValue(i).ToString
                        End If
                    Else
                        ' A NULL value is stored as NO_VALUE, not as an empty string, so callers
                        ' compare against NO_VALUE to detect missing data.
                        _fieldValue = NO_VALUE
                    End If
                Else
                    _fieldValue = NO_VALUE
                End If
                measurements.Add(_fieldName, _fieldValue)
            Next
        End Sub
        Private Sub Insert()
            Throw New NotImplementedException("Insert method of PlotProcessListItem instance not implemented.")
        End Sub
        Private Sub Update()
            ' Opens its own connection from the controller, which Using disposes even when a
            ' command throws.
            Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                UpdateCalculations(cn)
            End Using
        End Sub
        Private Sub UpdateCalculations(ByVal cn As OleDbConnection)
            'only values entered on the plot border screen modify the plot record
            For Each _periodYear As Integer In _PlotMeasurements.Keys
                Dim _period As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(_periodYear)
                If PlotProcessListItem.MeasurementExistsInPeriod(_Controller, Me, _period) = False Then
                    'currently, no calculations apply to this period
                Else
                    UpdateCalculation(cn, _period)
                End If
            Next
        End Sub
        Private Sub UpdateCalculation(ByVal cn As OleDbConnection, ByVal aperiod As IProjectPeriod)
            Dim retrievalID As Integer = 0
            Using _cmd As OleDbCommand = cn.CreateCommand
                With _cmd
                    .CommandType = CommandType.Text
                    ' The provider matches parameters by position, not by name. The AddWithValue
                    ' calls must therefore follow the declaration order PlotMeasKey,
                    ' CalcSiteIndex, Updated, UpdUser, RetrievalID, and reordering them would
                    ' shift values silently.
                    .CommandText = "PARAMETERS PlotMeasKey Text ( 255 ), CalcSiteIndex Short, Updated DateTime, UpdUser Text ( 255 ), RetrievalID Long; UPDATE PlotMeasurements SET PlotMeasurements.CalcSiteIndex = [CalcSiteIndex], PlotMeasurements.Updated = [Updated], PlotMeasurements.UpdUser = [UpdUser], PlotMeasurements.RetrievalID = [RetrievalID] WHERE(((PlotMeasurements.PlotMeasKey) = [PlotMeasKey]));"
                    .Parameters.AddWithValue("PlotMeasKey", GetMeasurementForPeriod(aperiod.PeriodYear, "PlotMeasKey"))
                    ' The value passed is the string held in the measurements dictionary, not a
                    ' converted number.
                    .Parameters.AddWithValue("CalcSiteIndex", GetMeasurementForPeriod(aperiod.PeriodYear, "CalcSiteIndex"))
                    ' Updated and UpdUser are the values read from the plot row.
                    .Parameters.AddWithValue("Updated", UpdatedDate)
                    .Parameters.AddWithValue("UpdUser", LastUpdateUser)
                    .Parameters.AddWithValue("RetrievalID", retrievalID)
                    ' The affected-row count is discarded. If no row matches PlotMeasKey, nothing
                    ' changes and no error is raised.
                    .ExecuteNonQuery()
                End With
            End Using
        End Sub
        Private Sub Delete()
            Throw New NotImplementedException("ChangeMeasurement method not implemented.")
        End Sub
        Private Sub PurgeMe()
            Throw New NotImplementedException("ChangeMeasurement method not implemented.")
        End Sub
        Private Sub OnPropertyChanged(ByVal fieldname As String)
            ' Dirty is set first, so event handlers already see IsDirty True. Only the rules for
            ' the changed field are rechecked, not the full set.
            _isDirty = True
            If UseErrorChecking = True Then ErrorCheckRules.CheckRules(fieldname)
            RaiseEvent DataChanged()
            ' The measurement field name is reported as the property name, so bindings must listen
            ' for field names rather than property names of this class.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(fieldname))
        End Sub
        ''' <summary>
        ''' Shared, so it can take an explicit controller. It opens and closes its own connection on
        ''' each call. The factory result is cast to PlotQueryDefinition, which raises
        ''' InvalidCastException for any other type. The parameters bind by position: PlotID, then
        ''' PeriodID. It returns True when the query yields at least one row.
        ''' </summary>
        Public Shared Function MeasurementExistsInPeriod(ByVal controller As LibraryController, ByVal aplot As IPlot, ByVal aperiod As IProjectPeriod) As Boolean
            Dim _exists As Boolean = False
            Using _cn As New OleDbConnection(controller.DatabaseConnectionString)
                _cn.Open()
                Using _cmd As OleDbCommand = _cn.CreateCommand
                    With _cmd
                        .CommandType = CommandType.Text
                        .CommandText = CType(controller.QueryDefinitionFactory(aplot), PlotQueryDefinition).PlotMeasurementExistInPeriodText()
                        .Parameters.AddWithValue("PlotID", aplot.PlotID)
                        .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                        Using _dr As OleDbDataReader = .ExecuteReader
                            _exists = _dr.HasRows
                        End Using
                    End With
                End Using
            End Using
            Return _exists
        End Function
    End Class
End Namespace
