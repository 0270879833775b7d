' Holds one tree's identifying data and, for each measurement period year, a map of measurement
' values and a map of calculated values. Both maps are filled from a shared OleDbDataReader and
' written back as calculation rows through stored procedures. Load calls Fetch, which reads the
' tree's own columns and then hands off to LoadPeriods. LoadPeriods consumes consecutive rows for
' the same tree, then leaves the reader on the next tree's row and reports whether one exists.
' ChangeMeasurement and ChangeCalculatedField mark the item dirty, optionally check that field's
' rules and raise DataChanged and PropertyChanged. Save picks one path from the new, dirty,
' deleted and purged flags, and both Insert and Update finish in UpdateCalculations.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Valsavik.[Shared]

Namespace Inventory
''' <summary>
''' Represents a tree measurement list item and holds specific measurement data
''' </summary>
Partial Public Class TreeCalculationListItem
    Implements IProcessListItem
    Implements ITree


#Region " Class Members "
    ' Object references:
    Private _Controller As LibraryController = Nothing

    ' Variables
    Private _recordType As MeasurementRecordType = MeasurementRecordType.Tree
    ''' <summary>
    ''' These fields keep their initial values when the matching reader column is null, because
    ''' Fetch assigns only the columns that are not null.
    ''' </summary>
    Private _PlotNumber As Integer = 0
    Private _TreeID As Guid = Guid.Empty
    Private _TreeKey As String = ""
    Private _TreePlotKey As String = ""
    Private _TreeNumber As Short = 0
    Private _TreePlotID As Guid = Guid.Empty
    Private _SpeciesCode As Short = 0
    Private _SpeciesName As String = "N/A"
    Private _isValid As Boolean = False
    Private _isSavable As Boolean = False
    Private _isDeleted As Boolean = False
    Private _isPurged As Boolean = False

    Private _isDirty As Boolean = False
    ''' <summary>
    ''' Starts True, so Save inserts an item that was constructed but never loaded; Fetch and Save
    ''' both clear it.
    ''' </summary>
    Private _isNew As Boolean = True

    Private _UpdUser As String = "N/A"
    Private _UpdDate As Date = Today
    Private _CreatedDate As Date = Today

    ''' <summary>
    ''' Maps each period year to a dictionary of column name to text value for the measurement
    ''' columns. After Load, every controller period has an entry, and periods without a row are
    ''' padded with NO_VALUE for each column.
    ''' </summary>
    Private _TreeMeasurements As New SortedDictionary(Of Integer, Dictionary(Of String, String))
    ''' <summary>
    ''' Has the same shape as _TreeMeasurements but holds the calculation columns; UpdateCalculation
    ''' reads these texts back as Single parameters.
    ''' </summary>
    Private _TreeCalculatedPeriods As New SortedDictionary(Of Integer, Dictionary(Of String, String))
    Private _TreeCalculatedPeriodsCopy As New SortedDictionary(Of Integer, Dictionary(Of String, String))

    Private _errorCheckedRecordType As ErrorCheckedRecordType = _
        Quarara.Business.Validation.Valsavik.ErrorCheckedRecordType.TreeCalculation

    Private _TreeLifeCycleState As Integer
    Private _Species As ISpecies

    ' Error checking
    Private _ErrorChecks As IErrorCheckRules
    ''' <summary>
    ''' Set once in the constructor. When False, no checks are added, and neither Load nor
    ''' OnPropertyChanged runs rule checks.
    ''' </summary>
    Private UseErrorChecking As Boolean

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Creates an instance of the TreeCalculationListItem class
    ''' </summary>
    ''' <param name="controller">The LibraryController to which the tree belongs</param>
    Friend Sub New(ByVal controller As LibraryController, ByVal includeErrorChecking As Boolean)
        ' The controller must be stored before AddErrorChecks runs, because ErrorCheckRules
        ' reaches the validation service through it.
        _Controller = controller
        UseErrorChecking = includeErrorChecking
        If UseErrorChecking Then
            AddErrorChecks()
        End If
    End Sub

    ''' <summary>
    ''' The reader must already be positioned on this tree's first row. Rules are checked once,
    ''' after every period is loaded, so they see the complete data. A True result means the reader
    ''' now sits on another tree's row, ready for the next item's Load; False means the reader has
    ''' no more rows.
    ''' </summary>
    Friend Function Load(ByVal dr As OleDbDataReader) As Boolean
        Dim hasMore As Boolean = Fetch(dr)
        If UseErrorChecking Then ErrorCheckRules.CheckRules()
        Return hasMore
    End Function

