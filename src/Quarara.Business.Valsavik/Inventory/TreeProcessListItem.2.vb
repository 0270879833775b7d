' Holds one tree read from the inventory database, with its field values per measurement period
' and its calculated values per period, each kept as a SortedDictionary keyed by period year whose
' values map field name to text. Load fills the item from a reader already on the tree's first
' row. Fetch reads the tree columns, then LoadPeriods consumes every following row for the same
' tree and pads periods that have no row with "-1" values. After that the error-check rules run,
' if they were enabled at construction. Save picks purge, delete, insert or update from the status
' flags, and insert and update write only calculation rows through stored procedures. Whether an
' update writes anything depends on a snapshot of the calculated values.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Valsavik.ProjectManagement

Namespace Inventory

    Partial Public Class TreeProcessListItem
        Implements IProcessListItem, ITree, IErrorCheckedObject

        Public Event DataChanged() Implements IMeasurementRecord.DataChanged
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Replaces the controller whose connection string, measurement periods and validation
        ''' service every later load, save and species lookup uses.
        ''' </summary>
        Public Sub SetController(controller As ILibraryController) Implements Core.IProcessListItem.SetController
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

        ' Plot number property of the tree
        Public Property PlotNumber() As Integer Implements ITree.PlotNumber
            Get
                Return _PlotNumber
            End Get
            Set(ByVal Value As Integer)
                Throw New NotImplementedException("PlotNumber property setter not implemented.")
            End Set
        End Property
        ' Tree ID property of the tree
        Public ReadOnly Property TreeID() As Guid Implements ITree.TreeID
            Get
                Return _TreeID
            End Get
        End Property
        ' Tree key property of the tree
        Public Property TreeKey() As String Implements ITree.TreeKey
            Get
                Return _TreeKey
            End Get
            Set(ByVal Value As String)
                Throw New NotImplementedException("TreeKey property setter not implemented.")
            End Set
        End Property
        Public ReadOnly Property TreePlotKey() As String
            Get
                Return _TreePlotKey
            End Get
        End Property
        ' Tree number property of the tree
        Public Property TreeNumber() As Short Implements ITree.TreeNumber
            Get
                Return _TreeNumber
            End Get
            Set(ByVal Value As Short)
                Throw New NotImplementedException("TreeNumber property setter not implemented.")
            End Set
        End Property
        ' Plot ID property of the tree
        Public Property TreePlotID() As Guid Implements ITree.TreePlotID
            Get
                Return _TreePlotID
            End Get
            Set(ByVal Value As Guid)
                Throw New NotImplementedException("TreePlotID property setter not implemented.")
            End Set
        End Property
        ' Species code property of the tree
        Public Property SpeciesCode() As Short Implements Core.IProcessListItem.SpeciesCode
            Get
                Return _SpeciesCode
            End Get
            Set(ByVal Value As Short)
                Throw New NotImplementedException("SpeciesCode property setter not implemented.")
            End Set
        End Property
        ' Species name property of the tree
        Public ReadOnly Property SpeciesName() As String Implements Core.IProcessListItem.SpeciesName
            Get
                Return _SpeciesName
            End Get
        End Property
        Public ReadOnly Property ThisSpecies As ISpecies Implements Core.IProcessListItem.ThisSpecies
            Get
                ' A new species object is built from the controller and the current species code
                ' on every read, and the latest one is cached in _Species, so the result follows
                ' whichever controller was last set.
                _Species = NewSpecies.DefineSpecies(_Controller,SpeciesCode)
                Return _Species
            End Get
        End Property

#Region "Editor status properties and methods"

        Public ReadOnly Property IsDeleted As Boolean Implements Core.IProcessListItem.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property

        Public ReadOnly Property IsPurged As Boolean Implements Core.IProcessListItem.IsPurged
            Get
                Return _isPurged
            End Get
        End Property

        Public ReadOnly Property IsDirty As Boolean Implements Core.IProcessListItem.IsDirty
            Get
                Return _isDirty
            End Get
        End Property

        Public ReadOnly Property IsNew As Boolean Implements Core.IProcessListItem.IsNew
            Get
                Return _isNew
            End Get
        End Property

#End Region

#Region "CreationDate"
        ' the ID of the user record
        Public ReadOnly Property LastUpdateUser() As String Implements IMeasurementRecord.LastUpdateUser
            Get
                Return _UpdUser
            End Get
        End Property
        Public ReadOnly Property UpdatedDate() As Date Implements IMeasurementRecord.UpdatedDate
            Get
                Return _UpdDate
            End Get
        End Property
        ' created date of the tree 
        Public ReadOnly Property CreatedDate() As Date Implements IMeasurementRecord.CreatedDate
            Get
                Return _CreatedDate
            End Get
        End Property
