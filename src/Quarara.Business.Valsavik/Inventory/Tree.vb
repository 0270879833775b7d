' Represents one tree record in an OleDb database. It holds the tree's identity, its plot
' placement, its species, and its per-period measurement and calculation values, and it handles
' load, insert, update, soft delete and purge through the controller's connection string, stored
' procedures and query definitions. Shared factory methods call private constructors that either
' fetch an existing row by ID or key, or build a new tree inside a plot, and then register and run
' error checks. Property setters and ChangeMeasurement go through OnPropertyChanged, which marks
' the record dirty, rechecks rules and raises events that rebuild the tree key and derive DMR.
' Save picks one action from the purge, delete, new and dirty state, and snapshots of the
' measurement dictionaries separate changed periods from saved ones.
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Core.CommonErrorChecks
Imports Quarara.Business.Validation.Core.Infrastructure

Namespace Inventory

''' <summary>
''' An object containing the core data of the Tree record.
''' </summary>
Public Class Tree
    Implements ITree, IMeasurementRecord, IErrorCheckedObject, ComponentModel.INotifyPropertyChanged
    Private _Controller As LibraryController = Nothing
    ''' <summary>
    ''' Snapshot of the measurements as last loaded or saved. MeasurementPeriodsAreDirty compares
    ''' against it, so while it is empty (a new tree before its first Insert) only the _isDirty flag
    ''' can make the record dirty.
    ''' </summary>
    Private _TreeMeasurementsCopy As New SortedDictionary(Of Integer, Dictionary(Of String, String))
    ''' <summary>
    ''' Snapshot of the calculated values, taken after Fetch; CalculationPeriodsAreDirty compares
    ''' against it.
    ''' </summary>
    Private _TreeCalculatedPeriodsCopy As New SortedDictionary(Of Integer, Dictionary(Of String, String))
    ''' <summary>
    ''' A fresh GUID per instance. Fetch replaces it with the stored ID, and the plot-and-ID
    ''' constructor replaces it with the caller's ID.
    ''' </summary>
    Private _TreeID As Guid = Guid.NewGuid()
    Private _TreePlotID As Guid = Guid.Empty
    Private _TreePlotKey As String = ""
    Private _PlotNumber As Integer = 0
    Private _TreeNumber As Short = 0
    Private _TreeKey As String = ""
    Private _SpeciesCode As Short = 0
    Private _SpeciesName As String = "N/A"
    Private _CreatedDate As Date = Today
    Private _UpdDate As Date = Today
    Private _UpdUser As String = "N/A"
    ''' <summary>
    ''' Maps period year to field name to value as text. Every period from the controller gets an
    ''' entry at load time, and fields with no stored value hold NO_VALUE.
    ''' </summary>
    Private _TreeMeasurements As New SortedDictionary(Of Integer, Dictionary(Of String, String))
    ''' <summary>
    ''' Same shape as the measurements, filled from the calculation procedure.
    ''' </summary>
    Private _TreeCalculatedPeriods As New SortedDictionary(Of Integer, Dictionary(Of String, String))
    Private _recordType As MeasurementRecordType = MeasurementRecordType.Tree
    Private _errorCheckedRecordType As ErrorCheckedRecordType = ErrorCheckedRecordType.Tree
    Private _isDeleted As Boolean = False
    Private _isPurged As Boolean = False
    Private _isDirty As Boolean = False
    Private _isNew As Boolean = True

    Private _ErrorChecks As IErrorCheckRules
    Private _Species As ISpecies
    Private _TreeLifeCycleState As Integer
    ''' <summary>
    ''' Tree number as of the last load or successful update. Update compares against it to choose
    ''' between the key-based and the ID-based procedure.
    ''' </summary>
    Private OriginalTreeNumber As Short
    ''' <summary>
    ''' Period year of the measurement being changed, set by ChangeMeasurement just before events
    ''' are raised. Zero means the change did not come from a measurement, and
    ''' TreeMeasurementChanged resets it to zero after handling.
    ''' </summary>
    Private ChangingMeasurementPeriodYear As Integer

