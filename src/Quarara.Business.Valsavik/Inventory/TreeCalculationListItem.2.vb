' Holds one tree's measured and calculated values for each measurement period, loads them from a
' data reader that returns one row per tree and period, and writes the calculated values back
' through stored procedures. Load calls Fetch, which reads the tree's identifying columns and then
' LoadPeriods; that method consumes rows while the TreeID matches and fills two year-keyed sorted
' dictionaries of field-name-to-text maps. It then pads every controller period that had no row.
' ChangeCalculatedField edits calculated values, marks the item dirty and raises DataChanged and
' PropertyChanged. Save then picks insert or update from the IsNew, IsDeleted, IsPurged and
' IsDirty flags. Error checking is chosen per instance at construction and re-runs rules after
' loading and after each change.
Imports System.ComponentModel
Imports System.Collections.Generic
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik
Namespace Inventory
 Partial Public Class TreeCalculationListItem
     Implements IProcessListItem, ITree, IErrorCheckedObject
#Region " Declarations "
     ''' <summary>
     ''' Stays Guid.Empty when Fetch finds a null TreeID column; LoadPeriods compares each row's
     ''' TreeID against this value to find where this tree's rows end.
     ''' </summary>
     Private _TreeID As Guid = System.Guid.Empty
     ''' <summary>
     ''' Filled by ThisSpecies, which overwrites it on every read instead of reusing an earlier
     ''' lookup.
     ''' </summary>
     Private _Species As ISpecies
#Region " Period-Based Measurements "
#End Region
     ''' <summary>
     ''' Raised by OnPropertyChanged just before PropertyChanged, after the dirty flag is set and
     ''' the field's rules are checked.
     ''' </summary>
     Public Event DataChanged() Implements IMeasurementRecord.DataChanged
     Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#Region " Validation Declarations "
     ''' <summary>
     ''' Returned through the IErrorCheckedObject.RecordType implementation, RecordType1, and kept
     ''' apart from the measurement record type that RecordType returns.
     ''' </summary>
     Private ReadOnly _errorCheckedRecordType As ErrorCheckedRecordType = ErrorCheckedRecordType.TreeCalculations 'used for business rule violation descriptions
