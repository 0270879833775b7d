Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.OleDb
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik

Namespace Inventory
''' <summary>
''' Implements the <see cref="Core.IProcessListItem"/> and <see cref="ITree"/> interfaces 
''' for Tree records. Includes a subset of Tree fields for viewing and purposes of creating a processing list,
''' and a register of measurements organized by year in which the measurement was taken.
''' </summary>
Public Class TreeProcessListItem
    Implements Quarara.Business.Core.IProcessListItem
    Implements ITree

    ''' <summary>
    ''' Raised when the data of this record changes.
    ''' </summary>
    Public Event DataChanged As IMeasurementRecord.DataChangedEventHandler Implements IMeasurementRecord.DataChanged

    ''' <summary>
    ''' Raised when a property of this record changes.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Implements the <see cref="ITree.SetController"/> method.
    ''' </summary>
    ''' <param name="controller">The controller used by this record.</param>
    Public Sub SetController(controller As ILibraryController) Implements ITree.SetController
        ' CType throws InvalidCastException unless the controller is a LibraryController, the only
        ' controller type this class works with.
        _Controller = CType(controller, LibraryController)
    End Sub

    ''' <summary>
    ''' Implements the <see cref="IMeasurementRecord.RecordType"/> property.
    ''' </summary>
    ''' <returns><see cref="MeasurementRecordType.Tree"/></returns>
    Public ReadOnly Property RecordType As MeasurementRecordType Implements IMeasurementRecord.RecordType
        Get
            Return _recordType
        End Get
    End Property
    ''' <summary>
    ''' Implements the <see cref="ITree.LifeCycleState"/> property
    ''' </summary>
    ''' <returns>Value of <see cref="_TreeLifeCycleState"/></returns>
    Public ReadOnly Property LifeCycleState As Integer Implements ITree.LifeCycleState
        Get
            Return _TreeLifeCycleState
        End Get
    End Property
    ''' <summary>
    ''' Implements the <see cref="ITree.PlotNumber"/> property.
    ''' </summary>
    ''' <returns>Value of <see cref="_PlotNumber"/>.</returns>
    Public Property PlotNumber As Integer Implements ITree.PlotNumber
        Get
            Return _PlotNumber
        End Get
        Set(value As Integer)
            Throw New NotImplementedException("PlotNumber property setter not implemented.")
        End Set
    End Property

    ''' <summary>
    ''' Implements the <see cref="ITree.TreeID"/> property.
    ''' </summary>
    ''' <returns>Value of <see cref="_TreeID"/></returns>
    ''' <remarks>Used to identify this record across the system.</remarks>
    Public ReadOnly Property TreeID As Guid Implements ITree.TreeID, IMeasurementRecord.RecordID, IErrorCheckedObject.RecordID
        Get
            Return _TreeID
        End Get
    End Property

    ''' <summary>
    ''' Implements the <see cref="ITree.TreeKey"/> property.
    ''' </summary>
    ''' <returns>Value of <see cref="_TreeKey"/></returns>
    ''' <remarks>Used to identify this record within the current table.</remarks>
    Public Property TreeKey As String Implements ITree.TreeKey
        Get
            Return _TreeKey
        End Get
        Set(value As String)
            Throw New NotImplementedException("TreeKey property setter not implemented.")
        End Set
    End Property

    ''' <summary>
    ''' Implements the <see cref="ITree.TreePlotKey"/> property.
    ''' </summary>
    ''' <returns>Value of <see cref="_TreePlotKey"/></returns>
    Public ReadOnly Property TreePlotKey As String Implements ITree.TreePlotKey
        Get
            Return _TreePlotKey
        End Get
    End Property

    ''' <summary>
    ''' Implements the <see cref="ITree.TreeNumber"/> property.
    ''' </summary>
    ''' <returns>Value of <see cref="_TreeNumber"/></returns>
    Public Property TreeNumber As Short Implements ITree.TreeNumber
        Get
            Return _TreeNumber
        End Get
        Set(value As Short)
            Throw New NotImplementedException("TreeNumber property setter not implemented.")
        End Set
    End Property

    ''' <summary>
    ''' Implements the <see cref="ITree.TreePlotID"/> property.
    ''' </summary>
    ''' <returns>Value of <see cref="_TreePlotID"/></returns>
    ''' <remarks>Used to identify the owning Plot across the system.</remarks>
    Public Property TreePlotID As Guid Implements ITree.TreePlotID
        Get
            Return _TreePlotID
        End Get
        Set(value As Guid)
            Throw New NotImplementedException("TreePlotID property setter not implemented.")
        End Set
    End Property

    ''' <summary>
    ''' Implements the <see cref="ITree.SpeciesCode"/> property.
    ''' </summary>
    ''' <returns>Value of <see cref="_SpeciesCode"/></returns>
    Public Property SpeciesCode As Short Implements ITree.SpeciesCode
        Get
            Return _SpeciesCode
        End Get
        Set(value As Short)
            Throw New NotImplementedException("SpeciesCode property setter not implemented.")
        End Set
    End Property

    ''' <summary>
    ''' Implements the <see cref="ITree.SpeciesName"/> property.
    ''' </summary>
    ''' <returns>Value of <see cref="_SpeciesName"/></returns>
    Public ReadOnly Property SpeciesName As String Implements ITree.SpeciesName
        Get
            Return _SpeciesName
        End Get
    End Property

    ''' <summary>
    ''' Implements the <see cref="ITree.ThisSpecies"/> property
    ''' </summary>
    ''' <returns>The <see cref="Species"/> instance for this Tree</returns>
    Public ReadOnly Property ThisSpecies As ISpecies Implements ITree.ThisSpecies
        Get
            ' The species is rebuilt from SpeciesCode on every read, replacing the cached
            ' _Species, so the controller must be set first.
            _Species = Species.DefineSpecies(_Controller, SpeciesCode)
            Return _Species
        End Get
    End Property

    ''' <summary>
    ''' Implements the <see cref="ITree.IsValid"/> property.
    ''' </summary>
    ''' <returns>Value of <see cref="_isValid"/></returns>
    Public ReadOnly Property IsValid As Boolean Implements ITree.IsValid, IErrorCheckedObject.IsValid
        Get
            Return _isValid
        End Get
    End Property

    ''' <summary>
    ''' Implements the <see cref="ITree.IsSavable"/> property.
    ''' </summary>
    ''' <returns>True, if this record does not break any business rules, has no required character values masked, and has no Long type Character values with values 
    ''' that are longer than can be written to the database; otherwise, False.</returns>
    Public ReadOnly Property IsSavable As Boolean Implements ITree.IsSavable
        Get
            Return _isSavable
        End Get
    End Property