#Region " Properties "
    Public ReadOnly Property TreeID As Guid Implements ITree.TreeID, IMeasurementRecord.RecordID, IErrorCheckedObject.RecordID
        Get
            Return _TreeID
        End Get
    End Property

    Public Property TreePlotID As Guid Implements ITree.TreePlotID
        Get
            Return _TreePlotID
        End Get
        Set(value As Guid)
            ' Setters raise change notification only when the value differs, so assigning the same
            ' value leaves the record clean.
            If Not _TreePlotID.Equals(value) Then
                _TreePlotID = value
                OnPropertyChanged("TreePlotID")
            End If
        End Set
    End Property
    Public ReadOnly Property TreePlotKey As String Implements ITree.TreePlotKey
        Get
            Return _TreePlotKey
        End Get
    End Property
    Public Property PlotNumber As Integer Implements ITree.PlotNumber
        Get
            Return _PlotNumber
        End Get
        Set(value As Integer)
            If Not _PlotNumber.Equals(value) Then
                _PlotNumber = value
                OnPropertyChanged("PlotNumber")
            End If
        End Set
    End Property

    Public Property TreeNumber As Short Implements ITree.TreeNumber
        Get
            Return _TreeNumber
        End Get
        Set(value As Short)
            If Not _TreeNumber.Equals(value) Then
                _TreeNumber = value
                OnPropertyChanged("TreeNumber")
            End If
        End Set
    End Property
    Public Property TreeKey As String Implements ITree.TreeKey
        Get
            Return _TreeKey
        End Get
        Set(value As String)
            ' Nothing is stored as an empty string, so Equals below is not called on a Nothing
            ' value.
            If value Is Nothing Then value = String.Empty
            If Not _TreeKey.Equals(value) Then
                _TreeKey = value
                OnPropertyChanged("TreeKey")
            End If
        End Set
    End Property

    Public ReadOnly Property ThisSpecies As ISpecies Implements ITree.ThisSpecies
        Get
            ' Rebuilt from the current species code on every read rather than cached, so it
            ' follows SpeciesCode changes; the _Species field only keeps the last result.
            _Species = Species.DefineSpecies(_Controller, SpeciesCode)
            Return _Species
        End Get
    End Property
    Public Property SpeciesCode As Short Implements ITree.SpeciesCode
        Get
            Return _SpeciesCode
        End Get
        Set(value As Short)
            If Not _SpeciesCode.Equals(value) Then
                _SpeciesCode = value
                ' The name is looked up through the controller at once, so this setter needs a
                ' controller. Both SpeciesCode and SpeciesName notifications are raised, and each
                ' one marks the record dirty and rechecks rules for that name.
                _SpeciesName = _Controller.GetSpeciesName(_SpeciesCode)
                OnPropertyChanged("SpeciesCode")
                OnPropertyChanged("SpeciesName")
            End If
        End Set
    End Property
    Public ReadOnly Property SpeciesName As String Implements ITree.SpeciesName
        Get
            Return _SpeciesName
        End Get
    End Property

    Public ReadOnly Property LifeCycleState As Integer Implements ITree.LifeCycleState
        Get
            Return _TreeLifeCycleState
        End Get
    End Property
    Public ReadOnly Property CreatedDate As Date Implements ITree.CreatedDate
        Get
            Return _CreatedDate
        End Get
    End Property
    Public ReadOnly Property UpdatedDate As Date Implements ITree.UpdatedDate
        Get
            Return _UpdDate
        End Get
    End Property
    Public ReadOnly Property LastUpdateUser As String Implements ITree.LastUpdateUser
        Get
            Return _UpdUser
        End Get
    End Property

    Public ReadOnly Property Measurements As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements IMeasurementRecord.Measurements
        Get
            Return _TreeMeasurements
        End Get
    End Property
    Public ReadOnly Property CalculatedPeriods As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements ITree.CalculatedPeriods
        Get
            Return _TreeCalculatedPeriods
        End Get
    End Property

    Public ReadOnly Property RecordType As MeasurementRecordType Implements IMeasurementRecord.RecordType
        Get
            Return _recordType
        End Get
    End Property
    Private ReadOnly Property IErrorCheckedObject_RecordType As ErrorCheckedRecordType Implements IErrorCheckedObject.RecordType
        Get
            Return _errorCheckedRecordType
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
            ' A record is dirty either when a scalar property changed since the last load or save,
            ' or when any measurement differs from its snapshot; calculated values are not part of
            ' this test.
            Return _isDirty OrElse MeasurementPeriodsAreDirty()
        End Get
    End Property
    Public ReadOnly Property IsNew As Boolean Implements IMeasurementRecord.IsNew
        Get
            Return _isNew
        End Get
    End Property

    Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
        Get
            ' Rules are created lazily from the controller's validation service with this tree as
            ' target, so _Controller must be set before the first rule check, property change or
            ' validity query.
            If _ErrorChecks Is Nothing Then
                _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
            End If
            Return _ErrorChecks
        End Get
    End Property
    Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements ITree.BrokenErrorChecks, IErrorCheckedObject.BrokenErrorChecks
        Get
            Return ErrorCheckRules.GetBrokenErrorCheckRules()
        End Get
    End Property
    Public ReadOnly Property IsValid As Boolean Implements ITree.IsValid, IErrorCheckedObject.IsValid
        Get
            ' Validity is read from the concrete ErrorCheckRules class, so the cast throws
            ' InvalidCastException if the validation service returns another implementation.
            Return DirectCast(ErrorCheckRules, Global.Quarara.Business.Validation.Core.ErrorCheckRules).IsValid
        End Get
    End Property
    Public ReadOnly Property IsSavable As Boolean Implements ITree.IsSavable
        Get
            ' Only a broken TreeNumber check blocks saving; other broken checks still allow it.
            ' For example, a new tree keeps the default number 0 and fails the minimum-value check
            ' of 1. It cannot be saved until it gets a number of 1 or more that is unused in its
            ' plot.
            Return (IsDirty AndAlso BrokenErrorChecks.GetFirstBrokenCheck("TreeNumber") Is Nothing)
        End Get
    End Property

#End Region ' Properties 

#Region " Validation "
    Private Sub AddErrorChecks()
        _Controller.ValidationService.AddErrorChecks(ErrorCheckRules)
        ' Controller-wide checks are added first, then two TreeNumber checks: a minimum value of 1
        ' and uniqueness within the plot.
        ErrorCheckRules.AddCheck(AddressOf IntegerMinValue, New IntegerMinValueRuleArgs("TreeNumber", 1))
        ErrorCheckRules.AddCheck(AddressOf UniqueTreeNumberRule, New ErrorCheckArgs("TreeNumber"))

    End Sub

    Private Function UniqueTreeNumberRule(ByVal target As Object, ByVal errorCheckArgs As IErrorCheckArgs) As Boolean
        ' Compares against the plot key and the tree ID, not the tree key, so the result is the
        ' same whether or not TreePropertyChanged has rebuilt the key yet.
        Return IsTreeNumberFreeInPlot(_Controller, _TreeNumber, _TreePlotKey, _TreeID, errorCheckArgs)
    End Function
#End Region