#End Region

#Region "Public Methods and Properties"

#Region "ProcessListItem Interface"
    Public Sub Purge() Implements ITree.Purge
        Throw New NotImplementedException("Purge method not implemented.")
    End Sub

    Public Sub Remove() Implements IMeasurementRecord.Remove
        Throw New NotImplementedException("Remove method not implemented.")
    End Sub

    ''' <summary>
    ''' The branches are exclusive and tested in this order. A purged existing item is therefore
    ''' never also deleted or updated, and a new item marked deleted is neither inserted nor
    ''' updated. Both flags are reset afterwards in every case, so the item counts as stored and
    ''' clean even when no branch ran.
    ''' </summary>
    Public Sub Save() Implements IMeasurementRecord.Save
        If IsPurged AndAlso Not IsNew Then
            PurgeMe()
        ElseIf IsDeleted AndAlso Not IsNew Then
            Delete()
        ElseIf IsNew AndAlso Not IsDeleted Then
            ' Insert adds a calculation row for each calculated period and then writes all values
            ' through UpdateCalculations.
            Insert()

        ElseIf Not IsNew AndAlso IsDirty Then
            Update()
        End If
        ' Reset the dirty and new flags
        _isDirty = False
        _isNew = False
    End Sub

    Public Sub SetController(ByVal controller As Core.ILibraryController) Implements ITree.SetController
        ' DirectCast throws InvalidCastException when the given controller is not a
        ' LibraryController.
        _Controller = DirectCast(controller, LibraryController)
    End Sub

#End Region