#Region " State Properties "
    ''' <summary>
    ''' Holds the state that tracks that this record is to be deleted.
    ''' </summary>
    ''' <remarks>This record is in a list, but is messed up and needs to be deleted.</remarks>
    Public ReadOnly Property IsDeleted As Boolean Implements IMeasurementRecord.IsDeleted
        Get
            Return _isDeleted
        End Get
    End Property

    ''' <summary>
    ''' Holds the state that tracks that this record is to be purged.
    ''' </summary>
    ''' <remarks>This record is in a list, but is used illegally elsewhere and needs to be removed from the database.</remarks>
    Public ReadOnly Property IsPurged As Boolean Implements ITree.IsPurged
        Get
            Return _isPurged
        End Get
    End Property

    ''' <summary>
    ''' Implements the <see cref="IMeasurementRecord.IsDirty"/> property.
    ''' </summary>
    ''' <returns>Value of <see cref="_isDirty"/></returns>
    Public ReadOnly Property IsDirty As Boolean Implements IMeasurementRecord.IsDirty
        Get
            Return _isDirty
        End Get
    End Property

    ''' <summary>
    ''' Holds the state that tracks that this record has not yet been commited to the database.
    ''' </summary>
    Public ReadOnly Property IsNew As Boolean Implements IMeasurementRecord.IsNew
        Get
            Return _isNew
        End Get
    End Property

#End Region

#Region " Audit Information "
    ''' <summary>
    ''' Gets the user who last updated this record
    ''' </summary>
    ''' <value>Returns 'N/A' until a value is assigned at Fetch</value>
    ''' <returns>Returns the user name as String</returns>
    Public ReadOnly Property LastUpdateUser() As String Implements ITree.LastUpdateUser
        Get
            Return _UpdUser
        End Get
    End Property

    ''' <summary>
    ''' Gets updated date value
    ''' </summary>
    ''' <value>If given record has not been created, then this valuw would be today date. Otherwise would return value assigned at Fetch</value>
    ''' <returns>Returns the updated date as Date</returns>
    Public ReadOnly Property UpdatedDate() As Date Implements ITree.UpdatedDate
        Get
            Return _UpdDate
        End Get
    End Property

    ''' <summary>
    ''' Gets created date value
    ''' </summary>
    ''' <value>Created/Default Date</value>
    ''' <returns>Returns the created date as Date</returns>
    Public ReadOnly Property CreatedDate() As Date Implements ITree.CreatedDate
        Get
            Return _CreatedDate
        End Get
    End Property