#Region " Lifecycle "
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Creates a new tree with a caller-chosen ID inside the given plot, and throws if a tree with
    ''' that ID already exists in the table. Plot fields are copied from the fetched plot, the
    ''' measurement and calculation dictionaries are loaded, and then rules are added and run.
    ''' </summary>
    Private Sub New(ByVal controller As LibraryController, ByVal plotID As Guid, ByVal newTreeID As Guid)

        _Controller = controller
        _TreeID = newTreeID
        ' Reads the key back through the property. On a new instance this is the field's initial
        ' value, and LoadPeriods and LoadCalculations query with it.
        _TreeKey = TreeKey
        If Not Exists(_Controller, Me) Then
            Dim containingplot As Plot = Plot.GetPlot(_Controller, plotID)
            With containingplot
                _TreePlotID = .PlotID
                _PlotNumber = .PlotNumber
                _TreePlotKey = .PlotKey
            End With
            ' One connection is opened for all per-period queries. LoadPeriods must run only once
            ' per instance, because adding a period year twice throws.
            Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                LoadPeriods(cn, _TreeKey)
                LoadCalculations(cn, _TreeKey)
            End Using
            AddErrorChecks()
            ' Running all rules here fills the broken-check list before any property is set, so
            ' IsSavable reflects the defaults straight away.
            ErrorCheckRules.CheckRules()
        Else
            Throw New Exception("Tree ID " & TreeID.ToString & " already exists.")
        End If
        ' Recording the starting number lets the first Update tell whether the tree number, and so
        ' the key, has changed.
        OriginalTreeNumber = _TreeNumber
    End Sub

    ''' <summary>
    ''' Creates a new tree in an already loaded plot, taking the plot ID, number and key from it;
    ''' the tree ID stays the GUID generated by the field initializer.
    ''' </summary>
    Private Sub New(ByVal controller As LibraryController, ByVal containingplot As Plot)

        _Controller = controller
        _TreePlotID = containingplot.PlotID
        _PlotNumber = containingplot.PlotNumber
        _TreePlotKey = containingplot.PlotKey
        _TreeKey = TreeKey
        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            LoadPeriods(cn, _TreeKey)
            LoadCalculations(cn, _TreeKey)
        End Using
        AddErrorChecks()
        ErrorCheckRules.CheckRules()
        OriginalTreeNumber = _TreeNumber
    End Sub

    ''' <summary>
    ''' Loads an existing tree by ID. Fetch throws if no row matches, and rules are added only after
    ''' the values are in place.
    ''' </summary>
    Private Sub New(ByVal controller As LibraryController, ByVal treeID As Guid)

        _Controller = controller
        Fetch(treeID)
        AddErrorChecks()
        ErrorCheckRules.CheckRules()
        OriginalTreeNumber = _TreeNumber
    End Sub

    ''' <summary>
    ''' Same as the ID constructor, but looks the tree up by its key.
    ''' </summary>
    Private Sub New(ByVal controller As LibraryController, ByVal treekey As String)

        _Controller = controller
        Fetch(treekey)
        AddErrorChecks()
        ErrorCheckRules.CheckRules()
        OriginalTreeNumber = _TreeNumber
    End Sub

    Public Shared Function NewTree(ByVal controller As LibraryController, ByVal plotid As Guid) As Tree
        ' Loads the plot first so the new tree can copy its plot number and key.
        Dim containingPlot As Plot = Plot.GetPlot(controller, plotid)
        Return New Tree(controller, containingPlot)
    End Function

    Public Shared Function NewTree(ByVal controller As LibraryController, ByVal containingplot As Plot) As Tree
        Return New Tree(controller, containingplot)
    End Function

    Public Shared Function NewTree(ByVal controller As LibraryController, ByVal plotID As Guid, ByVal treeID As Guid) As Tree
        Return New Tree(controller, plotID, treeID)
    End Function

    Public Shared Function GetTree(ByVal controller As LibraryController, ByVal treeID As Guid) As Tree
        Return New Tree(controller, treeID)
    End Function

    Public Shared Function GetTree(ByVal controller As LibraryController, ByVal treekey As String) As Tree
        Return New Tree(controller, treekey)
    End Function

    Public Sub Save() Implements IMeasurementRecord.Save

        ' Branches are tested in order, so purge wins over delete, and a record that is both new
        ' and deleted or purged is never written. Insert and Update both require IsSavable; a
        ' record that is not savable is left unwritten, but its dirty flag is still cleared below.
        If IsPurged AndAlso Not IsNew Then
            PurgeMe()
        ElseIf IsDeleted AndAlso Not IsNew Then
            Delete()
        ElseIf IsNew AndAlso Not IsDeleted AndAlso Not IsPurged AndAlso IsSavable Then
            Insert()
            ' Cleared only after Insert returns, so an insert that throws leaves the record new
            ' and a retry inserts again.
            _isNew = False
        ElseIf Not IsNew AndAlso IsSavable Then
            Update()
            ' The saved number becomes the baseline, so the next Update uses the key-based
            ' procedure unless the number changes again.
            OriginalTreeNumber = _TreeNumber
        End If
        ' The dirty flag is cleared after every call, whichever branch ran.
        _isDirty = False
    End Sub

    Public Sub Remove() Implements IMeasurementRecord.Remove
        ' Only flags the record; the deletion reaches the database on the next Save.
        _isDeleted = True
    End Sub

    Public Sub Purge() Implements ITree.Purge
        ' Only flags the record; PurgeMe runs on the next Save, and only if the record is not new.
        _isPurged = True
    End Sub

#End Region '  Lifecycle 