#Region "ITree Interface"

    Public ReadOnly Property RecordType As MeasurementRecordType Implements IMeasurementRecord.RecordType
        Get
            Return _recordType
        End Get
    End Property

    Public ReadOnly Property LifeCycleState As Integer Implements ITree.LifeCycleState
        Get
            Return _TreeLifeCycleState
        End Get
    End Property

    Public Property PlotNumber As Integer Implements ITree.PlotNumber
        Get
            Return _PlotNumber
        End Get
        Set(value As Integer)
            Throw New NotImplementedException("PlotNumber property setter not implemented.")
        End Set
    End Property

    ''' <summary>
    ''' The same Guid serves as the tree ID, the measurement record ID and the error-checked record
    ''' ID.
    ''' </summary>
    Public ReadOnly Property TreeID As System.Guid Implements ITree.TreeID, IMeasurementRecord.RecordID, IErrorCheckedObject.RecordID
        Get
            Return _TreeID
        End Get
    End Property

    Public Property TreeKey As String Implements ITree.TreeKey
        Get
            Return _TreeKey
        End Get
        Set(value As String)
            Throw New NotImplementedException("TreeKey property setter not implemented.")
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
            Throw New NotImplementedException("TreeNumber property setter not implemented.")
        End Set
    End Property

    Public Property TreePlotID As System.Guid Implements ITree.TreePlotID
        Get
            Return _TreePlotID
        End Get
        Set(value As System.Guid)
            Throw New NotImplementedException("TreePlotID property setter not implemented.")
        End Set
    End Property

    Public Property SpeciesCode As Short Implements ITree.SpeciesCode
        Get
            Return _SpeciesCode
        End Get
        Set(value As Short)
            Throw New NotImplementedException("SpeciesCode property setter not implemented.")
        End Set
    End Property

    Public ReadOnly Property SpeciesName As String Implements ITree.SpeciesName
        Get
            Return _SpeciesName
        End Get
    End Property

    Public ReadOnly Property ThisSpecies As ISpecies Implements ITree.ThisSpecies
        Get
            ' A new species object is built from the controller and the current SpeciesCode on
            ' every read; the cached _Species is overwritten rather than reused.
            _Species = Species.DefineSpecies(_Controller, SpeciesCode)
            Return _Species
        End Get
    End Property

    Public ReadOnly Property IsValid As Boolean Implements ITree.IsValid, IErrorCheckedObject.IsValid
        Get
            Return _isValid
        End Get
    End Property

    Public ReadOnly Property IsSavable As Boolean Implements ITree.IsSavable
        Get
            Return _isSavable
        End Get
    End Property

    Public ReadOnly Property IsDeleted As Boolean Implements IMeasurementRecord.IsDeleted
        Get
            Return _isDeleted
        End Get
    End Property

    Public ReadOnly Property IsPurged As Boolean Implements ITree.IsPurged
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

    Public ReadOnly Property LastUpdateUser As String Implements ITree.LastUpdateUser
        Get
            Return _UpdUser
        End Get
    End Property

    Public ReadOnly Property UpdatedDate As Date Implements ITree.UpdatedDate
        Get
            Return _UpdDate
        End Get
    End Property

    Public ReadOnly Property CreatedDate As Date Implements ITree.CreatedDate
        Get
            Return _CreatedDate
        End Get
    End Property

    ''' <summary>
    ''' Returns an SortedDictionary of period finlancial year num as keys and measurements dixtionary as items
    ''' </summary>
    Public ReadOnly Property Measurements As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements IMeasurementRecord.Measurements
        Get
            ' Returns the live dictionary itself, so edits made through it bypass
            ' ChangeMeasurement and neither set IsDirty nor raise events.
            Return _TreeMeasurements
        End Get
    End Property

    ''' <summary>
    ''' A missing period and a missing field both yield String.Empty, which a caller cannot tell
    ''' apart from a stored empty value. A padded field returns NO_VALUE unchanged.
    ''' </summary>
    Public Function GetMeasurementForPeriod(ByVal period As Integer, ByVal fieldName As String) As String Implements IMeasurementRecord.GetMeasurementForPeriod
        If _TreeMeasurements.Keys.Contains(period) = False Then Return String.Empty
        If _TreeMeasurements(period).Keys.Contains(fieldName) = False Then Return String.Empty
        Return _TreeMeasurements(period)(fieldName)
    End Function

    Public Function HasMeasurementPeriod(ByVal period As Integer) As Boolean Implements IMeasurementRecord.HasMeasurementPeriod
        If _TreeMeasurements.Keys.Contains(period) Then Return True
        Return False
    End Function

    Public Function HasMeasurementField(ByVal fieldName As String) As Boolean Implements IMeasurementRecord.HasMeasurementField
        ' Last on the sorted keys gives the highest period year, so only that period's field names
        ' are checked, and an empty dictionary makes Last throw. After Load, every period holds
        ' the same column names, so the latest period stands for all of them.
        Dim latestperiodyear As Integer = _TreeMeasurements.Keys.Last
        If _TreeMeasurements(latestperiodyear).Keys.Contains(fieldName) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The period must already exist, or the dictionary indexer throws KeyNotFoundException; an
    ''' unknown field name is ignored without error.
    ''' </summary>
    Public Sub ChangeMeasurement(ByVal periodyear As Integer, ByVal fieldname As String, ByVal value As String) Implements IMeasurementRecord.ChangeMeasurement

        If Not _TreeMeasurements(periodyear).Keys.Contains(fieldname) Then Exit Sub
        ' Nothing is stored as String.Empty, which also gives Equals below a non-null value to
        ' compare against.
        If value Is Nothing Then value = String.Empty
        ' An unchanged value returns early, leaving IsDirty as it was and raising no events. For
        ' example, changing "12.5" to "12.5" does nothing, while changing "12.5" to "13" stores
        ' "13" and calls OnPropertyChanged with the field name.
        If _TreeMeasurements(periodyear)(fieldname).Equals(value) Then Exit Sub
        _TreeMeasurements(periodyear)(fieldname) = value

        OnPropertyChanged(fieldname)

    End Sub

    ''' <summary>
    ''' Returns an SortedDictionary of period financial year num as keys and calculations dictionary as values
    ''' </summary>
    Public ReadOnly Property CalculatedPeriods As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements ITree.CalculatedPeriods
        Get
            Return _TreeCalculatedPeriods
        End Get
    End Property

    Public Function GetCalculationForPeriod(ByVal period As Integer, ByVal fieldName As String) As String Implements ITree.GetCalculationForPeriod
        If _TreeCalculatedPeriods.Keys.Contains(period) = False Then Return String.Empty
        If _TreeCalculatedPeriods(period).Keys.Contains(fieldName) = False Then Return String.Empty
        Return _TreeCalculatedPeriods(period)(fieldName)
    End Function

    Public Function HasCalculatedPeriod(ByVal period As Integer) As Boolean Implements ITree.HasCalculatedPeriod
        If _TreeCalculatedPeriods.Keys.Contains(period) Then Return True
        Return False
    End Function

    Public Function HasCalculatedField(ByVal fieldName As String) As Boolean Implements ITree.HasCalculatedField
        Dim latestperiodyear As Integer = _TreeCalculatedPeriods.Keys.Last
        If _TreeCalculatedPeriods(latestperiodyear).Keys.Contains(fieldName) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Follows the same rules as ChangeMeasurement but works on the calculation map. It raises the
    ''' same events, named by the calculation field.
    ''' </summary>
    Public Sub ChangeCalculatedField(ByVal periodyear As Integer, ByVal fieldname As String, ByVal value As String) Implements ITree.ChangeCalculatedField

        If Not _TreeCalculatedPeriods(periodyear).Keys.Contains(fieldname) Then Exit Sub
        If value Is Nothing Then value = String.Empty
        If _TreeCalculatedPeriods(periodyear)(fieldname).Equals(value) Then Exit Sub
        _TreeCalculatedPeriods(periodyear)(fieldname) = value

        OnPropertyChanged(fieldname)

    End Sub

    Private Sub MakeCalculationsSnapshot()
        _TreeCalculatedPeriodsCopy.Clear()
        For Each pkey As Integer In _TreeCalculatedPeriods.Keys
            Dim calcs As New Dictionary(Of String, String)
            _TreeCalculatedPeriodsCopy.Add(pkey, calcs)
            For Each fkey As String In _TreeCalculatedPeriods(pkey).Keys
                Dim value As String = _TreeCalculatedPeriods(pkey)(fkey)
                calcs.Add(fkey, value)
            Next
        Next
    End Sub

    Private Function CalculationPeriodsAreDirty() As Boolean
        Dim result As Boolean = False
        For Each period As Integer In _TreeCalculatedPeriodsCopy.Keys
            For Each field As String In _TreeCalculatedPeriodsCopy(period).Keys
                Dim newValue As String = _TreeCalculatedPeriods(period)(field)
                Dim oldValue As String = _TreeCalculatedPeriodsCopy(period)(field)
                result = oldValue.Equals(newValue) = False
                If result = True Then Return result
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Opens its own connection instead of reusing the caller's, so two connections are open at
    ''' once while UpdateCalculations runs. The answer depends only on whether the stored procedure
    ''' returns any row.
    ''' </summary>
    Public Shared Function CalculatedExistsInPeriod(ByVal controller As LibraryController, _
                                     ByVal atree As ITree, _
                                     ByVal aperiod As IProjectPeriod) As Boolean

        Dim result As Boolean = False
        Using cn As New OleDbConnection(controller.DatabaseConnectionString)
            cn.Open()
            Using cmd As OleDbCommand = cn.CreateCommand
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = "VALSAVIK_TreeCalculationExistsInPeriod"
                cmd.Parameters.AddWithValue("TreeID", atree.TreeID)
                cmd.Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                Using dr As OleDbDataReader = cmd.ExecuteReader()
                    result = dr.HasRows()
                End Using
            End Using
        End Using
        Return result

    End Function

#End Region

#Region "IMeasurementRecord Interface"

    Public Event DataChanged As IMeasurementRecord.DataChangedEventHandler Implements IMeasurementRecord.DataChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "IErrorCheckedObject Interface"

    ''' <summary>
    ''' When error checking is off, the lazy ErrorCheckRules property still creates a rule set here,
    ''' but no checks were ever added to it.
    ''' </summary>
    Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements ITree.BrokenErrorChecks, IErrorCheckedObject.BrokenErrorChecks
        Get
            Return ErrorCheckRules.GetBrokenErrorCheckRules
        End Get
    End Property

    Private ReadOnly Property IErrorCheckedObject_RecordType As ErrorCheckedRecordType Implements IErrorCheckedObject.RecordType
        Get
            Return _errorCheckedRecordType
        End Get
    End Property

    Private Sub AddErrorChecks()
        ' Reading ErrorCheckRules here creates the rule set first, so it exists before the
        ' validation service adds its checks to it.
        _Controller.ValidationService.AddErrorChecks(ErrorCheckRules)
    End Sub

    ''' <summary>
    ''' Created on first use from the controller's validation service, with this item as the checked
    ''' object; every later call returns that same instance.
    ''' </summary>
    Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
        Get
            If _ErrorChecks Is Nothing Then
                _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
            End If
            Return _ErrorChecks
        End Get
    End Property

#End Region

#End Region

#Region "Not Public Methods and Properties"

    ''' <summary>
    ''' Each column is looked up by name, so a missing column makes GetOrdinal throw, while a null
    ''' value keeps the field's default. An item read from the database is marked as existing and
    ''' clean, so Save updates it rather than inserting it.
    ''' </summary>
    Private Function Fetch(ByVal dr As OleDbDataReader) As Boolean
        Dim hasMore As Boolean = False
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
        hasMore = LoadPeriods(dr)
        _isDirty = False
        _isNew = False

        Return hasMore
    End Function

    ''' <summary>
    ''' Reads rows in a loop, starting at the current row. Each row whose TreeID matches adds one
    ''' period, matched to a controller period by ProjectPeriodID and keyed by that period's year.
    ''' The first row for another tree ends the loop with hasMore True and is left for the next
    ''' item. For example, rows A/2019, A/2021 and B/2019 load years 2019 and 2021 for tree A and
    ''' return True with the reader on B's row.
    ''' </summary>
    Private Function LoadPeriods(ByVal dr As OleDbDataReader) As Boolean
        ' Use the controller list to control period availability for the tree
        Dim hasMore As Boolean = False
        Dim year As Integer
        While True
            ' Fetch set TreeID from this same first row, so that row is taken as this tree's.
            If TreeID.Equals(dr.GetGuid(dr.GetOrdinal("TreeID"))) Then
                ' Create a collection of KeyValuePair objects - TreeMeasurements(fieldname, value)
                Dim treeValues As New Dictionary(Of String, String)
                Dim treeCalcs As New Dictionary(Of String, String)
                For Each period As ProjectPeriod In _Controller.MeasurementPeriods
                    year = period.PeriodYear

                    ' Only the controller period whose ID matches the row's ProjectPeriodID fills
                    ' the dictionaries, and Exit For leaves year set to that period's year for the
                    ' adds below.
                    If period.PeriodID.Equals(dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))) Then
                        LoadPeriodMeasurements(dr, treeValues)
                        LoadPeriodCalculations(dr, treeCalcs)
                        Exit For
                    End If
                Next
                ' Add throws ArgumentException for a year that is already present, so a tree can
                ' have at most one row per period year.
                _TreeMeasurements.Add(year, treeValues)
                _TreeCalculatedPeriods.Add(year, treeCalcs)
            Else
                hasMore = True
                Exit While
            End If
            ' Advances to the next row; when there are no more rows, the loop ends with hasMore
            ' still False.
            If Not dr.Read Then Exit While
        End While

        ' Make sure treeValues has a collection for every possible tree period
        For Each period As ProjectPeriod In _Controller.MeasurementPeriods
            ' Continuing the example, a controller period 2023 without a row gets a dictionary
            ' holding every measurement column name set to NO_VALUE. Every year then holds the
            ' same field names for lookups and for HasMeasurementField. The names come from the
            ' reader's column schema, not from the current row's values.
            If Not _TreeMeasurements.ContainsKey(period.PeriodYear) Then
                Dim treeValues As New Dictionary(Of String, String)
                For i As Integer = FIRST_MEASUREMENT_FIELD To dr.FieldCount - 1
                    treeValues.Add(dr.GetName(i), NO_VALUE)
                Next
                _TreeMeasurements.Add(period.PeriodYear, treeValues)
            End If
        Next

        ' Make sure treeCalcs has a collection for every possible tree period
        For Each period As ProjectPeriod In _Controller.MeasurementPeriods
            ' Uses the same fixed column range as LoadPeriodCalculations, so padded and loaded
            ' periods hold the same calculation field names.
            If Not _TreeCalculatedPeriods.ContainsKey(period.PeriodYear) Then
                Dim treeValues As New Dictionary(Of String, String)
                For i As Integer = FIRST_CALCULATION_FIELD To 61
                    treeValues.Add(dr.GetName(i), NO_VALUE)
                Next
                _TreeCalculatedPeriods.Add(period.PeriodYear, treeValues)
            End If
        Next

        Return hasMore

    End Function

    ''' <summary>
    ''' Takes every column from FIRST_MEASUREMENT_FIELD to the last one, keyed by the reader's
    ''' column name, so the measurement fields follow the query's column order. Column names in that
    ''' range must be unique, because Add throws on a duplicate key.
    ''' </summary>
    Private Sub LoadPeriodMeasurements(ByVal dr As OleDbDataReader, ByVal measurements As Dictionary(Of String, String))
        Dim fieldName As String = String.Empty
        Dim value As String = String.Empty
        For i As Integer = FIRST_MEASUREMENT_FIELD To dr.FieldCount - 1
            fieldName = dr.GetName(i)
            If dr.HasRows Then
                If Not dr.IsDBNull(i) Then
                    ' Values that IsDate accepts are parsed again and stored as short date text in
                    ' the current culture, which drops any time part. All other values are stored
                    ' as their plain ToString text.
                    If IsDate(dr.GetValue(i)) Then
                        value = Date.Parse(dr.GetValue(i).ToString).ToShortDateString
                    Else
                        value = dr.GetValue(i).ToString
                    End If
                Else
                    ' A null column stores NO_VALUE rather than an empty string, so a stored null
                    ' stays distinct from a missing field, which GetMeasurementForPeriod reports
                    ' as String.Empty.
                    value = NO_VALUE
                End If
            Else
                value = NO_VALUE
            End If
            measurements.Add(fieldName, value)
        Next
    End Sub

    ''' <summary>
    ''' Unlike the measurement loader, this reads a fixed column range and stores values as plain
    ''' ToString text without date handling; nulls become NO_VALUE.
    ''' </summary>
    Private Sub LoadPeriodCalculations(ByVal dr As OleDbDataReader, ByVal calculations As Dictionary(Of String, String))
        Dim fieldName As String = String.Empty
        Dim value As String = String.Empty
        ' Assume all calculation fields start with PerAcreExpansion
        For i As Integer = FIRST_CALCULATION_FIELD To 61
            fieldName = dr.GetName(i)
            If dr.HasRows Then
                If Not dr.IsDBNull(i) Then
                    value = dr.GetValue(i).ToString
                Else
                    value = NO_VALUE
                End If
            Else
                value = NO_VALUE
            End If
            calculations.Add(fieldName, value)
        Next
    End Sub

    ''' <summary>
    ''' Opens one connection for this save, and Using closes it. All commands in the called methods
    ''' run on it except the existence check, which opens its own.
    ''' </summary>
    Private Sub Insert()
        Using cn As OleDbConnection = New OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            InsertCalculations(cn)
        End Using
    End Sub

    Private Sub Update()
        Using cn As OleDbConnection = New OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            UpdateCalculations(cn)
        End Using
    End Sub

    ''' <summary>
    ''' Walks the calculated period years and maps each back to its project period through the
    ''' controller. Rows are added only for periods with a Guid MeasurementID. UpdateCalculations
    ''' then writes the values, and its existence check finds the rows just added, so it does not
    ''' add them twice.
    ''' </summary>
    Private Sub InsertCalculations(ByVal cn As OleDbConnection)
        For Each year As Integer In _TreeCalculatedPeriods.Keys
            Dim periodToAddCalcsFor As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(year)
            InsertCalculation(cn, periodToAddCalcsFor)
        Next
        ' Update all of the fields, accounting for any and all changes and adds
        UpdateCalculations(cn)
    End Sub

    Private Sub InsertCalculation(ByVal cn As OleDbConnection, ByVal aperiod As IProjectPeriod)
        ' Today carries no time of day, so the created date is stored at midnight.
        Dim updTime As Date = Today
        ' The calculation row reuses the measurement's ID. A period without a MeasurementID in
        ' Guid form has no measurement row, so no calculation row is added for it.
        Dim newMeasRecID As Guid
        If Not Guid.TryParse(GetMeasurementForPeriod(aperiod.PeriodYear, "MeasurementID"), newMeasRecID) Then Return
        Using cmd As OleDbCommand = cn.CreateCommand
            With cmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "VALSAVIK_AddTreeCalculation"
                .Parameters.AddWithValue("TreeCalculationID", newMeasRecID)
                ' TreeMeasKey is taken from the same period's measurement map, which ties the
                ' calculation row to that measurement.
                .Parameters.AddWithValue("TreeMeasKey", GetMeasurementForPeriod(aperiod.PeriodYear, "TreeMeasKey"))
                .Parameters.AddWithValue("CreatedDate", updTime)
                .ExecuteNonQuery()

            End With
        End Using
        Return
    End Sub

    ''' <summary>
    ''' Walks the measurement years rather than the calculation years; after Load, both maps hold
    ''' the same years. A period whose MeasurementID text does not parse as a Guid is skipped.
    ''' </summary>
    Private Sub UpdateCalculations(ByVal cn As OleDbConnection)
        For Each year As Integer In _TreeMeasurements.Keys
            Dim measID As Guid
            If Not Guid.TryParse(GetMeasurementForPeriod(year, "MeasurementID"), measID) Then Continue For
            Dim periodToUpdateMeasFor As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(year)
            ' A missing calculation row is inserted first, so the update that follows has a row to
            ' change.
            If Not CalculatedExistsInPeriod(_Controller, Me, periodToUpdateMeasFor) Then InsertCalculation(cn, periodToUpdateMeasFor)
            UpdateCalculation(cn, periodToUpdateMeasFor)
        Next
    End Sub

    ''' <summary>
    ''' OleDb binds stored procedure parameters by position, not by name, so the order of the
    ''' AddWithValue calls must match the procedure's parameter list. Each calculation text is
    ''' converted with CSng in the current culture. A text that CSng cannot convert, including the
    ''' String.Empty returned for a missing field, throws InvalidCastException and stops the loop in
    ''' UpdateCalculations at that period.
    ''' </summary>
    Private Sub UpdateCalculation(ByVal cn As OleDbConnection, ByVal aperiod As IProjectPeriod)
        Dim retrievalID As Integer = 0
        Dim updTime As Date = Today
        ' UpdatedDate is Today, and UpdUser is this fixed text rather than the item's
        ' LastUpdateUser.
        Dim updUser As String = "appuser"
        Using cmd As OleDbCommand = cn.CreateCommand()
            With cmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "VALSAVIK_UpdateTreeCalculation"

                ' TreeMeasKey comes first, followed by every calculation value in the procedure's
                ' order.
                .Parameters.AddWithValue("TreeMeasKey", GetMeasurementForPeriod(aperiod.PeriodYear, "TreeMeasKey"))
                .Parameters.AddWithValue("PerAcreExpansion", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "PerAcreExpansion")))
                .Parameters.AddWithValue("CalcDBH", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcDBH")))
                .Parameters.AddWithValue("CalcBA", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcBA")))
                .Parameters.AddWithValue("CalcTotalHeight", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcTotalHeight")))
                .Parameters.AddWithValue("CalcCUFTHeight", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCUFTHeight")))

                .Parameters.AddWithValue("CalcCUFTDefect", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCUFTDefect")))
                .Parameters.AddWithValue("CalcCUFTTopDOB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCUFTTopDOB")))
                .Parameters.AddWithValue("CalcCUFTTopDIB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCUFTTopDIB")))
                .Parameters.AddWithValue("CalcBDFTHeight", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcBDFTHeight")))
                .Parameters.AddWithValue("CalcBDFTDefect", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcBDFTDefect")))

                .Parameters.AddWithValue("CalcBDFTTopDOB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcBDFTTopDOB")))
                .Parameters.AddWithValue("CalcBDFTTopDIB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcBDFTTopDIB")))
                .Parameters.AddWithValue("CalcCuFtTotalVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCuFtTotalVol")))
                .Parameters.AddWithValue("CalcBDFTGrossVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcBDFTGrossVol")))
                .Parameters.AddWithValue("CalcBDFTNetVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcBDFTNetVol")))

                .Parameters.AddWithValue("CalcCUFTGrossVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCUFTGrossVol")))
                .Parameters.AddWithValue("CalcCUFTNetMerchVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCUFTNetMerchVol")))
                .Parameters.AddWithValue("CalcMerchCordwoodVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcMerchCordwoodVol")))

                .Parameters.AddWithValue("CalcCUFTGrossSecondMerchVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCUFTGrossSecondMerchVol")))
                .Parameters.AddWithValue("CalcCUFTNetSecondMerchVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcCUFTNetSecondMerchVol")))
                .Parameters.AddWithValue("CalcSecondCordwoodVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcSecondCordwoodVol")))

                .Parameters.AddWithValue("CalcGrossInterNatQtrBDFTVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcGrossInterNatQtrBDFTVol")))
                .Parameters.AddWithValue("CalcNetInterNatQtrBDFTVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcNetInterNatQtrBDFTVol")))
                .Parameters.AddWithValue("CalcGrossSecondBDFTVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcGrossSecondBDFTVol")))
                .Parameters.AddWithValue("CalcNetSecondBDFTVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcNetSecondBDFTVol")))
                .Parameters.AddWithValue("CalcStumpVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcStumpVol")))
                .Parameters.AddWithValue("CalcTipVol", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcTipVol")))
                .Parameters.AddWithValue("CalcFormClass", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcFormClass")))
                .Parameters.AddWithValue("CalcTreeSDI", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcTreeSDI")))
                .Parameters.AddWithValue("CalcGrnBioAboveGroundTotLB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcGrnBioAboveGroundTotLB")))

                .Parameters.AddWithValue("CalcGrnBioMerchStemWoodLB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcGrnBioMerchStemWoodLB")))
                .Parameters.AddWithValue("CalcGrnBioMerchStemBarkLB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcGrnBioMerchStemBarkLB")))
                .Parameters.AddWithValue("CalcGrnBioFoliageLB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcGrnBioFoliageLB")))

                .Parameters.AddWithValue("CalcGrnBioRootsLB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcGrnBioRootsLB")))
                .Parameters.AddWithValue("CalcGrnBioBranchesLB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcGrnBioBranchesLB")))
                .Parameters.AddWithValue("CalcGrnBioCrownLB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcGrnBioCrownLB")))
                .Parameters.AddWithValue("CalcGrnBioMerchStemWoodBarkLB", CSng(GetCalculationForPeriod(aperiod.PeriodYear, "CalcGrnBioMerchStemWoodBarkLB")))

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

                .Parameters.AddWithValue("UpdatedDate", updTime)
                .Parameters.AddWithValue("UpdUser", updUser)

                ' WHERE clause
                .Parameters.AddWithValue("RetrievalID", retrievalID)
                .ExecuteNonQuery()

            End With
        End Using
        Return
    End Sub

    Private Sub Delete()
        Throw New NotImplementedException("ChangeMeasurement method not implemented.")
    End Sub

    Private Sub PurgeMe()
        Throw New NotImplementedException("ChangeMeasurement method not implemented.")
    End Sub

    ''' <summary>
    ''' IsDirty is set before rules run and events fire, so handlers already see the item as
    ''' changed. Only the rules for the changed field are checked. PropertyChanged carries a
    ''' measurement or calculation column name rather than the name of a property of this class.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal fieldname As String)

        ' Set dirty flag
        _isDirty = True

        ' Error check fields
        If UseErrorChecking Then
            ErrorCheckRules.CheckRules(fieldname)
        End If

        ' Raise any event(s)

        RaiseEvent DataChanged()
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(fieldname))

    End Sub

#End Region

End Class
End Namespace