#End Region

#Region " Measurement Information "
    ''' <summary>
    ''' Implements the <see cref="IMeasurementRecord.Measurements"/> property
    ''' </summary>
    ''' <returns>Value of <see cref="_TreeMeasurements"/></returns>
    Public ReadOnly Property Measurements As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements IMeasurementRecord.Measurements
        Get
            Return _TreeMeasurements
        End Get
    End Property

    ''' <summary>
    ''' Implements the <see cref="IMeasurementRecord.GetMeasurementForPeriod"/> method
    ''' </summary>
    ''' <param name="period">The year to check for measurements</param>
    ''' <param name="fieldName">The name of the field to look for</param>
    ''' <returns>A string value for the indicated field in the indicated Period,
    ''' or an empty string value if no value exists.</returns>
    Public Function GetMeasurementForPeriod(period As Integer, fieldName As String) As String Implements IMeasurementRecord.GetMeasurementForPeriod
        ' A missing period or field gives an empty string. Loaded fields that were NULL read as
        ' "-1" instead.
        If Not _TreeMeasurements.Keys.Contains(period) Then Return String.Empty

        If Not _TreeMeasurements(period).Keys.Contains(fieldName) Then Return String.Empty

        Return _TreeMeasurements(period)(fieldName)
    End Function

    ''' <summary>
    ''' Implements the <see cref="IMeasurementRecord.HasMeasurementPeriod"/> method
    ''' </summary>
    ''' <param name="period">The year to look for measurements in.</param>
    ''' <returns>True, if there is a Period with Measurements in the indicated year, else False.</returns>
    Public Function HasMeasurementPeriod(period As Integer) As Boolean Implements IMeasurementRecord.HasMeasurementPeriod
        If _TreeMeasurements.Keys.Contains(period) Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Implements the <see cref="IMeasurementRecord.HasMeasurementField"/> method
    ''' </summary>
    ''' <param name="fieldName">The name of the field to look for in the Measurements in the most recent Period 
    ''' measured for this <see cref="ITree"/></param>
    ''' <returns>True, if this <see cref="ITree"/> has the fieldName in the most recent Period</returns>
    ''' <remarks>In reality, this function does not need optimal speed. The number of Periods and 
    ''' fields in a Period measurement is not going to normally be more than two dozen records.</remarks>
    Public Function HasMeasurementField(fieldName As String) As Boolean Implements IMeasurementRecord.HasMeasurementField
        'We are only looking at the Measurements in the most recent period.
        Dim y As Integer = _TreeMeasurements.Keys.Last 'We are using the most recent period
        'If the last period has this field, we can report true
        If _TreeMeasurements(y).Keys.Contains(fieldName) Then Return True

        ' Only the latest year counts, so a field present in earlier years alone still gives
        ' False. Keys.Last throws InvalidOperationException when no period is loaded.
        Return False
    End Function

    ''' <summary>
    ''' Implements the <see cref="IMeasurementRecord.ChangeMeasurement"/> method.
    ''' </summary>
    ''' <param name="periodyear">The year of the period in which the measurement will be changed.</param>
    ''' <param name="fieldname">The name of the field to be changed.</param>
    ''' <param name="value">The new value of the field to be changed.</param>
    ''' <remarks>The current editing environment appears to not support this method.</remarks>
    Public Sub ChangeMeasurement(periodyear As Integer, fieldname As String, value As String) Implements IMeasurementRecord.ChangeMeasurement
        Throw New NotImplementedException("ChangeMeasurement method not implemented.")
    End Sub
#End Region

#Region " Calculated Information "
    ''' <summary>
    ''' Implements the <see cref="ITree.CalculatedPeriods"/> property
    ''' </summary>
    ''' <returns>Value of <see cref="_TreeCalculatedPeriods"/></returns>
    Public ReadOnly Property CalculatedPeriods As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements ITree.CalculatedPeriods
        Get
            Return _TreeCalculatedPeriods
        End Get
    End Property

    ''' <summary>
    ''' Implements the <see cref="ITree.GetCalculationForPeriod"/> method
    ''' </summary>
    ''' <param name="period">The year to check for calculated values</param>
    ''' <param name="fieldName">The name of the field to look for</param>
    ''' <returns>A string value for the indicated field in the indicated Period,
    ''' or an empty string value if no value exists.</returns>
    Public Function GetCalculationForPeriod(period As Integer, fieldName As String) As String Implements ITree.GetCalculationForPeriod
        If Not _TreeCalculatedPeriods.Keys.Contains(period) Then Return String.Empty

        If Not _TreeCalculatedPeriods(period).Keys.Contains(fieldName) Then Return String.Empty

        Return _TreeCalculatedPeriods(period)(fieldName)
    End Function

    ''' <summary>
    ''' Implements the <see cref="ITree.HasCalculatedPeriod"/> method
    ''' </summary>
    ''' <param name="period">The year to look for calculated values in.</param>
    ''' <returns>True, if there is a Period with calculated values in the indicated year, else False.</returns>
    Public Function HasCalculatedPeriod(period As Integer) As Boolean Implements ITree.HasCalculatedPeriod
        If _TreeCalculatedPeriods.Keys.Contains(period) Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Implements the <see cref="ITree.HasCalculatedField"/> method
    ''' </summary>
    ''' <param name="fieldName">The field to look for in the most recent Period 
    ''' values for this <see cref="ITree"/></param>
    ''' <returns>True, if this <see cref="ITree"/> has the fieldName in the most recent Period calculated values</returns>
    ''' <remarks>In reality, this function does not need optimal speed. The number of Periods and 
    ''' fields in a Period calculated value is not going to normally be more than two dozen records.</remarks>
    Public Function HasCalculatedField(fieldName As String) As Boolean Implements ITree.HasCalculatedField
        If _TreeCalculatedPeriods.Count = 0 Then Return False
        'We are only looking at the calculated values in the most recent period.
        Dim y As Integer = _TreeCalculatedPeriods.Keys.Last 'We are using the most recent period
        'If the last period has this field, we can report true
        If _TreeCalculatedPeriods(y).Keys.Contains(fieldName) Then Return True

        ' As with measurements, only the latest calculated year is checked.
        Return False
    End Function

    ''' <summary>
    ''' Implements the <see cref="ITree.ChangeCalculatedField"/> method
    ''' </summary>
    ''' <param name="periodyear">The year of the period in which this <see cref="ITree"/> will change a calculated field.</param>
    ''' <param name="fieldname">The field to change in the <see cref="ITree.CalculatedPeriods"/>.</param>
    ''' <param name="value">The new value of the field to be changed.</param>
    Public Sub ChangeCalculatedField(periodyear As Integer, fieldname As String, value As String) Implements ITree.ChangeCalculatedField
        ' Nothing becomes an empty string, so Nothing is never stored through this method.
        If value Is Nothing Then value = String.Empty

        ' The year and field must already exist, or the indexers throw KeyNotFoundException; this
        ' method never adds a field. An unchanged value leaves the dirty flag as it was.
        If Not _TreeCalculatedPeriods(periodyear)(fieldname).Equals(value) Then
            _TreeCalculatedPeriods(periodyear)(fieldname) = value

            'This object has changed from its pristine state.
            _isDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Stores the calculations as they are at our creation for comparison later.
    ''' </summary>
    ''' <remarks>Initializes the _TreeCalculatedPeriodsCopy
    ''' variable used later for dirty checking for changes to the calculated values in periods.</remarks>
    Private Sub MakeCalculationsSnapshot()
        ' Each year gets its own new dictionary, so later edits to the live field dictionaries
        ' leave the snapshot unchanged. The strings themselves are immutable and can be shared.
        _TreeCalculatedPeriodsCopy.Clear()
        For Each year As Integer In _TreeCalculatedPeriods.Keys
            Dim fields As New Dictionary(Of String, String)
            _TreeCalculatedPeriodsCopy.Add(year, fields)
            For Each field In _TreeCalculatedPeriods(year).Keys
                Dim value = _TreeCalculatedPeriods(year)(field)
                fields.Add(field, value)
            Next field
        Next year
    End Sub

    ''' <summary>
    ''' Checks the current values of the TreeCalculatedPeriods against the _TreeCalculatedPeriodsCopy
    ''' in order to establish whether values in the TreeCalculations table need to be updated.
    ''' </summary>
    ''' <returns>True, if something has changed, false if nothing has changed</returns>
    Private Function CalculationPeriodsAreDirty() As Boolean
        Dim fieldModified As Boolean = False

        ' Only years and fields held in the snapshot are compared. Entries added to the live data
        ' later are not seen as changes, and an empty snapshot gives False.
        For Each year As Integer In _TreeCalculatedPeriodsCopy.Keys
            For Each field In _TreeCalculatedPeriodsCopy(year).Keys
                ' Every snapshotted year and field must still exist in the live data, or this
                ' lookup throws KeyNotFoundException.
                Dim currentvalue As String = _TreeCalculatedPeriods(year)(field)
                Dim previousvalue As String = _TreeCalculatedPeriodsCopy(year)(field)

                fieldModified = Not previousvalue.Equals(currentvalue)
                ' Stops at the first difference. String.Equals compares ordinally and is
                ' case-sensitive.
                If fieldModified Then Return fieldModified
            Next field
        Next year

        Return fieldModified
    End Function

    ''' <summary>
    ''' Checks the database to determine if a <see cref="ITree"/> already 
    ''' has a record for its calculations in a given <see cref="ProjectPeriod"/>
    ''' </summary>
    ''' <param name="controller">The controller used to look for the record.</param>
    ''' <param name="atree">The <see cref="ITree"/> whose record is being sought.</param>
    ''' <param name="aperiod">The project Period being checked for a calculated value record.</param>
    ''' <returns>True, if a record for this tree in the indicated Period 
    ''' already exists in the database, otherwise false.</returns>
    Public Shared Function CalculatedExistsInPeriod(controller As LibraryController, atree As ITree, aperiod As IProjectPeriod) As Boolean
        Dim result As Boolean = False

        ' Opens its own connection even when the caller already holds one, so each check from
        ' UpdateCalculations briefly uses a second connection.
        Using cn = New OleDbConnection(controller.DatabaseConnectionString)
            cn.Open()

            Using cm = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "VALSAVIK_TreeCalculationExistsInPeriod"
                ' The OLE DB provider binds parameters by position, not by name, so this order
                ' must match the procedure's parameter list.
                cm.Parameters.AddWithValue("TreeID", atree.TreeID)
                cm.Parameters.AddWithValue("PeriodID", aperiod.PeriodID)

                Using dr = cm.ExecuteReader
                    ' Any returned row counts as an existing record; the row contents are not
                    ' read.
                    result = dr.HasRows
                End Using
            End Using
        End Using

        Return result
    End Function