#End Region
#End Region
#Region " Public Functions Checklist "
     ''' <summary>
     ''' ThisSpecies, the lazily built error rules and every database call read _Controller, so a
     ''' controller set here only affects later calls; error rules already built keep whatever they
     ''' were created with.
     ''' </summary>
     Public Sub SetController(controller As ILibraryController) Implements IProcessListItem.SetController
         _Controller = controller
     End Sub
     Public ReadOnly Property RecordType As MeasurementRecordType Implements IMeasurementRecord.RecordType
         Get
             Return _recordType
         End Get
     End Property
     Public ReadOnly Property LifeCycleState As Integer Implements IMeasurementRecord.LifeCycleState
         Get
             Return _TreeLifeCycleState
         End Get
     End Property
     Public Property PlotNumber As Integer Implements IMeasurementRecord.PlotNumber
         Get
             Return _PlotNumber
         End Get
         Set(value As Integer)
             Throw New System.NotImplementedException("PlotNumber property setter not implemented.")
         End Set
     End Property
     Public ReadOnly Property TreeID As Guid Implements ITree.TreeID
         Get
             Return _TreeID
         End Get
     End Property
     Public Property TreeKey As String Implements ITree.TreeKey
         Get
             Return _TreeKey
         End Get
         Set(value As String)
             Throw New System.NotImplementedException("TreeKey property setter not implemented.")
         End Set
     End Property
     Public ReadOnly Property TreePlotKey As String Implements ITree.TreePlotKey
         Get
             Return _TreePlotKey
         End Get
     End Property
     Public Property TreeNumber As Short Implements ITree.TreeNumber
         Get
             Return _TreeNumber
         End Get
         Set(value As Short)
             Throw New System.NotImplementedException("TreeNumber property setter not implemented.")
         End Set
     End Property
     Public Property TreePlotID As System.Guid Implements ITree.TreePlotID
         Get
             Return _TreePlotID
         End Get
         Set(value As System.Guid)
             Throw New System.NotImplementedException("TreePlotID property setter not implemented.")
         End Set
     End Property
     Public Property SpeciesCode As Short Implements ITree.SpeciesCode
         Get
             Return _SpeciesCode
         End Get
         Set(value As Short)
             Throw New System.NotImplementedException("SpeciesCode property setter not implemented.")
         End Set
     End Property
     Public ReadOnly Property SpeciesName As String Implements ITree.SpeciesName
         Get
             Return _SpeciesName
         End Get
     End Property
     ''' <summary>
     ''' Each read calls DefineSpecies with the current controller and SpeciesCode, so the result
     ''' follows the controller set most recently.
     ''' </summary>
     Public ReadOnly Property ThisSpecies As ISpecies Implements ITree.ThisSpecies
         Get
             _Species = DefineSpecies(_Controller, Me.SpeciesCode)
             Return _Species
         End Get
     End Property
     Public ReadOnly Property IsDeleted As Boolean Implements IMeasurementRecord.IsDeleted
         Get
             Return _isDeleted
         End Get
     End Property
     Public ReadOnly Property IsPurged As Boolean Implements IMeasurementRecord.IsPurged
         Get
             Return _isPurged
         End Get
     End Property
     Public ReadOnly Property IsDirty As Boolean Implements IMeasurementRecord.IsDirty
         Get
             Return _isDirty
         End Get
     End Property
     Public ReadOnly Property IsNew As Boolean Implements IMeasurementRecord.IsNew
         Get
             Return _isNew
         End Get
     End Property
     Public ReadOnly Property LastUpdateUser As String Implements IMeasurementRecord.LastUpdateUser
         Get
             Return _UpdUser
         End Get
     End Property
     Public ReadOnly Property UpdatedDate As Date Implements IMeasurementRecord.UpdatedDate
         Get
             Return _UpdDate
         End Get
     End Property
     Public ReadOnly Property CreatedDate As DateTime Implements IMeasurementRecord.CreatedDate
         Get
             Return _CreatedDate
         End Get
     End Property
#End Region
#Region " Public Functions Period-Based Measurements "
     ''' <summary>
     ''' Returns the field itself, so edits made by callers change this item's data without passing
     ''' through OnPropertyChanged and without setting IsDirty.
     ''' </summary>
     Public ReadOnly Property Measurements As System.Collections.Generic.SortedDictionary(Of Integer, System.Collections.Generic.Dictionary(Of String, String)) Implements IMeasurementRecord.Measurements
         Get
             Return _TreeMeasurements
         End Get
     End Property
     ''' <summary>
     ''' Returns String.Empty when either the period year or the field is absent; a field that was
     ''' loaded from a null column, or added when a missing period was padded, holds NO_VALUE and is
     ''' returned as is.
     ''' </summary>
     Public Function GetMeasurementForPeriod(ByVal period As Integer, ByVal fieldName As String) As String Implements IMeasurementRecord.GetMeasurementForPeriod
         If _TreeMeasurements.Keys.Contains(period) = False Then
             Return String.Empty
         Else
             If _TreeMeasurements(period).Keys.Contains(fieldName) = False Then
                 Return String.Empty
             End If
         End If
         Return _TreeMeasurements(period)(fieldName)
     End Function
     ''' <summary>
     ''' True for every period in the controller's MeasurementPeriods once LoadPeriods has run,
     ''' because missing periods are padded.
     ''' </summary>
     Public Function HasMeasurementPeriod(ByVal period As Integer) As Boolean Implements IMeasurementRecord.HasMeasurementPeriod
         If _TreeMeasurements.Keys.Contains(period) Then
             Return True
         End If
         Return False
     End Function
     ''' <summary>
     ''' Checks only the most recent period, because the SortedDictionary keeps its year keys in
     ''' ascending order. For example, with keys 2010, 2015 and 2020, only 2020 is searched. At
     ''' least one period must be present.
     ''' </summary>
     Public Function HasMeasurementField(ByVal fieldName As String) As Boolean Implements IMeasurementRecord.HasMeasurementField
         Dim cPeriod As Integer = _TreeMeasurements.Keys.Last
         If _TreeMeasurements(cPeriod).Keys.Contains(fieldName) Then
             Return True
         End If
         Return False
     End Function
     Public Sub ChangeMeasurement(ByVal periodyear As Integer, ByVal fieldname As String, ByVal value As String) Implements IMeasurementRecord.ChangeMeasurement
         Throw New System.NotImplementedException("ChangeMeasurement method not implemented.")
     End Sub
     ''' <summary>
     ''' dict in dict: year, fieldname, fieldvalue
     ''' </summary>
     Public ReadOnly Property CalculatedPeriods As System.Collections.Generic.SortedDictionary(Of Integer, System.Collections.Generic.Dictionary(Of String, String))
         Get
             Return _TreeCalculatedPeriods
         End Get
     End Property
     ''' <summary>
     ''' Same lookup rules as GetMeasurementForPeriod, applied to the calculated values. For
     ''' example, a period missing from the dictionary gives String.Empty, while a padded period
     ''' gives NO_VALUE.
     ''' </summary>
     Public Function GetCalculationForPeriod(ByVal period As Integer, ByVal fieldName As String) As String
         If _TreeCalculatedPeriods.Keys.Contains(period) = False Then
             Return String.Empty
         Else
             If _TreeCalculatedPeriods(period).Keys.Contains(fieldName) = False Then
                 Return String.Empty
             End If
         End If
         Return _TreeCalculatedPeriods(period)(fieldName)
     End Function
     Public Function HasCalculatedPeriod(ByVal period As Integer) As Boolean
         If _TreeCalculatedPeriods.Keys.Contains(period) Then
             Return True
         End If
         Return False
     End Function
     ''' <summary>
     ''' Like HasMeasurementField, this searches only the highest period year and needs at least one
     ''' calculated period to be present.
     ''' </summary>
     Public Function HasCalculatedField(ByVal fieldName As String) As Boolean
         Dim cPeriod As Integer = _TreeCalculatedPeriods.Keys.Last
         If _TreeCalculatedPeriods(cPeriod).Keys.Contains(fieldName) Then
             Return True
         End If
         Return False
     End Function
     ''' <summary>
     ''' Only fields already present for the period are changed; an unknown field name is silently
     ''' ignored. The period itself must exist, or the indexer throws KeyNotFoundException. Writing
     ''' a value equal to the stored one, for example "12.5" over "12.5", raises no events and
     ''' leaves IsDirty alone.
     ''' </summary>
     Public Sub ChangeCalculatedField(ByVal periodyear As Integer, ByVal fieldname As String, ByVal value As String)
         If _TreeCalculatedPeriods(periodyear).Keys.Contains(fieldname) Then
             ' Keeps stored values non-null, so the Equals calls made on stored values here and in
             ' CalculationPeriodsAreDirty always have an object to call on.
             If value Is Nothing Then
                 value = String.Empty
             End If
             If _TreeCalculatedPeriods(periodyear)(fieldname).Equals(value) = False Then
                 _TreeCalculatedPeriods(periodyear)(fieldname) = value
                 OnPropertyChanged(fieldname)
             End If
         End If
     End Sub
     ''' <summary>
     ''' Copies both levels so that later edits made through ChangeCalculatedField don't reach the
     ''' snapshot. Copying the string references is enough because strings are immutable. The copy
     ''' is cleared first so that a second snapshot doesn't fail on duplicate keys in Add.
     ''' </summary>
     Private Sub MakeCalculationsSnapshot()
         _TreeCalculatedPeriodsCopy.Clear()
         Dim aPeriodNodeCopy As Dictionary(Of String, String)
         Dim Value As String
         For Each period As Integer In _TreeCalculatedPeriods.Keys
             aPeriodNodeCopy = New Dictionary(Of String, String)
             _TreeCalculatedPeriodsCopy.Add(period, aPeriodNodeCopy)
             For Each key As String In _TreeCalculatedPeriods(period).Keys
                 Value = _TreeCalculatedPeriods(period)(key)
                 aPeriodNodeCopy.Add(key, Value)
             Next
         Next
     End Sub
     ''' <summary>
     ''' Walks only the periods and keys held in the snapshot and returns True at the first value
     ''' that differs. Every snapshot period and key must still exist in the live dictionary, or the
     ''' indexer throws.
     ''' </summary>
     Private Function CalculationPeriodsAreDirty() As Boolean
         Dim isDirty As Boolean = False
         For Each period As Integer In _TreeCalculatedPeriodsCopy.Keys
             For Each key As String In _TreeCalculatedPeriodsCopy(period).Keys
                 Dim Value As String = _TreeCalculatedPeriods(period)(key)
                 isDirty = Not _TreeCalculatedPeriodsCopy(period)(key).Equals(Value)
                 If isDirty Then
                     Return isDirty
                 End If
             Next
         Next
         Return isDirty
     End Function

     ''' <summary>
     ''' Opens its own connection instead of using the caller's. A period counts as existing when
     ''' the stored procedure returns at least one row; the row contents are never read.
     ''' </summary>
     Public Shared Function CalculatedExistsInPeriod(ByVal controller As LibraryController, ByVal atree As ITree, ByVal aperiod As ProjectManagement.IProjectPeriod) As Boolean
         Dim exists As Boolean = False
         Using cn As New OleDb.OleDbConnection(controller.DatabaseConnectionString)
             cn.Open()
             Using cmd As OleDb.OleDbCommand = cn.CreateCommand
                 cmd.CommandType = CommandType.StoredProcedure
                 cmd.CommandText = "VALSAVIK_TreeCalculationExistsInPeriod"
                 cmd.Parameters.AddWithValue("TreeID", atree.TreeID)
                 cmd.Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                 Using dr As OleDb.OleDbDataReader = cmd.ExecuteReader
                     exists = dr.HasRows
                 End Using
             End Using
         End Using
         Return exists
     End Function

#End Region
#Region " Public Functions Data Validation "
     ''' <summary>
     ''' Private because the public name RecordType already implements IMeasurementRecord.RecordType
     ''' with a different return type.
     ''' </summary>
     Private ReadOnly Property RecordType1 As ErrorCheckedRecordType Implements IErrorCheckedObject.RecordType
         Get
             Return _errorCheckedRecordType
         End Get
     End Property
     ''' <summary>
     ''' Each read asks the rule set for its current broken rules, building the rule set through
     ''' ErrorCheckRules on first use.
     ''' </summary>
     Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements IErrorCheckedObject.BrokenErrorChecks
         Get
             Return Me.ErrorCheckRules.GetBrokenErrorCheckRules
         End Get
     End Property
     Private Sub AddErrorChecks()
         _Controller.ValidationService.AddErrorChecks(Me.ErrorCheckRules)
     End Sub
     ''' <summary>
     ''' Built once per item by the controller's validation service, which is passed this item, so
     ''' _Controller must already be set on first access.
     ''' </summary>
     Private ReadOnly Property ErrorCheckRules() As IErrorCheckRules
         Get
             If _ErrorChecks Is Nothing Then
                 _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
             End If
             Return _ErrorChecks
         End Get
     End Property
#End Region
#Region " Constructors "
     ''' <summary>
     ''' _Controller is assigned before AddErrorChecks runs, because building the rule set reads the
     ''' controller's validation service.
     ''' </summary>
     Friend Sub New(ByVal controller As LibraryController, ByVal includeErrorChecking As Boolean)
         _Controller = controller
         Me.UseErrorChecking = includeErrorChecking
         If Me.UseErrorChecking Then
             AddErrorChecks()
         End If
     End Sub
     ''' <summary>
     ''' The reader must already be positioned on this tree's first row. Returns True when reading
     ''' stopped on a row that belongs to another tree, and False when the reader ran out of rows.
     ''' Rules are checked once over the fully loaded state.
     ''' </summary>
     Friend Function Load(ByVal dr As OleDb.OleDbDataReader) As Boolean
         Dim segmentDone As Boolean = Fetch(dr)
         If Me.UseErrorChecking Then
             ErrorCheckRules.CheckRules()
         End If
         Return segmentDone
     End Function