#End Region

#Region " Treemeasurment Methods "

        ' The traditional treeMeasurements
        Public ReadOnly Property Measurements() As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements IMeasurementRecord.Measurements
            Get
                ' Returns the dictionary held by this item itself, so a caller's changes to it are
                ' seen here and by Save. Periods that had no row in the reader hold "-1" for every
                ' field.
                Return _TreeMeasurements
            End Get
        End Property

        ''' <summary>
        ''' Returns the stored text for a field in a period year, or an empty string when either the
        ''' year or the field is absent. A null or missing database value was stored as "-1" at load
        ''' time, so it comes back as "-1" rather than empty.
        ''' </summary>
        Public Function GetMeasurementForPeriod(period As Integer, fieldName As String) As String Implements IMeasurementRecord.GetMeasurementForPeriod
            If Not _TreeMeasurements.Keys.Contains(period) Then
                Return String.Empty
            Else If Not _TreeMeasurements(period).Keys.Contains(fieldName) Then
                    Return String.Empty
            End If

            Return _TreeMeasurements(period)(fieldName)
        End Function

        Public Function HasMeasurementPeriod(period As Integer) As Boolean Implements IMeasurementRecord.HasMeasurementPeriod
            If _TreeMeasurements.Keys.Contains(period) Then
                Return True
            End If

            Return False
        End Function

        Public Function HasMeasurementField(fieldName As String) As Boolean Implements IMeasurementRecord.HasMeasurementField
            ' Only the highest period year is checked, because SortedDictionary keys enumerate in
            ' ascending order; Last throws InvalidOperationException when no period is loaded.
            Dim period As Integer = _TreeMeasurements.Keys.Last()
            If _TreeMeasurements(period).Keys.Contains(fieldName) Then
                Return True
            End If

            Return False
        End Function

        Public Sub ChangeMeasurement(periodYear As Integer, fieldName As String, value As String) Implements ITreeMeasurement_Base.ChangeMeasurement
            Throw New NotImplementedException("ChangeMeasurement method not implemented.")
        End Sub

        ' calculated measurements

        Public ReadOnly Property CalculatedPeriods() As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements ITreeMeasurements.CalculatedPeriods
            Get
                Return _TreeCalculatedPeriods
            End Get

        End Property

        ' Gets the calculated measurements for a specific period
        Public Function GetCalculationForPeriod(period As Integer, fieldName As String) As String Implements IMeasurementRecord.GetCalculationForPeriod
            ' Same lookup as GetMeasurementForPeriod but over the calculated values; an empty
            ' string means the year or the field is absent.
            If Not _TreeCalculatedPeriods.Keys.Contains(period) Then
                Return String.Empty
            Else If Not _TreeCalculatedPeriods(period).Keys.Contains(fieldName) Then
                    Return String.Empty
            End If

            Return _TreeCalculatedPeriods(period)(fieldName)
        End Function

        Public Function HasCalculatedPeriod(period As Integer) As Boolean Implements IMeasurementRecord.HasCalculatedPeriod

            If _TreeCalculatedPeriods.Keys.Contains(period) Then
                Return True
            Else
                Return False
            End If

        End Function

        Public Function HasCalculatedField(fieldName As String) As Boolean Implements IMeasurementRecord.HasCalculatedField
            ' As with HasMeasurementField, only the last (highest) calculated period year is
            ' checked, and an empty dictionary makes Last throw.
            Dim period As Integer = _TreeCalculatedPeriods.Keys.Last()
            If _TreeCalculatedPeriods(period).Keys.Contains(fieldName) Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Sub ChangeCalculatedField(periodyear As Integer, fieldname As String, value As String) Implements ITreeMeasurement_Base.ChangeCalculatedField
            ' Nothing is stored as an empty string, so the Equals comparison below and later
            ' snapshot comparisons never meet Nothing.
            If value Is Nothing Then
                value = String.Empty
            End If
            ' Both the period year and the field must already exist, because the current value is
            ' read before writing and a missing key throws KeyNotFoundException. The item is
            ' marked dirty only when the text changes; for example, writing "12.5" over "12.5"
            ' leaves IsDirty as it was.
            If Not _TreeCalculatedPeriods(periodyear)(fieldname).Equals(value) Then
                _TreeCalculatedPeriods(periodyear)(fieldname) = value
                _isDirty = True
            End If


        End Sub
        ''' <summary>
        ''' Copies the calculated values into fresh per-period dictionaries, so later edits through
        ''' ChangeCalculatedField do not reach the copy. Update compares against this copy and takes
        ''' a new one after writing.
        ''' </summary>
        Private Sub MakeCalculationsSnapshot()
            _TreeCalculatedPeriodsCopy.Clear()

            For Each lyr As Integer In _TreeCalculatedPeriods.Keys
                Dim lyrdic As New Dictionary(Of String, String)
                _TreeCalculatedPeriodsCopy.Add(lyr, lyrdic)

                For Each lkey As String In _TreeCalculatedPeriods(lyr).Keys
                    Dim lvalue As String = _TreeCalculatedPeriods(lyr)(lkey)
                    lyrdic.Add(lkey, lvalue)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Compares each field in the snapshot with its current value and returns at the first
        ''' difference. Only keys in the snapshot are checked: an empty snapshot gives False, and a
        ''' snapshot key missing from the current values throws KeyNotFoundException. Example: a
        ''' snapshot holding "3.1" for a field in 2020 against a current "3.4" gives True at that
        ''' field.
        ''' </summary>
        Private Function CalculationPeriodsAreDirty() As Boolean
            Dim calcPeriodsChanged As Boolean = False
            For Each lyr As Integer In _TreeCalculatedPeriodsCopy.Keys
                For Each lkey As String In _TreeCalculatedPeriodsCopy(lyr).Keys
                    Dim lval As String = _TreeCalculatedPeriods(lyr)(lkey)
                    calcPeriodsChanged = Not _TreeCalculatedPeriodsCopy(lyr)(lkey).Equals(lval)
                    If calcPeriodsChanged Then
                        Return calcPeriodsChanged
                    End If
                Next
            Next
            Return calcPeriodsChanged
        End Function

        ''' <summary>
        ''' Opens its own connection, separate from any the caller holds, and returns True when the
        ''' procedure returns at least one row for the tree and period. UpdateCalculations uses this
        ''' to decide whether a calculation row must be inserted before updating it.
        ''' </summary>
        Public Shared Function CalculatedExistsInPeriod(controller As LibraryController, atree As ITree, aperiod As IProjectPeriod) As Boolean
            Dim retVal As Boolean = False
            Using cn As New OleDbConnection(controller.DatabaseConnectionString)
                cn.Open()
                Using cmd As OleDbCommand = cn.CreateCommand
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = "VALSAVIK_TreeCalculationExistsInPeriod"
                    cmd.Parameters.AddWithValue("TreeID", atree.TreeID)
                    cmd.Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                    Using dr As OleDbDataReader = cmd.ExecuteReader
                        retVal = dr.HasRows
                    End Using

                End Using
            End Using

            Return retVal

        End Function