#End Region

#Region " Validation "
    Private ReadOnly Property IErrorCheckedObject_RecordType As ErrorCheckedRecordType Implements IErrorCheckedObject.RecordType
        Get
            Return _errorCheckedRecordType
        End Get
    End Property

    Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements ITree.BrokenErrorChecks, IErrorCheckedObject.BrokenErrorChecks
        Get
            ' Reading this creates the rule set on first use, even when error checking was not
            ' requested at construction.
            Return ErrorCheckRules.GetBrokenErrorCheckRules
        End Get
    End Property

    Private Sub AddErrorChecks()
        _Controller.ValidationService.AddErrorChecks(ErrorCheckRules)
    End Sub

    Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
        Get
            ' Created lazily on first use. The controller must already be set, because the rule
            ' set comes from its ValidationService.
            If _ErrorChecks Is Nothing Then
                _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
            End If
            Return _ErrorChecks
        End Get
    End Property
#End Region

    ' Tracks if this class uses broken rules checking
    Private Property UseErrorChecking As Boolean

    Private _Controller As LibraryController = Nothing
    Private _recordType As MeasurementRecordType = MeasurementRecordType.Tree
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
    ''' A record stays new until Fetch or Save clears the flag.
    ''' </summary>
    Private _isNew As Boolean = True
    Private _UpdUser As String = "N/A"
    ''' <summary>
    ''' Both dates default to the day the object was created, with no time part, until Fetch reads
    ''' stored values. Insert and Update write them as they stand.
    ''' </summary>
    Private _UpdDate As Date = Today
    Private _CreatedDate As Date = Today
    Private _TreeMeasurements As New SortedDictionary(Of Integer, Dictionary(Of String, String))
    Private _TreeCalculatedPeriods As New SortedDictionary(Of Integer, Dictionary(Of String, String))
    Private _TreeCalculatedPeriodsCopy As New SortedDictionary(Of Integer, Dictionary(Of String, String))
    Private _errorCheckedRecordType As ErrorCheckedRecordType = ErrorCheckedRecordType.Tree
    Private _TreeLifeCycleState As Integer
    Private _Species As ISpecies
    Private _ErrorChecks As IErrorCheckRules

    Friend Sub New(controller As LibraryController, includeErrorChecking As Boolean)

        ' The controller is assigned before AddErrorChecks, which reaches it through
        ' ErrorCheckRules.
        _Controller = controller
        UseErrorChecking = includeErrorChecking
        If UseErrorChecking Then AddErrorChecks()

    End Sub

    Friend Function Load(dr As OleDbDataReader) As Boolean
        ' Rules are checked only after Fetch, so they see the loaded values. A True result means
        ' the reader already sits on the next tree's first row.
        Dim onNextTree As Boolean = Fetch(dr)

        If UseErrorChecking Then ErrorCheckRules.CheckRules()

        Return onNextTree
    End Function

    ''' <summary>
    ''' Implements the <see cref="ITree.Purge"/> method. Sets the state 
    ''' of this record so that the next call to the Save method will
    ''' remove it from the application's record set and delete it 
    ''' from the database. Effectively erasing this record from existence.
    ''' </summary>
    Public Sub Purge() Implements ITree.Purge
        Throw New NotImplementedException("Purge method not implemented.")
    End Sub

    ''' <summary>
    ''' Implements the <see cref="IMeasurementRecord.Remove"/> method. Sets the state 
    ''' of this record so that the next call to the Save method will
    ''' remove it from the application's record set.
    ''' </summary>
    Public Sub Remove() Implements IMeasurementRecord.Remove
        Throw New NotImplementedException("Remove method not implemented.")
    End Sub

    ''' <summary>
    ''' Commits the current state of this record information into 
    ''' the local database.
    ''' </summary>
    Public Sub Save() Implements IMeasurementRecord.Save
        ' The branch order decides which action wins when several flags are set: purge, then
        ' delete, then insert, then update. A new record that is also deleted is never written.
        ' The flags below are cleared after any branch, even when nothing was written. An
        ' exception in a branch skips the clearing, so the flags stay set.
        If IsPurged AndAlso Not IsNew Then
            'Only purge changes which have records to purge in the database
            PurgeMe()
        ElseIf IsDeleted AndAlso Not IsNew Then
            'Only delete records that have records to delete in the database.
            Delete()
        ElseIf IsNew AndAlso Not IsDeleted Then
            'Only insert records that are not deleted.
            Insert()
        ElseIf Not IsNew AndAlso IsDirty Then
            'Only update records that don't need to be deleted and have been changed.
            Update()
        End If
        'Only then is this record is no longer dirty
        _isDirty = False
        'Also the record is no longer new
        _isNew = False
    End Sub

    Private Function Fetch(dr As OleDbDataReader) As Boolean
        Dim onNextTree As Boolean = False

        ' Reads the row the reader is already positioned on, so the caller must have called Read.
        ' NULL columns keep the field defaults.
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

        ' LoadPeriods advances the reader past this tree's rows.
        onNextTree = LoadPeriods(dr)

        ' A record just loaded counts as clean and stored, whatever state it had before.
        _isDirty = False
        _isNew = False
        MakeCalculationsSnapshot()

        Return onNextTree
    End Function

    ''' <summary>
    ''' Reads the Tree measurement periods from the select into the container.
    ''' </summary>
    ''' <param name="dr">The <see cref="OleDbDataReader"/> holding the 
    ''' information to be collected.</param>
    ''' <returns>True, if the reader moved on to another Tree, else false</returns>
    Private Function LoadPeriods(dr As OleDbDataReader) As Boolean
        ' True means the reader stopped on another tree's row, which the caller must load next
        ' without calling Read again. False means the reader is exhausted.
        Dim onNextTree As Boolean = False
        Dim year As Integer

        ' Each row holds one period of one tree. A tree's rows must be consecutive, because
        ' reading stops at the first row of another tree.
        Do
            If TreeID.Equals(dr.GetGuid(dr.GetOrdinal("TreeID"))) Then
                Dim Measurements As New Dictionary(Of String, String)
                For Each projectperiod As ProjectPeriod In _Controller.MeasurementPeriods
                    year = projectperiod.PeriodYear
                    If projectperiod.PeriodID.Equals(dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))) Then
                        LoadPeriodMeasurements(dr, Measurements)
                        Exit For
                    End If
                Next
                ' Each year may be added only once. A second row for the same tree and period
                ' throws ArgumentException.
                _TreeMeasurements.Add(year, Measurements)
            Else
                'The datareader no longer contains records for this Tree. Abandon the population attempt.
                onNextTree = True
                Exit Do
            End If
        Loop While dr.Read()

        'Project periods in the controller for which this tree has no measurements
        'get an entry in which every measurement field is marked with -1.
        For Each projectperiod As ProjectPeriod In _Controller.MeasurementPeriods
            ' Afterwards every controller period has an entry. Periods without a row get every
            ' measurement field set to "-1".
            If Not _TreeMeasurements.ContainsKey(projectperiod.PeriodYear) Then
                Dim Measurements As New Dictionary(Of String, String)
                ' Column names come from the reader's schema, so these entries carry the same keys
                ' as the loaded periods.
                For i = FIRST_MEASUREMENT_FIELD To dr.FieldCount - 1
                    Measurements.Add(dr.GetName(i), NO_VALUE)
                Next
                _TreeMeasurements.Add(projectperiod.PeriodYear, Measurements)
            End If
        Next

        Return onNextTree
    End Function

    ''' <summary>
    ''' Reads the measurements from the select into the container.
    ''' </summary>
    ''' <param name="dr">The <see cref="OleDbDataReader"/> holding the 
    ''' information to be collected.</param>
    Private Sub LoadPeriodMeasurements(dr As OleDbDataReader, measurements As Dictionary(Of String, String))
        Dim key As String = String.Empty
        Dim value As String = String.Empty

        ' Only columns from FIRST_MEASUREMENT_FIELD onward become measurement fields.
        For i As Integer = FIRST_MEASUREMENT_FIELD To dr.FieldCount - 1
            key = dr.GetName(i)
            If dr.HasRows Then
                If Not dr.IsDBNull(i) Then
                    ' IsDate also accepts text that parses as a date, so such text is reformatted
                    ' too. The short date format follows the current culture.
                    If IsDate(dr.GetValue(i)) Then
                        'Dates are stored without their time part.
                        value = Date.Parse(dr.GetValue(i).ToString()).ToShortDateString()
                    Else
                        'Numbers and text values represent themselves.
                        value = dr.GetValue(i).ToString()
                    End If
                Else
                    'This is a field which has NULL value.
                    value = NO_VALUE
                End If
            Else
                'This marks empty values in the application.
                value = NO_VALUE
            End If
            ' Add throws ArgumentException on a repeated column name. NULL and an empty result
            ' both become "-1" above, so a stored -1 looks the same as no value.
            measurements.Add(key, value)
        Next
    End Sub

    ''' <summary>
    ''' Implements the Insert method.
    ''' </summary>
    Private Sub Insert()
        Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()

            ' Inserts one calculation row per calculated year. UpdateCalculations then writes the
            ' values and adds rows for measured years that still lack one.
            InsertCalculations(cn)
        End Using
        MakeCalculationsSnapshot()
    End Sub

    ''' <summary>
    ''' Implements the Update method.
    ''' </summary>
    Private Sub Update()

        'Each original field exists in the database, and there are no additional
        'fields in the database (no deleted fields exist in the database, 
        'so we don't need a delete for this field, so we should only need to 
        'deal with the update specifically. If the value changes so does 
        'the field text.
        If _isDirty Then

        End If

        ' Only a difference from the last calculation snapshot triggers a write.
        If CalculationPeriodsAreDirty() Then
            Using cn = New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                ' All measured periods are written, not only the changed ones. The snapshot taken
                ' afterwards makes the next Update skip values already saved.
                UpdateCalculations(cn)
            End Using
            'Gotta keep the snapshot up to date so that changed
            'calculated values are only saved to the database once.
            MakeCalculationsSnapshot()
        End If

    End Sub

    ''' <summary>
    ''' Inserts the calculation values for this instance 
    ''' of <see cref="TreeProcessListItem"/>
    ''' </summary>
    ''' <param name="cn">An open database connection</param>
    Private Sub InsertCalculations(cn As OleDbConnection)
        For Each year As Integer In _TreeCalculatedPeriods.Keys
            ' Each calculated year must map to a period the controller knows, because the period's
            ' ID and number are what get stored.
            Dim projectperiod As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(year)
            InsertCalculation(cn, projectperiod)
        Next year

        ' Values are written only after the rows exist. UpdateCalculations checks existence again
        ' per period, so measured years without calculated values also get a row.
        UpdateCalculations(cn)
    End Sub

    ''' <summary>
    ''' Inserts one calculation record for this instance 
    ''' of <see cref="TreeProcessListItem"/> and the 
    ''' given period.
    ''' </summary>
    ''' <param name="cn">An open database connection</param>
    ''' <param name="aperiod">A <see cref="ProjectPeriod"/> 
    ''' the database is aware of.</param>
    Private Sub InsertCalculation(cn As OleDbConnection, aperiod As IProjectPeriod)

        ' The row takes the ID of the period's measurement. This method does not check whether
        ' the tree already has a row for the period.
        Dim treecalculationid As Guid = New Guid(GetMeasurementForPeriod(aperiod.PeriodYear, "MeasurementID"))

        Using cm = cn.CreateCommand
            With cm
                .CommandType = CommandType.StoredProcedure
                .CommandText = "VALSAVIK_AddTreeCalculation"
                ' Positional binding applies here too, so the order must match the procedure's
                ' parameter list.
                .Parameters.AddWithValue("TreeCalculationID", treecalculationid)
                .Parameters.AddWithValue("TreeMeasKey", GetMeasurementForPeriod(aperiod.PeriodYear, "TreeMeasKey"))
                ' The audit values are those read by Fetch or the creation-day defaults; nothing
                ' here refreshes them.
                .Parameters.AddWithValue("CreatedDate", CreatedDate)

                .ExecuteNonQuery()
            End With
        End Using
    End Sub

    Private Sub UpdateCalculations(cn As OleDbConnection)
        'For each measured period, make sure a tree calculation record exists
        'in the database, adding it when it is missing so that referential 
        'integrity is kept, and then update it with the current calculated values.
        For Each treeyear In _TreeMeasurements.Keys
            Dim projectperiod As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(treeyear)
            ' Inserting a missing row first means the update below always has a row to change.
            If Not CalculatedExistsInPeriod(_Controller, Me, projectperiod) Then
                InsertCalculation(cn, projectperiod)
            End If
            UpdateCalculation(cn, projectperiod)
        Next

    End Sub

    Private Sub UpdateCalculation(cn As OleDbConnection, aperiod As IProjectPeriod)
        Dim calculationsTable As String = String.Empty
        Dim retrievalid As Integer = 0

        Using cm = cn.CreateCommand
            With cm
                .CommandType = CommandType.StoredProcedure
                calculationsTable = _Controller.TableInfo.TreeCalculations
                .CommandText = "VALSAVIK_UpdateTreeCalculation"
                .Parameters.AddWithValue("TreeMeasKey", GetMeasurementForPeriod(aperiod.PeriodYear, "TreeMeasKey"))
                ' The calculated fields go between TreeMeasKey and the audit values. With
                ' positional binding, their order must match the procedure's parameters.
                _Controller.TableInfo.AddParameters(_TreeCalculatedPeriods, cm, calculationsTable, aperiod.PeriodYear)

                .Parameters.AddWithValue("UpdatedDate", UpdatedDate)
                .Parameters.AddWithValue("UpdUser", LastUpdateUser)
                ' retrievalid stays 0 for every call.
                .Parameters.AddWithValue("RetrievalID", retrievalid)

                .ExecuteNonQuery()
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Implements the Delete method.
    ''' </summary>
    Private Sub Delete()
        Throw New NotImplementedException("ChangeMeasurement method not implemented.")
    End Sub

    ''' <summary>
    ''' Actually deletes in the database.
    ''' </summary>
    Private Sub PurgeMe()
        Throw New NotImplementedException("ChangeMeasurement method not implemented.")
    End Sub

End Class
End Namespace