#Region " Data Access "
    Public Sub SetController(controller As Core.ILibraryController) Implements ITree.SetController
        ' CType throws InvalidCastException when the controller is not a LibraryController.
        _Controller = CType(controller, LibraryController)
    End Sub

    ''' <summary>
    ''' Reads the tree row by ID, then loads every period's measurements and calculations over the
    ''' same connection. It then takes snapshots and marks the record clean and not new.
    ''' </summary>
    Private Sub Fetch(treeID As Guid)
        Dim periodYear As Integer = 0
        If _Controller.MeasurementPeriods.Count > 1 Then
            periodYear = CType(_Controller.MeasurementPeriods(_Controller.MeasurementPeriods.Count - 2), ProjectPeriod).PeriodYear
        Else
            If _Controller.MeasurementPeriods.Count = 1 Then
                periodYear = CType(_Controller.MeasurementPeriods(0), ProjectPeriod).PeriodYear
            Else
                periodYear = _Controller.CurrentMeasurementPeriod.PeriodYear
            End If
        End If
        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cmdGetTree As OleDb.OleDbCommand = cn.CreateCommand
                cmdGetTree.CommandType = CommandType.StoredProcedure
                cmdGetTree.CommandText = "VALSAVIK_GetTreeById"
                cmdGetTree.Parameters.AddWithValue("TreeID", treeID)
                Using dr As OleDb.OleDbDataReader = cmdGetTree.ExecuteReader
                    ' Only the first row returned is used, and a missing row throws. Each column
                    ' that is NULL leaves its field at the initializer value.
                    If Not dr.Read() Then Throw New Exception("Tree ID " & treeID.ToString & " does not exist.")
                    If Not dr.IsDBNull(dr.GetOrdinal("TreeID")) Then _TreeID = dr.GetGuid(dr.GetOrdinal("TreeID"))
                    If Not dr.IsDBNull(dr.GetOrdinal("PlotID")) Then _TreePlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))
                    If Not dr.IsDBNull(dr.GetOrdinal("PlotKey")) Then _TreePlotKey = dr.GetString(dr.GetOrdinal("PlotKey"))
                    If Not dr.IsDBNull(dr.GetOrdinal("PlotNumber")) Then _PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))
                    If Not dr.IsDBNull(dr.GetOrdinal("TreeNumber")) Then _TreeNumber = dr.GetInt16(dr.GetOrdinal("TreeNumber"))
                    If Not dr.IsDBNull(dr.GetOrdinal("TreeKey")) Then _TreeKey = dr.GetString(dr.GetOrdinal("TreeKey"))
                    If Not dr.IsDBNull(dr.GetOrdinal("SpeciesCode")) Then _SpeciesCode = dr.GetInt16(dr.GetOrdinal("SpeciesCode"))
                    If Not dr.IsDBNull(dr.GetOrdinal("SpeciesName")) Then _SpeciesName = dr.GetString(dr.GetOrdinal("SpeciesName"))
                    If Not dr.IsDBNull(dr.GetOrdinal("Created")) Then _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))
                    If Not dr.IsDBNull(dr.GetOrdinal("Updated")) Then _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))
                    If Not dr.IsDBNull(dr.GetOrdinal("UpdUser")) Then _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))
                End Using
            End Using
            ' The per-period loads use the key just read from the row.
            LoadPeriods(cn, _TreeKey)
            LoadCalculations(cn, _TreeKey)
        End Using
        ' Snapshots are taken after both loads so that MeasurementPeriodsAreDirty starts out
        ' false.
        MakePeriodsSnapshot()
        MakeCalculationsSnapshot()
        _isDirty = False
        _isNew = False
    End Sub

    ''' <summary>
    ''' Same steps as the ID overload, with the row found by tree key.
    ''' </summary>
    Private Sub Fetch(treeKey As String)
        Dim periodYear As Integer = 0
        If _Controller.MeasurementPeriods.Count > 1 Then
            periodYear = CType(_Controller.MeasurementPeriods(_Controller.MeasurementPeriods.Count - 2), ProjectPeriod).PeriodYear
        Else
            If _Controller.MeasurementPeriods.Count = 1 Then
                periodYear = CType(_Controller.MeasurementPeriods(0), ProjectPeriod).PeriodYear
            Else
                periodYear = _Controller.CurrentMeasurementPeriod.PeriodYear
            End If
        End If
        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cmdGetTree As OleDb.OleDbCommand = cn.CreateCommand
                cmdGetTree.CommandType = CommandType.StoredProcedure
                cmdGetTree.CommandText = "VALSAVIK_GetTreeByKey"
                cmdGetTree.Parameters.AddWithValue("TreeKey", treeKey)
                Using dr As OleDb.OleDbDataReader = cmdGetTree.ExecuteReader
                    If Not dr.Read() Then Throw New Exception("Tree key " & treeKey & " does not exist.")
                    If Not dr.IsDBNull(dr.GetOrdinal("TreeID")) Then _TreeID = dr.GetGuid(dr.GetOrdinal("TreeID"))
                    If Not dr.IsDBNull(dr.GetOrdinal("PlotID")) Then _TreePlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))
                    If Not dr.IsDBNull(dr.GetOrdinal("PlotKey")) Then _TreePlotKey = dr.GetString(dr.GetOrdinal("PlotKey"))
                    If Not dr.IsDBNull(dr.GetOrdinal("PlotNumber")) Then _PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))
                    If Not dr.IsDBNull(dr.GetOrdinal("TreeNumber")) Then _TreeNumber = dr.GetInt16(dr.GetOrdinal("TreeNumber"))
                    If Not dr.IsDBNull(dr.GetOrdinal("TreeKey")) Then _TreeKey = dr.GetString(dr.GetOrdinal("TreeKey"))
                    If Not dr.IsDBNull(dr.GetOrdinal("SpeciesCode")) Then _SpeciesCode = dr.GetInt16(dr.GetOrdinal("SpeciesCode"))
                    If Not dr.IsDBNull(dr.GetOrdinal("SpeciesName")) Then _SpeciesName = dr.GetString(dr.GetOrdinal("SpeciesName"))
                    If Not dr.IsDBNull(dr.GetOrdinal("Created")) Then _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))
                    If Not dr.IsDBNull(dr.GetOrdinal("Updated")) Then _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))
                    If Not dr.IsDBNull(dr.GetOrdinal("UpdUser")) Then _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))
                End Using
            End Using
            LoadPeriods(cn, _TreeKey)
            LoadCalculations(cn, _TreeKey)
        End Using
        MakePeriodsSnapshot()
        MakeCalculationsSnapshot()
        _isDirty = False
        _isNew = False
    End Sub

    ''' <summary>
    ''' Adds one dictionary per controller measurement period, keyed by PeriodYear, then fills it
    ''' from a per-period stored procedure. A repeated period year throws ArgumentException from
    ''' SortedDictionary.Add.
    ''' </summary>
    Private Sub LoadPeriods(cn As OleDb.OleDbConnection, treeKey As String)
        For Each period As ProjectPeriod In _Controller.MeasurementPeriods
            Dim entry As New Dictionary(Of String, String)
            ' The entry is added before it is filled, so it is in place even when the procedure
            ' returns no row.
            _TreeMeasurements.Add(period.PeriodYear, entry)
            Using cmdGetTreeMeasurements As OleDb.OleDbCommand = cn.CreateCommand()
                cmdGetTreeMeasurements.CommandType = CommandType.StoredProcedure
                cmdGetTreeMeasurements.CommandText = "_prjVALSAVIK_GetTreeMeasurementsForPeriodByKey"
                cmdGetTreeMeasurements.Parameters.AddWithValue("TreeKey", treeKey)
                cmdGetTreeMeasurements.Parameters.AddWithValue("PeriodID", period.PeriodID)
                Using dr As OleDb.OleDbDataReader = cmdGetTreeMeasurements.ExecuteReader
                    LoadPeriodMeasurements(dr, entry)
                End Using
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Mirrors LoadPeriods for calculated values, using the calculation procedure and
    ''' _TreeCalculatedPeriods.
    ''' </summary>
    Private Sub LoadCalculations(cn As OleDb.OleDbConnection, treeKey As String)
        For Each period As ProjectPeriod In _Controller.MeasurementPeriods
            Dim entry As New Dictionary(Of String, String)
            _TreeCalculatedPeriods.Add(period.PeriodYear, entry)
            Using cmdGetTreeCalculations As OleDb.OleDbCommand = cn.CreateCommand()
                cmdGetTreeCalculations.CommandType = CommandType.StoredProcedure
                cmdGetTreeCalculations.CommandText = "VALSAVIK_GetTreeCalculationsForPeriodByKey"
                cmdGetTreeCalculations.Parameters.AddWithValue("TreeKey", treeKey)
                cmdGetTreeCalculations.Parameters.AddWithValue("PeriodID", period.PeriodID)
                Using dr As OleDb.OleDbDataReader = cmdGetTreeCalculations.ExecuteReader
                    LoadPeriodCalculations(dr, entry)
                End Using
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Records every column of the result, even when there is no row, so each period gets the same
    ''' field names. Only the first row is read. A NULL column or an empty result gives NO_VALUE,
    ''' other values are stored with ToString, and a duplicate column name makes Add throw.
    ''' </summary>
    Private Sub LoadPeriodMeasurements(ByVal dr As OleDb.OleDbDataReader, measurements As Dictionary(Of String, String))
        Dim fname As String = String.Empty
        Dim fvalue As String = String.Empty
        Dim fctr As Integer = 0
        ' The result of Read is not used; HasRows below decides between real values and NO_VALUE.
        dr.Read()
        For fctr = 0 To dr.FieldCount - 1
            fname = dr.GetName(fctr)
            If dr.HasRows Then
                If Not dr.IsDBNull(fctr) Then
                    fvalue = dr.GetValue(fctr).ToString()
                Else
                    fvalue = NO_VALUE
                End If
            Else
                fvalue = NO_VALUE
            End If
            measurements.Add(fname, fvalue)
        Next
    End Sub

    ''' <summary>
    ''' Same as LoadPeriodMeasurements, writing into the calculations dictionary.
    ''' </summary>
    Private Sub LoadPeriodCalculations(ByVal dr As OleDb.OleDbDataReader, calculations As Dictionary(Of String, String))
        Dim fname As String = String.Empty
        Dim fvalue As String = String.Empty
        Dim fctr As Integer = 0
        dr.Read()
        For fctr = 0 To dr.FieldCount - 1
            fname = dr.GetName(fctr)
            If dr.HasRows Then
                If Not dr.IsDBNull(fctr) Then
                    fvalue = dr.GetValue(fctr).ToString()
                Else
                    fvalue = NO_VALUE
                End If
            Else
                fvalue = NO_VALUE
            End If
            calculations.Add(fname, fvalue)
        Next
    End Sub

    ''' <summary>
    ''' Writes the tree row with the factory's create text. It then inserts and fills a measurement
    ''' row for each period over the same connection, and finally snapshots the measurements so the
    ''' saved values count as clean.
    ''' </summary>
    Private Sub Insert()

        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cmdInsert As OleDb.OleDbCommand = cn.CreateCommand
                ' Set before DoInsertUpdate so the CreatedDate parameter carries today's date.
                _CreatedDate = Today  ' Default to Today
                cmdInsert.CommandText = _Controller.QueryDefinitionFactory(Me).CreateText
                DoInsertUpdate(cmdInsert)
            End Using
            InsertPeriods(cn)
        End Using
        MakePeriodsSnapshot()

    End Sub

    ''' <summary>
    ''' The tree row is rewritten only when a scalar property changed. Measurement rows are
    ''' rewritten only when some measurement differs from the snapshot, and each step uses its own
    ''' connection.
    ''' </summary>
    Private Sub Update()
        If _isDirty Then
            Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                Using cmdUpdate As OleDb.OleDbCommand = cn.CreateCommand
                    cmdUpdate.CommandType = CommandType.StoredProcedure
                    ' When the number is unchanged the key-based procedure is chosen, otherwise
                    ' the ID-based one. A changed number also means TreePropertyChanged has
                    ' already rebuilt _TreeKey.
                    If _TreeNumber.Equals(OriginalTreeNumber) Then
                        cmdUpdate.CommandText = "VALSAVIK_UpdateTreeByKey"
                    Else
                        cmdUpdate.CommandText = "VALSAVIK_UpdateTreeById"
                    End If
                    DoInsertUpdate(cmdUpdate)
                End Using
            End Using
        End If
        If MeasurementPeriodsAreDirty() Then
            Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                UpdatePeriods(cn)
            End Using
            MakePeriodsSnapshot()
        End If
    End Sub

    ''' <summary>
    ''' Stamps the update date and user on the object before binding, so the values sent and the
    ''' properties agree. OleDb binds parameters by position, so this order must match the create
    ''' text and both update procedures; the retrieval ID is always sent as 0.
    ''' </summary>
    Private Sub DoInsertUpdate(ByVal cm As OleDb.OleDbCommand)
        _UpdDate = Today
        _UpdUser = "appuser"
        Dim retrievalID As Integer = 0
        With cm
            .Parameters.AddWithValue("TreeID", _TreeID)
            .Parameters.AddWithValue("PlotID", _TreePlotID)
            .Parameters.AddWithValue("PlotKey", _TreePlotKey)
            .Parameters.AddWithValue("PlotNumber", _PlotNumber)
            .Parameters.AddWithValue("TreeKey", _TreeKey)
            .Parameters.AddWithValue("TreeNumber", _TreeNumber)
            .Parameters.AddWithValue("SpeciesCode", _SpeciesCode)
            .Parameters.AddWithValue("CreatedDate", _CreatedDate)
            .Parameters.AddWithValue("UpdatedDate", _UpdDate)
            .Parameters.AddWithValue("UpdUser", _UpdUser)
            .Parameters.AddWithValue("RetrievalID", retrievalID)
            .ExecuteNonQuery()
        End With
    End Sub

    ''' <summary>
    ''' Inserts a measurement row for every period year in the dictionary, then runs UpdatePeriods,
    ''' which finds each row present and writes the field values into it.
    ''' </summary>
    Private Sub InsertPeriods(cn As OleDb.OleDbConnection)
        For Each periodyear As Integer In _TreeMeasurements.Keys
            ' GetPeriodForYear maps the dictionary key back to the controller's period, whose ID
            ' and number the inserts need.
            Dim period As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(periodyear)
            InsertPeriod(cn, period)
        Next
        UpdatePeriods(cn)
    End Sub

    ''' <summary>
    ''' Same pattern as InsertPeriods for calculated values: insert a calculation row per period,
    ''' then update them.
    ''' </summary>
    Private Sub InsertCalculations(cn As OleDb.OleDbConnection)
        For Each periodyear As Integer In _TreeCalculatedPeriods.Keys
            Dim period As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(periodyear)
            InsertCalculation(cn, period)
        Next
        UpdateCalculations(cn)
    End Sub

    ''' <summary>
    ''' Builds the measurement key from the tree key and the two-digit period number; for example,
    ''' tree key P1-0007 and period 3 give P1-0007-03. Two statements run on one command: first the
    ''' main measurement row with dates and user, then the custom measurement row sharing the same
    ''' new ID and key.
    ''' </summary>
    Private Sub InsertPeriod(cn As OleDb.OleDbConnection, aperiod As IProjectPeriod)
        Dim measurementID As Guid = System.Guid.NewGuid
        Dim measurementKey As String = String.Format("{0}-{1:00}", _TreeKey, aperiod.Number)
        Using cm As OleDb.OleDbCommand = cn.CreateCommand
            With cm
                .CommandType = CommandType.Text
                .CommandText = CType(_Controller.QueryDefinitionFactory(Me), TreeQueryDefinition).CreateTreeMeasurementText
                .Parameters.AddWithValue("TreeMeasurementID", measurementID)
                .Parameters.AddWithValue("TreeMeasKey", measurementKey)
                .Parameters.AddWithValue("TreeID", _TreeID)
                .Parameters.AddWithValue("TreeKey", _TreeKey)
                .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                .Parameters.AddWithValue("PeriodNumber", aperiod.Number)
                .Parameters.AddWithValue("CreatedDate", CreatedDate)
                .Parameters.AddWithValue("UpdatedDate", UpdatedDate)
                .Parameters.AddWithValue("UpdUser", LastUpdateUser)
                .ExecuteNonQuery()
                ' Clearing is needed because positional binding would otherwise send the previous
                ' statement's parameters first.
                .Parameters.Clear()
                .CommandText = CType(_Controller.QueryDefinitionFactory(Me), TreeQueryDefinition).CreateTreeCustomMeasurementText
                .Parameters.AddWithValue("TreeMeasurementID", measurementID)
                .Parameters.AddWithValue("TreeMeasKey", measurementKey)
                .ExecuteNonQuery()
            End With
        End Using
    End Sub

    Private Sub InsertCalculation(cn As OleDb.OleDbConnection, aperiod As IProjectPeriod)

        ' The calculation ID reuses the MeasurementID value stored for that period. If that text
        ' is not a GUID string, the Guid constructor throws FormatException.
        Dim calculationID As Guid = New Guid(GetMeasurementForPeriod(aperiod.PeriodYear, "MeasurementID"))
        Using cm As OleDb.OleDbCommand = cn.CreateCommand
            With cm
                .CommandType = CommandType.StoredProcedure
                .CommandText = "VALSAVIK_AddTreeCalculation"
                .Parameters.AddWithValue("TreeCalculationID", calculationID)
                .Parameters.AddWithValue("TreeMeasKey", GetMeasurementForPeriod(aperiod.PeriodYear, "TreeMeasKey"))
                .Parameters.AddWithValue("CreatedDate", CreatedDate)
                .ExecuteNonQuery()
            End With
        End Using
    End Sub

    ''' <summary>
    ''' For each period year, inserts the measurement row if the database has none for this tree and
    ''' period, then always updates it. Each existence test opens its own connection.
    ''' </summary>
    Private Sub UpdatePeriods(cn As OleDb.OleDbConnection)
        For Each periodyear As Integer In _TreeMeasurements.Keys
            Dim period As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(periodyear)
            If Not MeasurementExistsInPeriod(_Controller, Me, period) Then
                InsertPeriod(cn, period)
            End If
            UpdatePeriod(cn, period)
        Next
    End Sub
    ''' <summary>
    ''' Walks the measurement period years, inserting a calculation row where none exists and then
    ''' updating each one.
    ''' </summary>
    Private Sub UpdateCalculations(cn As OleDb.OleDbConnection)
        For Each periodyear As Integer In _TreeMeasurements.Keys
            Dim period As IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(periodyear)
            If Not CalculatedExistsInPeriod(_Controller, Me, period) Then
                InsertCalculation(cn, period)
            End If
            UpdateCalculation(cn, period)
        Next
    End Sub

    ''' <summary>
    ''' Sends the fixed identifying parameters, then the period's field values for the standard and
    ''' the custom measurement tables, then dates, user and retrieval ID. This order matches the
    ''' procedure's positional parameters, and the measurement key is built the same way as in
    ''' InsertPeriod.
    ''' </summary>
    Private Sub UpdatePeriod(cn As OleDb.OleDbConnection, aperiod As IProjectPeriod)
        Dim periodtablename As String = String.Empty
        Dim retrievalID As Integer = 0
        Using cmdUpdateTreeMeasurement As OleDb.OleDbCommand = cn.CreateCommand
            With cmdUpdateTreeMeasurement
                .CommandType = CommandType.StoredProcedure
                .CommandText = "_prjVALSAVIK_UpdateTreeMeasurement"
                .Parameters.AddWithValue("TreeID", _TreeID)
                .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                .Parameters.AddWithValue("TreeMeasKey", String.Format("{0}-{1:00}", _TreeKey, aperiod.Number))
                .Parameters.AddWithValue("TreeKey", _TreeKey)
                .Parameters.AddWithValue("PeriodNumber", aperiod.Number)
                ' Add measurement parameters for PeriodMeasurements table
                periodtablename = _Controller.TableInfo.TreeMeasurements
                ' Both AddParameters calls read from the same measurements dictionary for this
                ' period year, once per table name.
                _Controller.TableInfo.AddParameters(_TreeMeasurements, cmdUpdateTreeMeasurement, periodtablename, aperiod.PeriodYear)
                ' Add measurement parameters for CustomPeriodMeasuremnts table
                periodtablename = _Controller.TableInfo.TreeCustomMeasurements
                _Controller.TableInfo.AddParameters(_TreeMeasurements, cmdUpdateTreeMeasurement, periodtablename, aperiod.PeriodYear)
                .Parameters.AddWithValue("CreatedDate", CreatedDate)
                .Parameters.AddWithValue("UpdatedDate", UpdatedDate)
                .Parameters.AddWithValue("UpdUser", LastUpdateUser)
                .Parameters.AddWithValue("RetrievalID", retrievalID)
                .ExecuteNonQuery()
            End With
        End Using

    End Sub
    ''' <summary>
    ''' Identifies the calculation row by the TreeMeasKey stored in this period's measurements, then
    ''' adds the calculated values, update date, user and retrieval ID.
    ''' </summary>
    Private Sub UpdateCalculation(cn As OleDb.OleDbConnection, aperiod As IProjectPeriod)
        Dim periodtablename As String = String.Empty
        Dim retrievalID As Integer = 0
        Using cm As OleDb.OleDbCommand = cn.CreateCommand
            With cm
                .CommandType = CommandType.StoredProcedure
                periodtablename = _Controller.TableInfo.TreeCalculations
                .CommandText = "VALSAVIK_UpdateTreeCalculation"
                .Parameters.AddWithValue("TreeMeasKey", GetMeasurementForPeriod(aperiod.PeriodYear, "TreeMeasKey"))
                _Controller.TableInfo.AddParameters(_TreeCalculatedPeriods, cm, periodtablename, aperiod.PeriodYear)
                .Parameters.AddWithValue("UpdatedDate", UpdatedDate)
                .Parameters.AddWithValue("UpdUser", LastUpdateUser)
                .Parameters.AddWithValue("RetrievalID", retrievalID)
                .ExecuteNonQuery()
            End With
        End Using

    End Sub


    ''' <summary>
    ''' Sends the tree ID and the deleted flag to the factory's delete text; Save calls it only for
    ''' records that are not new.
    ''' </summary>
    Private Sub Delete()
        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cmDelete As OleDb.OleDbCommand = cn.CreateCommand
                cmDelete.CommandType = CommandType.Text
                cmDelete.CommandText = _Controller.QueryDefinitionFactory(Me).DeleteText
                cmDelete.Parameters.AddWithValue("TreeID", _TreeID)
                cmDelete.Parameters.AddWithValue("Delete", _isDeleted)
                cmDelete.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Runs the factory's purge text for this tree ID; Save prefers it over Delete when both flags
    ''' are set.
    ''' </summary>
    Private Sub PurgeMe()
        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cmPurge As OleDb.OleDbCommand = cn.CreateCommand
                cmPurge.CommandType = CommandType.Text
                cmPurge.CommandText = _Controller.QueryDefinitionFactory(Me).PurgeText
                cmPurge.Parameters.AddWithValue("TreeID", _TreeID)
                cmPurge.ExecuteNonQuery()
            End Using
        End Using
    End Sub

#End Region ' Data Access 

#Region " Event Processing "
    Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Public Event DataChanged() Implements IMeasurementRecord.DataChanged

    ''' <summary>
    ''' Every setter and ChangeMeasurement passes through here. The record is marked dirty and only
    ''' the rules for the named field are rechecked before any handler runs, so subscribers and the
    ''' handlers below see updated broken checks.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal fieldname As String)
        _isDirty = True
        ErrorCheckRules.CheckRules(fieldname)
        RaiseEvent DataChanged()
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(fieldname))
    End Sub

    Private Sub TreePropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged

        ' Prevent recursive events from firing.
        Select Case e.PropertyName
            Case "TreeNumber"
                ' Rebuilds the key from the plot key and a four-digit tree number; for example,
                ' plot key P1 and tree number 7 give P1-0007.
                _TreeKey = String.Format("{0}-{1:0000}", _TreePlotKey, _TreeNumber)
        End Select

    End Sub

    Private Sub TreeMeasurementChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        ' Exit sub if no measurement period is specified
        If ChangingMeasurementPeriodYear = 0 Then Return

        ' Determine which measurement was changed
        Select Case e.PropertyName
            Case "DMUML"
                ComputeDMR()
        End Select
        ' Resetting here keeps a later scalar property change from being treated as a measurement
        ' change. ComputeDMR's own ChangeMeasurement call re-enters this handler for DMR, which
        ' also ends by resetting to zero.
        ChangingMeasurementPeriodYear = 0
    End Sub

    ''' <summary>
    ''' Derives DMR as the sum of the three digits of DMUML for the period being changed; for
    ''' example, DMUML 235 gives 2+3+5 = 10, and 7 is padded to 007 and gives 7. An empty or
    ''' NO_VALUE DMUML keeps the default 000: empty writes an empty DMR, while NO_VALUE writes 0. A
    ''' value longer than three characters throws, and a non-digit makes CInt throw.
    ''' </summary>
    Private Sub ComputeDMR()
        ' Obtain DMUML
        Dim dmuml As String = "000"
        If Not String.IsNullOrEmpty(GetMeasurementForPeriod(ChangingMeasurementPeriodYear, "DMUML")) Then
            If Not GetMeasurementForPeriod(ChangingMeasurementPeriodYear, "DMUML").Equals(NO_VALUE) Then
                dmuml = GetMeasurementForPeriod(ChangingMeasurementPeriodYear, "DMUML")
            End If
        End If

        ' Left-zero pad the DMUML value
        If dmuml.Length = 1 Then
            dmuml = "00" & dmuml
        End If
        If dmuml.Length = 2 Then
            dmuml = "0" & dmuml
        End If
        If Not dmuml.Length = 3 Then
            Throw New Exception(String.Format("Invalid DMUML entry. Entry must be exactly three positions.{0}Unable to compute DMR value.", Environment.NewLine))
        End If

        ' Perform the DMR calculation
        Dim dmr As Integer = CInt(Mid(dmuml, 1, 1)) + CInt(Mid(dmuml, 2, 1)) + CInt(Mid(dmuml, 3, 1))

        ' Assign the value to DMR.
        If _TreeMeasurements(ChangingMeasurementPeriodYear).Keys.Contains("DMR") Then
            ' Reached only when the period has a DMR field. An empty DMUML clears DMR; otherwise
            ' the sum is written through ChangeMeasurement, which raises a DMR change and marks
            ' the record dirty.
            If String.IsNullOrEmpty(GetMeasurementForPeriod(ChangingMeasurementPeriodYear, "DMUML")) Then
                ChangeMeasurement(ChangingMeasurementPeriodYear, "DMR", String.Empty)
            Else
                ChangeMeasurement(ChangingMeasurementPeriodYear, "DMR", dmr.ToString)
            End If
        End If

    End Sub

#End Region ' Event Processing 

#Region " Data and Calculations "
    ' Code for the data and calculation for the measurement records.
    ' This code resides here so that it can remain consistent across
    ' all library types.

#Region "Measurements"
    ''' <summary>
    ''' Returns an empty string when the period year or the field is missing, so a missing field
    ''' reads like a stored empty value; fields loaded without data return NO_VALUE instead.
    ''' </summary>
    Public Function GetMeasurementForPeriod(period As Integer, fieldName As String) As String Implements IMeasurementRecord.GetMeasurementForPeriod
        If Not _TreeMeasurements.Keys.Contains(period) Then Return String.Empty
        If Not _TreeMeasurements(period).Keys.Contains(fieldName) Then Return String.Empty
        Return _TreeMeasurements(period)(fieldName)
    End Function

    Public Function HasMeasurementPeriod(period As Integer) As Boolean Implements IMeasurementRecord.HasMeasurementPeriod
        If _TreeMeasurements.Keys.Contains(period) Then Return True
        Return False
    End Function

    Public Function HasMeasurementField(fieldName As String) As Boolean Implements IMeasurementRecord.HasMeasurementField
        ' Only the latest period year is checked, since the SortedDictionary keeps years in
        ' ascending order. With no periods loaded, Last throws InvalidOperationException.
        Dim lastPeriodYear As Integer = _TreeMeasurements.Keys.Last
        If _TreeMeasurements(lastPeriodYear).Keys.Contains(fieldName) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Unlike GetMeasurementForPeriod, the indexers here throw KeyNotFoundException for an unknown
    ''' period year or field. Nothing happens when the value is unchanged. Otherwise the period year
    ''' is recorded before OnPropertyChanged so TreeMeasurementChanged knows which period to use,
    ''' and the field name becomes the event's property name.
    ''' </summary>
    Public Sub ChangeMeasurement(periodyear As Integer, fieldname As String, value As String) Implements IMeasurementRecord.ChangeMeasurement
        If value Is Nothing Then value = String.Empty
        If Not _TreeMeasurements(periodyear)(fieldname).Equals(value) Then
            _TreeMeasurements(periodyear)(fieldname) = value
            ChangingMeasurementPeriodYear = periodyear
            OnPropertyChanged(fieldname)
        End If

    End Sub
#End Region ' Measurements

#Region " Calculations "
    Public Function GetCalculationForPeriod(period As Integer, fieldName As String) As String Implements ITree.GetCalculationForPeriod
        Throw New NotImplementedException("GetCalculationForPeriod method not implemented.")
    End Function

    Public Function HasCalculatedPeriod(period As Integer) As Boolean Implements ITree.HasCalculatedPeriod
        If _TreeCalculatedPeriods.Keys.Contains(period) Then Return True
        Return False
    End Function

    Public Function HasCalculatedField(fieldName As String) As Boolean Implements ITree.HasCalculatedField
        ' As with measurements, the field set of the latest period year decides, and an empty
        ' dictionary makes Last throw.
        Dim lastPeriodYear As Integer = _TreeCalculatedPeriods.Keys.Last
        If _TreeCalculatedPeriods(lastPeriodYear).Keys.Contains(fieldName) Then Return True
        Return False
    End Function

    Public Sub ChangeCalculatedField(periodyear As Integer, fieldname As String, value As String) Implements ITree.ChangeCalculatedField
        Throw New NotImplementedException("ChangeCalculated method not implemented.")
    End Sub

#End Region ' Calculations 

#End Region ' Data and Calculations


    ''' <summary>
    ''' Clears the old snapshot, then copies each period's dictionary into a new one so later edits
    ''' to the live measurements do not reach the snapshot.
    ''' </summary>
    Private Sub MakePeriodsSnapshot()
        _TreeMeasurementsCopy.Clear()
        For Each year As Integer In _TreeMeasurements.Keys
            Dim periodmeasures As New Dictionary(Of String, String)
            _TreeMeasurementsCopy.Add(year, periodmeasures)
            For Each fieldname As String In _TreeMeasurements(year).Keys
                Dim value As String = _TreeMeasurements(year)(fieldname)
                periodmeasures.Add(fieldname, value)
            Next
        Next
    End Sub

    Private Sub MakeCalculationsSnapshot()
        _TreeCalculatedPeriodsCopy.Clear()
        For Each year As Integer In _TreeCalculatedPeriods.Keys
            Dim periodmeasures As New Dictionary(Of String, String)
            _TreeCalculatedPeriodsCopy.Add(year, periodmeasures)
            For Each fieldname As String In _TreeCalculatedPeriods(year).Keys
                Dim value As String = _TreeCalculatedPeriods(year)(fieldname)
                periodmeasures.Add(fieldname, value)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Walks the snapshot, not the live data, and stops at the first field whose current value
    ''' differs, for example a DMUML changed from 123 to 124. It returns false when the snapshot is
    ''' empty.
    ''' </summary>
    Private Function MeasurementPeriodsAreDirty() As Boolean
        Dim dirtyperiods As Boolean = False
        For Each year As Integer In _TreeMeasurementsCopy.Keys
            For Each fieldname As String In _TreeMeasurementsCopy(year).Keys
                Dim curvalueofperiodmeasure As String = _TreeMeasurements(year)(fieldname)
                Dim saveValueOfPeriodMeasure As String = _TreeMeasurementsCopy(year)(fieldname)
                dirtyperiods = Not saveValueOfPeriodMeasure.Equals(curvalueofperiodmeasure)
                If dirtyperiods Then Return dirtyperiods
            Next
        Next
        Return dirtyperiods
    End Function

    ''' <summary>
    ''' Same comparison for the calculated values against their snapshot.
    ''' </summary>
    Private Function CalculationPeriodsAreDirty() As Boolean
        Dim dirtyperiods As Boolean = False
        For Each year As Integer In _TreeCalculatedPeriodsCopy.Keys
            For Each fieldname As String In _TreeCalculatedPeriodsCopy(year).Keys
                Dim curvalueofperiodmeasure As String = _TreeCalculatedPeriods(year)(fieldname)
                Dim saveValueOfPeriodMeasure As String = _TreeCalculatedPeriodsCopy(year)(fieldname)
                dirtyperiods = Not saveValueOfPeriodMeasure.Equals(curvalueofperiodmeasure)
                If dirtyperiods Then Return dirtyperiods
            Next
        Next
        Return dirtyperiods
    End Function

#Region " General Methods "
    ''' <summary>
    ''' Opens its own connection and runs the factory's existence text; any returned row counts as
    ''' existing, so the result depends only on HasRows.
    ''' </summary>
    Public Shared Function MeasurementExistsInPeriod(controller As LibraryController, atree As Tree, aperiod As IProjectPeriod) As Boolean
        Dim result As Boolean = False
        Using cn As New OleDb.OleDbConnection(controller.DatabaseConnectionString)
            cn.Open()
            Using cm As OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.Text
                cm.CommandText = CType(controller.QueryDefinitionFactory(atree), TreeQueryDefinition).TreeMeasurementExistsInPeriodText
                cm.Parameters.AddWithValue("TreeID", atree.TreeID)
                cm.Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
                    result = dr.HasRows
                End Using
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Looks for another tree with the same number and plot key, excluding this tree's ID so a tree
    ''' never conflicts with itself. The plot key is bound as a positional parameter, while the
    ''' number and the braced ID are written into the text. On a conflict the rule's description is
    ''' set, for example "TreeNumber 7 already exists in plot P1", and False marks the rule broken.
    ''' </summary>
    Public Shared Function IsTreeNumberFreeInPlot(controller As LibraryController, treeNumber As Short, plotKey As String, treeId As Guid, e As IErrorCheckArgs) As Boolean
        Dim result As Boolean = False
        Dim _tablename As String = controller.TableInfo.Trees
        Using cn As New OleDb.OleDbConnection(controller.DatabaseConnectionString)
            cn.Open()
            Using cm As OleDb.OleDbCommand = cn.CreateCommand()

                cm.CommandType = CommandType.Text
                cm.CommandText = "SELECT TreeID" &
                    " FROM " & _tablename &
                    " WHERE TreeNumber=" & treeNumber &
                    " AND PlotKey=?" &
                    " AND TreeID <> {" & treeId.ToString & "}"
                cm.Parameters.AddWithValue("PlotKey", plotKey)
                Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
                    result = dr.HasRows
                End Using
            End Using
        End Using

        If result Then
            e.Description = $"{e.FieldName} {treeNumber.ToString} already exists in plot {plotKey}"
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Same pattern as MeasurementExistsInPeriod, using the calculation existence procedure.
    ''' </summary>
    Public Shared Function CalculatedExistsInPeriod(controller As LibraryController, atree As Tree, aperiod As IProjectPeriod) As Boolean
        Dim result As Boolean = False
        Using cn As New OleDb.OleDbConnection(controller.DatabaseConnectionString)
            cn.Open()
            Using cm As OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "VALSAVIK_TreeCalculationExistsInPeriod"
                cm.Parameters.AddWithValue("TreeID", atree.TreeID)
                cm.Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
                    result = dr.HasRows
                End Using
            End Using
        End Using
        Return result
    End Function

    Public Shared Function Exists(controller As LibraryController, atree As Tree) As Boolean
        ' Checks by the instance's current ID; in the plot-and-ID constructor that is the ID the
        ' caller supplied.
        Return Exists(controller, atree.TreeID)
    End Function

    ''' <summary>
    ''' Any row whose TreeID equals the given ID counts; the braced GUID is written directly into
    ''' the query text.
    ''' </summary>
    Public Shared Function Exists(controller As LibraryController, atreeid As Guid) As Boolean
        Dim result As Boolean = False
        Dim _tablename As String = controller.TableInfo.Trees
        Using cn As New OleDb.OleDbConnection(controller.DatabaseConnectionString)
            cn.Open()
            Using cm As OleDb.OleDbCommand = cn.CreateCommand()
                cm.CommandType = CommandType.Text
                cm.CommandText = "SELECT TreeID" &
                    " FROM " & _tablename &
                    " WHERE TreeID={" & atreeid.ToString & "}"
                Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
                    result = dr.HasRows
                End Using
            End Using
        End Using
        Return result

    End Function

#End Region

End Class

End Namespace