#End Region
#Region " Public Subs "
     Public Sub Purge()
         Throw New System.NotImplementedException("Purge method not implemented.")
     End Sub
     Public Sub Remove()
         Throw New System.NotImplementedException("Remove method not implemented.")
     End Sub
     ''' <summary>
     ''' Branches are tried in order: purge, delete, insert, update. An item that is both new and
     ''' deleted matches none of them, so nothing is written and only the flags are reset. If a
     ''' write throws, the flag resets below are skipped, and the item stays dirty or new.
     ''' </summary>
     Public Sub Save()
         If IsPurged AndAlso Not IsNew Then
             PurgeMe()
         ElseIf IsDeleted AndAlso Not IsNew Then
             Delete()
         ElseIf IsNew AndAlso Not IsDeleted Then 'allows for recovery from isdeleted if new and deleted
             Insert()
         ElseIf Not IsNew AndAlso IsDirty Then
             Update()
         End If
         _isDirty = False
         _isNew = False
     End Sub
     ''' <summary>
     ''' Each column is read only when it isn't DBNull, so a null column leaves the field at its
     ''' previous value. Dirty and new are cleared at the end because the state now matches the
     ''' stored rows.
     ''' </summary>
     Private Function Fetch(ByVal dr As OleDb.OleDbDataReader) As Boolean
         If dr.IsDBNull(dr.GetOrdinal("TreeID")) = False Then
             _TreeID = dr.GetGuid(dr.GetOrdinal("TreeID"))
         End If
         If dr.IsDBNull(dr.GetOrdinal("PlotID")) = False Then
             _TreePlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))
         End If
         If dr.IsDBNull(dr.GetOrdinal("PlotNumber")) = False Then
             _PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))
         End If
         If dr.IsDBNull(dr.GetOrdinal("TreeKey")) = False Then
             _TreeKey = dr.GetString(dr.GetOrdinal("TreeKey"))
         End If
         If dr.IsDBNull(dr.GetOrdinal("PlotKey")) = False Then
             _TreePlotKey = dr.GetString(dr.GetOrdinal("PlotKey"))
         End If
         If dr.IsDBNull(dr.GetOrdinal("TreeNumber")) = False Then
             _TreeNumber = dr.GetInt16(dr.GetOrdinal("TreeNumber"))
         End If
         If dr.IsDBNull(dr.GetOrdinal("SpeciesCode")) = False Then
             _SpeciesCode = dr.GetInt16(dr.GetOrdinal("SpeciesCode"))
         End If
         If dr.IsDBNull(dr.GetOrdinal("Created")) = False Then
             _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))
         End If
         If dr.IsDBNull(dr.GetOrdinal("Updated")) = False Then
             _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))
         End If
         If dr.IsDBNull(dr.GetOrdinal("UpdUser")) = False Then
             _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))
         End If
         Dim PlotDone As Boolean = LoadPeriods(dr)
         _isDirty = False
         _isNew = False
         Return PlotDone
     End Function
     ''' <summary>
     ''' Do...Loop While handles the current row before calling Read, because the caller leaves the
     ''' reader on this tree's first row. Rows for one tree must be contiguous, and two rows for the
     ''' same period make Add throw ArgumentException. The first row of another tree is left unread
     ''' so the next item can start on it.
     ''' </summary>
     Private Function LoadPeriods(ByVal dr As OleDb.OleDbDataReader) As Boolean
         Dim PeriodYear As Integer
         Dim reachedNextPlot As Boolean = False
         Do
             Dim PeriodID As Guid
             ' On the first pass this always matches unless the TreeID column was null, because
             ' Fetch has just taken _TreeID from this same row.
             If TreeID.Equals(dr.GetGuid(dr.GetOrdinal("TreeID"))) Then
                 Dim MeasurementsForPeriod As New Dictionary(Of String, String)
                 Dim CalculationsForPeriod As New Dictionary(Of String, String)
                 ' Maps the row's ProjectPeriodID to a period year by scanning the controller's
                 ' periods until the PeriodID matches.
                 For Each p As ProjectManagement.ProjectPeriod In _Controller.MeasurementPeriods
                     PeriodYear = p.PeriodYear
                     PeriodID = p.PeriodID
                     If PeriodID.Equals(dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))) Then
                         LoadPeriodMeasurements(dr, MeasurementsForPeriod)
                         LoadPeriodCalculations(dr, CalculationsForPeriod)
                         Exit For
                     End If
                 Next
                 _TreeMeasurements.Add(PeriodYear, MeasurementsForPeriod)
                 _TreeCalculatedPeriods.Add(PeriodYear, CalculationsForPeriod)
             Else
                 reachedNextPlot = True
                 Exit Do
             End If
         Loop While dr.Read
         ' Pads each controller period that had no row, so that both dictionaries hold the same
         ' years. Padded key names come from the reader's columns, so padded periods share the
         ' keys of the loaded ones.
         For Each p As ProjectManagement.ProjectPeriod In _Controller.MeasurementPeriods
             If _TreeMeasurements.ContainsKey(p.PeriodYear) = False Then
                 Dim emptyDictionary As New Dictionary(Of String, String)
                 For F As Integer = FIRST_MEASUREMENT_FIELD To dr.FieldCount - 1
                     emptyDictionary.Add(dr.GetName(F), NO_VALUE)
                 Next
                 _TreeMeasurements.Add(p.PeriodYear, emptyDictionary)
             End If
         Next
         For Each p As ProjectManagement.ProjectPeriod In _Controller.MeasurementPeriods
             If _TreeCalculatedPeriods.ContainsKey(p.PeriodYear) = False Then
                 Dim emptyDictionary As New Dictionary(Of String, String)
                 For F As Integer = FIRST_CALCULATION_FIELD To 38
                     emptyDictionary.Add(dr.GetName(F), NO_VALUE)
                 Next
                 _TreeCalculatedPeriods.Add(p.PeriodYear, emptyDictionary)
             End If
         Next
         Return reachedNextPlot
     End Function
     ''' <summary>
     ''' Values that IsDate accepts are rewritten as short date text in the current culture, for
     ''' example a DateTime column becomes its date part only. Other values keep their ToString
     ''' text, and null columns become NO_VALUE.
     ''' </summary>
     Private Sub LoadPeriodMeasurements(dr As OleDb.OleDbDataReader, measurements As Dictionary(Of String, String))
         Dim sKey As String = String.Empty
         Dim sValue As String = String.Empty
         For F As Integer = FIRST_MEASUREMENT_FIELD To dr.FieldCount - 1
             sKey = dr.GetName(F)
             If dr.HasRows Then
                 If dr.IsDBNull(F) = False Then
                     If IsDate(dr.GetValue(F)) Then
                         sValue = Date.Parse(dr.GetValue(F).ToString).ToShortDateString
                     Else
                         sValue = dr.GetValue(F).ToString
                     End If
                 Else
                     sValue = NO_VALUE
                 End If
             Else
                 sValue = NO_VALUE
             End If
             measurements.Add(sKey, sValue)
         Next
     End Sub
     ''' <summary>
     ''' Unlike the measurement fields, no date conversion is done here. The text produced is what
     ''' UpdateCalculation later turns back into numbers with CSng.
     ''' </summary>
     Private Sub LoadPeriodCalculations(dr As OleDb.OleDbDataReader, calculations As Dictionary(Of String, String))
         Dim sKey As String = String.Empty
         Dim sValue As String = String.Empty
         For F As Integer = FIRST_CALCULATION_FIELD To 38
             sKey = dr.GetName(F)
             If dr.HasRows Then
                 If dr.IsDBNull(F) = False Then
                     sValue = dr.GetValue(F).ToString
                 Else
                     sValue = NO_VALUE
                 End If
             Else
                 sValue = NO_VALUE
             End If
             calculations.Add(sKey, sValue)
         Next
     End Sub
     ''' <summary>
     ''' Opens one connection and uses it for every period's insert and the follow-up update.
     ''' </summary>
     Private Sub Insert()
         Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
             cn.Open()
             InsertCalculations(cn)
         End Using
     End Sub
     Private Sub Update()
         Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
             cn.Open()
             UpdateCalculations(cn)
         End Using
     End Sub
     ''' <summary>
     ''' Adds a row for every calculated period that has a measurement and then fills in the values. UpdateCalculations
     ''' runs its existence check per period, so it adds nothing twice when this insert has
     ''' succeeded.
     ''' </summary>
     Private Sub InsertCalculations(cn As OleDb.OleDbConnection)
         For Each period As Integer In _TreeCalculatedPeriods.Keys
             If GetMeasurementForPeriod(period, "MeasurementID") = NO_VALUE Then Continue For
             ' Maps the dictionary's year key back to the period object, whose PeriodYear and
             ' PeriodID the insert and the existence check need.
             Dim measPeriod As ProjectManagement.IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(period)
             InsertCalculation(cn, measPeriod)
         Next
         UpdateCalculations(cn)
     End Sub
     Private Sub InsertCalculation(cn As OleDb.OleDbConnection, aperiod As ProjectManagement.IProjectPeriod)
         ' Today holds only the date, with no time of day.
         Dim insDate As Date = Today
         ' The new calculation row reuses the measurement's ID, parsed from its stored text, so
         ' there is one calculation row per measurement; that text must be in a GUID format the
         ' Guid constructor accepts.
         Dim newCalculationID As Guid = New Guid(GetMeasurementForPeriod(aperiod.PeriodYear, "MeasurementID"))
         Using cmd As OleDb.OleDbCommand = cn.CreateCommand
             cmd.CommandType = CommandType.StoredProcedure
             cmd.CommandText = "VALSAVIK_AddTreeCalculation"
             With cmd
                 .Parameters.AddWithValue("TreeCalculationID", newCalculationID)
                 .Parameters.AddWithValue("TreeMeasKey", GetMeasurementForPeriod(aperiod.PeriodYear, "TreeMeasKey"))
                 .Parameters.AddWithValue("CreatedDate", insDate)
                 .ExecuteNonQuery()
             End With
         End Using
     End Sub
     ''' <summary>
     ''' Iterates the measurement years; after LoadPeriods these match the calculated years. Each
     ''' period's existence is checked over a separate connection, a row is inserted if none exists,
     ''' and then the values are always updated.
     ''' </summary>
     Private Sub UpdateCalculations(cn As OleDb.OleDbConnection)
         For Each period As Integer In _TreeMeasurements.Keys
             If GetMeasurementForPeriod(period, "MeasurementID") = NO_VALUE Then Continue For
             Dim measPeriod As ProjectManagement.IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(period)
             If Not CalculatedExistsInPeriod(_Controller, Me, measPeriod) Then
                 InsertCalculation(cn, measPeriod)
             End If
             UpdateCalculation(cn, measPeriod)
         Next
     End Sub
     ''' <summary>
     ''' Every listed calculated field must hold text that CSng can parse in the current culture, or
     ''' the conversion throws before the command runs. OleDb binds parameters by position, so the
     ''' order of the AddWithValue calls must match the stored procedure's parameter list.
     ''' </summary>
     Private Sub UpdateCalculation(cn As OleDb.OleDbConnection, aperiod As ProjectManagement.IProjectPeriod)
         Dim updKey As String = String.Empty
         Dim retrievalId As Integer = 0
         Dim updDate As Date = Today
         Dim updUser As String = "appuser"
         Using cmd As OleDb.OleDbCommand = cn.CreateCommand
             cmd.CommandType = CommandType.StoredProcedure
             With cmd
                 updKey = _Controller.TableInfo.TreeCalculations
                 .CommandText = "VALSAVIK_UpdateTreeCalculation"
                 .Parameters.AddWithValue("TreeMeasKey", GetMeasurementForPeriod(aperiod.PeriodYear, "TreeMeasKey"))
                 .Parameters.AddWithValue("PerAcreExpansion", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "PerAcreExpansion")))
                 .Parameters.AddWithValue("CalcDBH", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcDBH")))
                 .Parameters.AddWithValue("CalcBA", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcBA")))
                 .Parameters.AddWithValue("CalcTotalHeight", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcTotalHeight")))
                 .Parameters.AddWithValue("CalcCUFTHeight", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCUFTHeight")))
                 .Parameters.AddWithValue("CalcCUFTDefect", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCUFTDefect")))
                 .Parameters.AddWithValue("CalcCUFTTopDOB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCUFTTopDOB")))
                 .Parameters.AddWithValue("CalcCUFTGrossVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCUFTGrossVol")))
                 .Parameters.AddWithValue("CalcBDFTHeight", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcBDFTHeight")))
                 .Parameters.AddWithValue("CalcBDFTDefect", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcBDFTDefect")))
                 .Parameters.AddWithValue("CalcBDFTTopDOB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcBDFTTopDOB")))
                 .Parameters.AddWithValue("CalcBDFTGrossVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcBDFTGrossVol")))
                 .Parameters.AddWithValue("CalcFormClass", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcFormClass")))
                 .Parameters.AddWithValue("CalcTreeSDI", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcTreeSDI")))
                 .Parameters.AddWithValue("NormDBH", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormDBH")))
                 .Parameters.AddWithValue("NormBA", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormBA")))
                 .Parameters.AddWithValue("NormTotalHeight", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormTotalHeight")))
                 .Parameters.AddWithValue("NormCUFTHeight", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormCUFTHeight")))
                 .Parameters.AddWithValue("NormCUFTDefect", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormCUFTDefect")))
                 .Parameters.AddWithValue("NormCUFTTopDOB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormCUFTTopDOB")))
                 .Parameters.AddWithValue("NormCUFTGrossVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormCUFTGrossVol")))
                 .Parameters.AddWithValue("NormBDFTHeight", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormBDFTHeight")))
                 .Parameters.AddWithValue("NormBDFTDefect", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormBDFTDefect")))
                 .Parameters.AddWithValue("NormBDFTTopDOB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormBDFTTopDOB")))
                 .Parameters.AddWithValue("NormBDFTGrossVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormBDFTGrossVol")))
                 .Parameters.AddWithValue("NormFormClass", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormFormClass")))
                 .Parameters.AddWithValue("NormTreeSDI", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "NormTreeSDI")))
                 .Parameters.AddWithValue("UpdatedDate", updDate)
                 .Parameters.AddWithValue("UpdUser", updUser)
                 .Parameters.AddWithValue("RetrievalID", retrievalId)
                 .ExecuteNonQuery()
             End With
         End Using
     End Sub
     Private Sub Delete()
         Throw New System.NotImplementedException("ChangeMeasurement method not implemented.")
     End Sub
     Private Sub PurgeMe()
         Throw New System.NotImplementedException("ChangeMeasurement method not implemented.")
     End Sub
     ''' <summary>
     ''' The dirty flag is set and the field's rules are re-checked before either event is raised,
     ''' so handlers see IsDirty as True and up-to-date rule results.
     ''' </summary>
     Private Sub OnPropertyChanged(fieldName As String)
         Dim anEventArgs As System.ComponentModel.PropertyChangedEventArgs = Nothing
         _isDirty = True
         If Me.UseErrorChecking Then
             ErrorCheckRules.CheckRules(fieldName)
         End If
         anEventArgs = New System.ComponentModel.PropertyChangedEventArgs(fieldName)
         RaiseEvent DataChanged()
         RaiseEvent PropertyChanged(Me, anEventArgs)
     End Sub

#End Region

 End Class
End Namespace