#End Region


        ''' <summary>
        ''' Implemented privately, so this value is reachable only through an IErrorCheckedObject
        ''' reference.
        ''' </summary>
        Private ReadOnly Property IErrorCheckedObject_RecordType As ErrorCheckedRecordType Implements IErrorCheckedObject.RecordType
            Get
                Return _errorCheckedRecordType
            End Get
        End Property
        Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements IErrorCheckedObject.BrokenErrorChecks
            Get
                ' Reading this creates the rule set on first use, even when error checking was not
                ' requested at construction.
                Return ErrorCheckRules.GetBrokenErrorCheckRules
            End Get
        End Property

        Private Sub AddErrorChecks()
            ' Registers the validation service's checks on the lazily created rule set;
            ' _Controller must already be set.
            CType(_Controller.ValidationService, IValidationService).AddErrorChecks(ErrorCheckRules)
        End Sub
        Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
            Get
                ' Created once per item from the controller's validation service, then reused by
                ' AddErrorChecks, Load and BrokenErrorChecks.
                If _ErrorChecks Is Nothing Then
                    _ErrorChecks = CType(_Controller.ValidationService, IValidationService).NewErrorCheckRules(Me)
                End If
                Return _ErrorChecks
            End Get
        End Property
        ''' <summary>
        ''' Set only by the constructor; it decides whether rules are registered there and checked
        ''' again after each Load.
        ''' </summary>
        Dim UseErrorChecking As Boolean

        Friend Sub New(controller As LibraryController, includeErrorChecking As Boolean)
            ' The controller has to be assigned before AddErrorChecks, which reads its validation
            ' service.
            _Controller = controller
            UseErrorChecking = includeErrorChecking
            If UseErrorChecking Then
                AddErrorChecks()
            End If

        End Sub

        ''' <summary>
        ''' The reader must already be on this tree's first row. Rules are checked after Fetch so
        ''' they see the loaded values. The result is LoadPeriods' flag: True when the reader
        ''' stopped on another tree's row and still sits on it.
        ''' </summary>
        Friend Function Load(dr As OleDbDataReader) As Boolean
            Dim isMultiplePeriods As Boolean = Fetch(dr)
            If UseErrorChecking Then
                ErrorCheckRules.CheckRules()
            End If
            Return isMultiplePeriods
        End Function

        Public Sub Purge() Implements IMeasurementEditorItem.Purge
            Throw New NotImplementedException("Purge method not implemented.")
        End Sub

        Public Sub Remove() Implements IMeasurementEditorItem.Remove
            Throw New NotImplementedException("Remove method not implemented.")
        End Sub

        Public Sub Save() Implements IMeasurementEditorItem.Save
            ' The branches are tried in this order, so purge wins over delete, and delete wins
            ' over insert or update. A new item that is deleted matches no branch and is never
            ' written, while a new item that is purged but not deleted is inserted. Both flags are
            ' cleared afterwards whichever branch ran.
            If IsPurged AndAlso Not IsNew Then
                PurgeMe()
            ElseIf IsDeleted AndAlso Not IsNew Then
                Delete()
            ElseIf IsNew AndAlso Not IsDeleted Then
                Insert()
            ElseIf Not IsNew AndAlso IsDirty Then
                Me.Update()
            End If
            _isDirty = False
            _isNew = False
        End Sub

        Private Function Fetch(dr As OleDbDataReader) As Boolean

            ' Each column is read only when it is not null, so a null leaves the field at its
            ' prior value. TreeID has to be read before LoadPeriods, which compares each row's ID
            ' against it.
            If Not dr.IsDBNull(dr.GetOrdinal("TreeID")) Then _TreeID = dr.GetGuid(dr.GetOrdinal("TreeID"))
            If Not dr.IsDBNull(dr.GetOrdinal("PlotID")) Then _TreePlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))
            If Not dr.IsDBNull(dr.GetOrdinal("PlotNumber")) Then _PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))
            If Not dr.IsDBNull(dr.GetOrdinal("TreeKey")) Then _TreeKey = dr.GetString(dr.GetOrdinal("TreeKey"))
            If Not dr.IsDBNull(dr.GetOrdinal("PlotKey")) Then _TreePlotKey = dr.GetString(dr.GetOrdinal("PlotKey"))
            If Not dr.IsDBNull(dr.GetOrdinal("TreeNumber")) Then _TreeNumber = dr.GetInt16(dr.GetOrdinal("TreeNumber"))
            If Not dr.IsDBNull(dr.GetOrdinal("SpeciesCode")) Then _SpeciesCode = dr.GetInt16(dr.GetOrdinal("SpeciesCode"))
            If Not dr.IsDBNull(dr.GetOrdinal("Created")) Then _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))
            If Not dr.IsDBNull(dr.GetOrdinal("Updated")) Then _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))
            If Not dr.IsDBNull(dr.GetOrdinal("UpdUser")) Then _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))

            Dim isMultiplePeriods As Boolean = False
            isMultiplePeriods = LoadPeriods(dr)

            ' Loading resets the status, so a freshly read tree is neither new nor dirty.
            _isDirty = False
            _isNew = False

            Return isMultiplePeriods

        End Function

        ''' <summary>
        ''' Consumes consecutive rows sharing this tree's TreeID, one row per period. Example: the
        ''' reader holds rows for tree A in the periods of 2015 and 2020, then a row for tree B. The
        ''' first two rows are stored under 2015 and 2020. The third has another ID, so the loop
        ''' exits with True and leaves the reader on B's row. If the rows run out first, the result
        ''' is False.
        ''' </summary>
        Private Function LoadPeriods(dr As OleDbDataReader) As Boolean
            Dim isMultiplePeriods As Boolean = False

            Do
                ' loading periods for the measurement
                Dim currentRecordID As Guid = TreeID
                If currentRecordID.Equals(dr.GetGuid(dr.GetOrdinal("TreeID"))) Then
                    Dim lastperiodyr As Integer
                    Dim lperiodmeas As New Dictionary(Of String, String)
                    ' Finds the configured period whose PeriodID matches the row's ProjectPeriodID
                    ' and stores the row under that period's year. A second row mapping to the
                    ' same year makes Add throw ArgumentException.
                    For Each lperiod As ProjectPeriod In _Controller.MeasurementPeriods
                        lastperiodyr = lperiod.PeriodYear
                        currentRecordID = lperiod.PeriodID
                        If currentRecordID.Equals(dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))) Then
                            LoadPeriodMeasurements(dr, lperiodmeas)

                            Exit For
                        End If
                    Next

                    _TreeMeasurements.Add(lastperiodyr, lperiodmeas)

                Else

                    isMultiplePeriods = True
                    Exit Do
                End If
            Loop While dr.Read()

            ' Each configured period with no row gets an entry holding "-1" for every column from
            ' FIRST_MEASUREMENT_FIELD onward, so lookups by year find every configured period.
            For Each lperiod As ProjectPeriod In _Controller.MeasurementPeriods
                If Not _TreeMeasurements.ContainsKey(lperiod.PeriodYear) Then
                    Dim lperiodmeas As New Dictionary(Of String, String)
                    For lfld As Integer = FIRST_MEASUREMENT_FIELD To dr.FieldCount - 1
                        lperiodmeas.Add(dr.GetName(lfld), "-1")
                    Next
                    _TreeMeasurements.Add(lperiod.PeriodYear, lperiodmeas)
                End If

            Next
            Return isMultiplePeriods
        End Function

        ''' <summary>
        ''' Runs one stored-procedure call per configured period on the caller's open connection and
        ''' stores the result under that period's year. Add throws if a year is already present, so
        ''' this must run on an empty dictionary.
        ''' </summary>
        Private Sub LoadCalculations(cn As OleDbConnection, treeID As Guid)

            For Each lperiod As ProjectPeriod In _Controller.MeasurementPeriods
                Dim lperiodmeas As New Dictionary(Of String, String)
                _TreeCalculatedPeriods.Add(lperiod.PeriodYear, lperiodmeas)
                Using cmd As OleDbCommand = cn.CreateCommand
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = "VALSAVIK_GetTreeCalculationsForPeriodbyID"
                    cmd.Parameters.AddWithValue("TreeID", treeID)
                    cmd.Parameters.AddWithValue("PeriodID", lperiod.PeriodID)
                    Using dr2 As OleDbDataReader = cmd.ExecuteReader
                        LoadPeriodCalculations(dr2, lperiodmeas)
                    End Using

                End Using

            Next
        End Sub

        Private Sub LoadPeriodMeasurements(dr As OleDbDataReader, measurements As Dictionary(Of String, String))
            Dim lfieldname As String = String.Empty
            Dim lfieldvalue As String = String.Empty

            ' Each column from FIRST_MEASUREMENT_FIELD onward is stored under its column name, and
            ' a null becomes "-1". Values that IsDate accepts are parsed again and written with
            ' ToShortDateString, so their text follows the current culture's short date pattern.
            For lfld As Integer = FIRST_MEASUREMENT_FIELD To dr.FieldCount - 1
                lfieldname = dr.GetName(lfld)
                If dr.HasRows Then
                    If Not dr.IsDBNull(lfld) Then
                        If IsDate(dr.GetValue(lfld)) Then
                            lfieldvalue = Date.Parse(dr.GetValue(lfld).ToString).ToShortDateString()
                        Else
                            lfieldvalue = dr.GetValue(lfld).ToString()
                        End If
                    Else
                        lfieldvalue = "-1"
                    End If
                Else
                    lfieldvalue = "-1"
                End If
                measurements.Add(lfieldname, lfieldvalue)
            Next

        End Sub

        ''' <summary>
        ''' Only the first row of the result is read. When there is none, HasRows is False and every
        ''' column name still gets "-1". Unlike the measurements, all columns from 0 are kept and
        ''' dates are not reformatted.
        ''' </summary>
        Private Sub LoadPeriodCalculations(dr As OleDbDataReader, calculations As Dictionary(Of String, String))
            Dim lfieldname As String = String.Empty
            Dim lfieldvalue As String = String.Empty

            Dim lfld As Integer = 0
            dr.Read()
            For lfld = 0 To dr.FieldCount - 1
                lfieldname = dr.GetName(lfld)
                If dr.HasRows Then
                    If Not dr.IsDBNull(lfld) Then
                        lfieldvalue = dr.GetValue(lfld).ToString()
                    Else
                        lfieldvalue = "-1"
                    End If
                Else
                    lfieldvalue = "-1"
                End If
                calculations.Add(lfieldname, lfieldvalue)
            Next

        End Sub

        Private Sub Insert()

            ' Writes calculation rows only, all on the one connection opened here.
            Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                InsertCalculations(cn)

            End Using

        End Sub
        Private Sub Update()
            Dim calcsChanged As Boolean = _isDirty
            ' Writes only when a calculated value differs from the snapshot, so IsDirty on its own
            ' causes no write here.
            If CalculationPeriodsAreDirty() Then
                Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                    cn.Open()
                    UpdateCalculations(cn)

                End Using

                MakeCalculationsSnapshot()
            End If
        End Sub
        Private Sub InsertCalculations(cn As OleDbConnection)

            ' Step through each period adding a measurement

            For Each lyr As Integer In _TreeCalculatedPeriods.Keys()
                ' GetPeriodForYear maps each dictionary year key back to its period. Each of those
                ' periods gets a new calculation row, and UpdateCalculations then fills in the
                ' values.
                Dim aperiod As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(lyr)
                InsertCalculation(cn, aperiod)

            Next


            'Step through each period updating the calculations
            UpdateCalculations(cn)

        End Sub

        ''' <summary>
        ''' A new GUID becomes the row's ID on every call. These parameters carry only keys and
        ''' audit values; UpdateCalculation writes the calculated fields. OleDb binds
        ''' stored-procedure parameters by position, so the order of these calls must match the
        ''' procedure.
        ''' </summary>
        Private Sub InsertCalculation(cn As OleDbConnection, aperiod As IProjectPeriod)
            Dim thisCalculationID As Guid = Guid.NewGuid
            Using cmd As OleDbCommand = cn.CreateCommand
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = "VALSAVIK_AddTreeCalculation"
                With cmd
                    .Parameters.AddWithValue("TreeCalculationID", thisCalculationID)
                    .Parameters.AddWithValue("TreeID", _TreeID)
                    .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                    .Parameters.AddWithValue("PeriodNumber", aperiod.Number)
                    .Parameters.AddWithValue("CreatedDate", CreatedDate)
                    .Parameters.AddWithValue("UpdatedDate", UpdatedDate)
                    .Parameters.AddWithValue("UpdUser", LastUpdateUser)

                    .ExecuteNonQuery()
                End With
            End Using
        End Sub

        ''' <summary>
        ''' Iterates the measurement period years rather than the calculated ones. For each year, a
        ''' missing calculation row is inserted first and the row is then updated; the existence
        ''' check runs on its own connection.
        ''' </summary>
        Private Sub UpdateCalculations(cn As OleDbConnection)

            'step through each period, and update the measurements
            For Each lyr As Integer In _TreeMeasurements.Keys
                Dim aperiod As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(lyr)

                If Not CalculatedExistsInPeriod(_Controller, me, aperiod) Then
                    ' There needs to be a Compute Record inserted here
                    InsertCalculation(cn, aperiod)
                End If

                '   Then do the update

                UpdateCalculation(cn, aperiod)

            Next

        End Sub

        Private Sub UpdateCalculation(cn As OleDbConnection, aperiod As IProjectPeriod)
            Dim RetrievalID As Integer = 0
            Dim tblname As String = String.Empty
            Using cmd As OleDbCommand = cn.CreateCommand
                cmd.CommandType = CommandType.StoredProcedure
                With cmd
                    ' The calculation table name tells TableInfo which of the period's calculated
                    ' fields to add as parameters. They go between PeriodNumber and the audit
                    ' values, and because OleDb binds by position this order must match the
                    ' procedure. RetrievalID is always passed as 0.
                    tblname = _Controller.TableInfo.TreeCalculations
                    .CommandText = "VALSAVIK_UpdateTreeCalculation"
                    .Parameters.AddWithValue("TreeID", _TreeID)
                    .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                    .Parameters.AddWithValue("PeriodNumber", aperiod.Number)
                    _Controller.TableInfo.AddParameters(_TreeCalculatedPeriods, cmd, tblname, aperiod.PeriodYear)
                    .Parameters.AddWithValue("CreatedDate", CreatedDate)
                    .Parameters.AddWithValue("UpdatedDate", UpdatedDate)
                    .Parameters.AddWithValue("UpdUser", LastUpdateUser)
                    .Parameters.AddWithValue("RetrievalID", RetrievalID)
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

    End Class

End Namespace
