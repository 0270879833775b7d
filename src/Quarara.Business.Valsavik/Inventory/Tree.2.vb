' Represents one inventory tree: its identity, its plot link, its species and its per-period
' measurement and calculated values, each stored as text in dictionaries keyed by period year,
' plus new, dirty, deleted and purged flags. The shared NewTree and GetTree functions call private
' constructors. These either copy identity from a plot for an unsaved tree or fetch a stored row
' by ID or key over OLE DB, then load one dictionary per controller measurement period and run the
' validation rules. Setters and ChangeMeasurement all pass through OnPropertyChanged, which marks
' the tree dirty, rechecks the changed field and raises events. Snapshots taken after loading and
' saving let IsDirty detect measurement edits by value. Save picks purge, soft delete, insert or
' update from the flags. Nearly every member reads the controller, so it must be set first.
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik
Imports System.ComponentModel

Namespace Inventory
    Public Class Tree
        Implements ITree
        Implements IMeasurementRecord
        Implements IErrorCheckedObject
        Implements INotifyPropertyChanged

#Region "Class Events"

        ''' <summary>
        ''' Raised from OnPropertyChanged just before PropertyChanged, for every setter or
        ''' measurement change that differs from the stored value; it carries no arguments, so
        ''' listeners must re-read the record.
        ''' </summary>
        Public Event DataChanged() Implements IMeasurementRecord.DataChanged
        ''' <summary>
        ''' Also handled inside the class by TreeNumberChanged, which keeps TreeKey in step with
        ''' TreeNumber.
        ''' </summary>
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#End Region '/Class Events

#Region "Instance Variables"

        ''' <summary>
        ''' Set by every constructor and by SetController; data access, species lookup and
        ''' validation all read it, so it must be assigned before any of them runs.
        ''' </summary>
        Private _Controller As LibraryController = Nothing
        ''' <summary>
        ''' Deep copy of the measurement dictionaries, taken after Fetch, Insert and a measurement
        ''' Update; MeasurementPeriodsAreDirty compares the live values against it. It stays empty
        ''' for a new tree until its first Insert.
        ''' </summary>
        Private _TreeMeasurementsCopy As New SortedDictionary(Of Integer, Dictionary(Of String, String))
        ''' <summary>
        ''' Same kind of copy for the calculated values, taken only in Fetch.
        ''' </summary>
        Private _TreeCalculatedPeriodsCopy As New SortedDictionary(Of Integer, Dictionary(Of String, String))
        ''' <summary>
        ''' Built lazily by ErrorCheckRules on first access and reused afterwards.
        ''' </summary>
        Private _ErrorChecks As IErrorCheckRules

#End Region '/Instance Variables

#Region "App Requirements"
        ' Dirty flag for the entire object
        ' New flag for the entire object
        ' DELETED FLAG
#End Region '/App Requirements 

#Region "Business Rules"

        ' TreeID must be a unique GUID
        ' PlotID and PlotKey must be valid
        ' Species code must be a defined Species

#End Region

#Region "Entity Properties"

        ' ########################################################################################################
        ' * IMeasurementRecord 
        ' * IErrorCheckObject
        ' ########################################################################################################

#Region "IMeasurementRecord Properties"

        ''' <summary>
        ''' A new tree gets a fresh GUID here; Fetch and the three-argument constructor overwrite it
        ''' with the stored or requested ID.
        ''' </summary>
        Private _TreeID As Guid = System.Guid.NewGuid

        Public ReadOnly Property TreeID() As System.Guid Implements IMeasurementRecord.TreeID
            Get
                Return _TreeID
            End Get
        End Property

        ''' <summary>
        ''' Empty GUID until a constructor copies the plot's ID or Fetch reads it from the row.
        ''' </summary>
        Private _TreePlotID As Guid = System.Guid.Empty

        ''' <summary>
        ''' Changing the plot ID does not touch PlotNumber or TreePlotKey, which are only filled
        ''' from the plot in the constructors and from the row in Fetch.
        ''' </summary>
        Public Property TreePlotID() As System.Guid Implements IMeasurementRecord.PlotID
            Get
                Return _TreePlotID
            End Get
            Set(ByVal value As System.Guid)
                If _TreePlotID.Equals(value) = False Then
                    _TreePlotID = value
                    OnPropertyChanged("TreePlotID")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Assigned only in the constructors and Fetch; TreeNumberChanged uses it as the prefix
        ''' when it rebuilds TreeKey.
        ''' </summary>
        Private _TreePlotKey As String = ""
        ''' <summary>
        ''' Read only field. Use it with the LibraryController object to FIND the Plot.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TreePlotKey() As System.String Implements IMeasurementRecord.PlotKey
            Get
                Return _TreePlotKey
            End Get
        End Property

        Private _PlotNumber As Integer = 0
        Public Property PlotNumber() As System.Int32 Implements IMeasurementRecord.PlotNumber
            Get
                Return _PlotNumber
            End Get
            Set(ByVal value As System.Int32)
                If _PlotNumber.Equals(value) = False Then
                    _PlotNumber = value
                    OnPropertyChanged("PlotNumber")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Setting a different number raises PropertyChanged, and the TreeNumberChanged handler
        ''' then rebuilds TreeKey from TreePlotKey.
        ''' </summary>
        Private _TreeNumber As Int16 = 0
        Public Property TreeNumber() As System.Int16 Implements IMeasurementRecord.TreeNumber
            Get
                Return _TreeNumber
            End Get
            Set(ByVal value As System.Int16)
                If _TreeNumber.Equals(value) = False Then
                    _TreeNumber = value
                    OnPropertyChanged("TreeNumber")
                End If
            End Set
        End Property

        Private _TreeKey As String = ""
        ''' <summary>
        ''' Setting the key directly does not change TreeNumber or the plot fields; the key is
        ''' otherwise rebuilt whenever TreeNumber changes.
        ''' </summary>
        Public Property TreeKey() As System.String Implements IMeasurementRecord.TreeKey
            Get
                Return _TreeKey
            End Get
            Set(ByVal value As System.String)
                ' Nothing is stored as an empty string, so assigning Nothing over an empty key
                ' counts as no change and raises nothing.
                If value Is Nothing Then
                    value = String.Empty
                End If
                If _TreeKey.Equals(value) = False Then
                    _TreeKey = value
                    OnPropertyChanged("TreeKey")
                End If
            End Set
        End Property

        Private _Species As ISpecies
        Public ReadOnly Property ThisSpecies() As ISpecies Implements IMeasurementRecord.Species
            Get
                ' Resolved again through SpeciesTools from the current controller and SpeciesCode
                ' on every read; the _Species field is overwritten each time rather than reused.
                _Species = SpeciesTools.DefineSpecies(_Controller, SpeciesCode)
                Return _Species
            End Get
        End Property

        Private _SpeciesCode As Int16 = 0
        Public Property SpeciesCode() As System.Int16 Implements IMeasurementRecord.SpeciesCode
            Get
                Return _SpeciesCode
            End Get
            Set(ByVal value As System.Int16)
                If _SpeciesCode.Equals(value) = False Then
                    _SpeciesCode = value
                    ' The display name is looked up through the controller at once, so a
                    ' controller must be set before SpeciesCode is assigned. Both notifications
                    ' follow, and each one runs OnPropertyChanged and its rule check.
                    _SpeciesName = _Controller.GetSpeciesName(_SpeciesCode)
                    OnPropertyChanged("SpeciesCode")
                    OnPropertyChanged("SpeciesName")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stays "N/A" until SpeciesCode changes or Fetch reads a name from the row.
        ''' </summary>
        Private _SpeciesName As String = "N/A"
        Public ReadOnly Property SpeciesName() As System.String Implements IMeasurementRecord.SpeciesName
            Get
                Return _SpeciesName
            End Get
        End Property

        Private _TreeLifeCycleState As Integer

        Public ReadOnly Property LifeCycleState() As Integer Implements IMeasurementRecord.LifeCycleState
            Get
                Return _TreeLifeCycleState
            End Get
        End Property

        ''' <summary>
        ''' DateAndTime.Today carries no time of day; Insert resets the created date to today again
        ''' before binding it.
        ''' </summary>
        Private _CreatedDate As System.DateTime = DateAndTime.Today()
        Public ReadOnly Property CreatedDate() As System.DateTime Implements IMeasurementRecord.CreatedDate
            Get
                Return _CreatedDate
            End Get
        End Property

        Private _UpdDate As System.DateTime = DateAndTime.Today()
        Public ReadOnly Property UpdatedDate() As System.DateTime Implements IMeasurementRecord.UpdatedDate
            Get
                Return _UpdDate
            End Get
        End Property

        ''' <summary>
        ''' DoInsertUpdate overwrites this with a fixed user name, and resets the update date, on
        ''' every insert or tree row update.
        ''' </summary>
        Private _UpdUser As System.String = "N/A"
        Public ReadOnly Property LastUpdateUser() As System.String Implements IMeasurementRecord.LastUpdateUser
            Get
                Return _UpdUser
            End Get
        End Property

        ''' <summary>
        ''' Holds one inner dictionary per controller measurement period, keyed by PeriodYear and
        ''' mapping column name to value text. The property returns this same instance, so edits
        ''' made through it skip OnPropertyChanged but are still caught by the snapshot comparison
        ''' in IsDirty.
        ''' </summary>
        Private _TreeMeasurements As New SortedDictionary(Of Integer, Dictionary(Of String, String))
        Public ReadOnly Property Measurements() As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements IMeasurementRecord.Measurements
            Get
                Return _TreeMeasurements
            End Get
        End Property

        ''' <summary>
        ''' Filled by LoadCalculations in the same shape as Measurements.
        ''' </summary>
        Private _TreeCalculatedPeriods As New SortedDictionary(Of Integer, Dictionary(Of String, String))
        Public ReadOnly Property CalculatedPeriods() As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements IMeasurementRecord.CalculatedPeriods
            Get
                Return _TreeCalculatedPeriods
            End Get
        End Property

        Private _recordType As MeasurementRecordType = MeasurementRecordType.Tree
        Public ReadOnly Property RecordType() As MeasurementRecordType Implements IMeasurementRecord.RecordType
            Get
                Return _recordType
            End Get
        End Property

        Private _errorCheckedRecordType As ErrorCheckedRecordType = ErrorCheckedRecordType.Tree
        ''' <summary>
        ''' Private, yet still reachable through the IErrorCheckedObject interface, since VB lets an
        ''' implementing member have narrower access than the interface.
        ''' </summary>
        Private ReadOnly Property RecordTypeErrorChecked() As ErrorCheckedRecordType Implements IErrorCheckedObject.RecordType
            Get
                Return _errorCheckedRecordType
            End Get
        End Property

#End Region '/IMeasurementRecord Properties

        ''' <summary>
        ''' Set only by Remove; for a stored tree, Save turns it into a soft delete.
        ''' </summary>
        Private _isDeleted As Boolean = False
        Public ReadOnly Property IsDeleted() As Boolean
            Get
                Return _isDeleted
            End Get
        End Property

        ''' <summary>
        ''' Set only by Purge; in Save it takes precedence over the delete flag.
        ''' </summary>
        Private _isPurged As Boolean = False
        Public ReadOnly Property IsPurged() As Boolean
            Get
                Return _isPurged
            End Get
        End Property

        Private _isDirty As Boolean = False
        Public ReadOnly Property IsDirty() As Boolean
            Get
                ' Combines the flag set by OnPropertyChanged with a value comparison of the
                ' measurements against the last snapshot; calculated values are not part of this
                ' test.
                Return _isDirty OrElse MeasurementPeriodsAreDirty()
            End Get
        End Property

        ''' <summary>
        ''' Stays True for trees built by the NewTree factories; Fetch and Save clear it.
        ''' </summary>
        Private _isNew As Boolean = True
        Public ReadOnly Property IsNew() As Boolean
            Get
                Return _isNew
            End Get
        End Property

#Region "ErrorCheck Properties"

        Private ReadOnly Property ErrorCheckRules() As IErrorCheckRules
            Get
                ' Created on first use from the controller's validation service, which is given
                ' this tree so the rules can read it. A controller must already be set, and a
                ' later SetController does not rebuild a rule set that already exists.
                If _ErrorChecks Is Nothing Then
                    _ErrorChecks = CType(_Controller.ValidationService, Validation.Core.IValidationService).NewErrorCheckRules(Me)
                End If
                Return _ErrorChecks
            End Get
        End Property

        ''' <summary>
        ''' Asks the rule set for its current broken rules; those are only refreshed by the
        ''' CheckRules calls in the constructors and in OnPropertyChanged.
        ''' </summary>
        Public ReadOnly Property BrokenErrorChecks() As IBrokenErrorCheckRulesCollection Implements IErrorCheckedObject.BrokenErrorChecks
            Get
                Return ErrorCheckRules.GetBrokenErrorCheckRules()
            End Get
        End Property

        ''' <summary>
        ''' Registration goes through the validation service; each constructor calls this after its
        ''' data is loaded and follows it with a full CheckRules pass.
        ''' </summary>
        Private Sub AddErrorChecks()
            ' Species Code - Must exist in SpeciesDefinitions table
            CType(_Controller.ValidationService, Validation.Core.IValidationService).AddErrorChecks(ErrorCheckRules)
        End Sub

#End Region '/ErrorCheck Properties

#End Region

#Region "Constructors and Factory Methods"

        ''' <summary>
        ''' Keeps callers from creating an unloaded tree, so the shared NewTree and GetTree
        ''' functions are the only way to build one.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Used by NewTree with an explicit tree ID. It rejects an ID already in the trees table,
        ''' copies number and key from the plot fetched by plotID, loads the period dictionaries and
        ''' runs the rules. The tree stays flagged new, so the first Save inserts it.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController, ByVal plotID As System.Guid, ByVal treeID As System.Guid)
            _Controller = controller

            _TreeID = treeID
            _TreeKey = Me.TreeKey

            ' Get the PlotKey, TreeNumber from the plotID
            Dim myPlot As Plot
            ' Exists queries with the ID just assigned, so the check must come after _TreeID is
            ' set; a duplicate throws before any plot lookup.
            If Exists(_Controller, Me) = True Then
                Throw New Exception("Tree ID " & TreeID.ToString & " already exists.")
            End If
            ' The plot is looked up by the plotID argument, and its stored values, not the
            ' argument, are copied into this tree.
            myPlot = Plot.GetPlot(_Controller, plotID)
            _TreePlotID = myPlot.PlotID
            _PlotNumber = myPlot.PlotNumber
            _TreePlotKey = myPlot.PlotKey
            myPlot = Nothing

            ' Periods and calculations share one open connection; the Using block closes it even
            ' if a load throws.
            Using cn As New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                ' Load Periods and Calculations
                cn.Open()
                LoadPeriods(cn, _TreeKey)
                LoadCalculations(cn, _TreeKey)
            End Using

            ' Rules are added and checked only after the dictionaries are filled, so any rule that
            ' reads measurements sees the loaded values.
            AddErrorChecks()
            Me.ErrorCheckRules.CheckRules()

        End Sub

        ''' <summary>
        ''' Used by the NewTree overloads that supply or look up a plot; TreeID keeps the GUID made
        ''' at field initialization, and TreeNumber stays zero until the caller sets it.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController, ByVal containingplot As Plot)
            _Controller = controller

            ' Note that since PlotKey is a primary key, it is a string derived from PlotID
            _TreePlotID = containingplot.PlotID
            _PlotNumber = containingplot.PlotNumber
            _TreePlotKey = containingplot.PlotKey

            _TreeKey = Me.TreeKey

            ' A dictionary is created here for every controller period, but no snapshot is taken,
            ' so MeasurementPeriodsAreDirty reports False until the first Save inserts the tree.
            Using cn As New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                ' Load Periods and Calculations
                cn.Open()
                LoadPeriods(cn, _TreeKey)
                LoadCalculations(cn, _TreeKey)
            End Using

            AddErrorChecks()
            Me.ErrorCheckRules.CheckRules()

        End Sub

        ''' <summary>
        ''' Loads a stored tree by ID; Fetch fills the fields, dictionaries and snapshots and clears
        ''' the new and dirty flags before the rules run.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController, ByVal treeID As System.Guid)
            _Controller = controller

            Fetch(treeID)

            AddErrorChecks()
            Me.ErrorCheckRules.CheckRules()
        End Sub

        ''' <summary>
        ''' Same as the ID constructor, but the stored row is selected by TreeKey.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController, ByVal treekey As String)
            _Controller = controller

            Fetch(treekey)

            AddErrorChecks()
            Me.ErrorCheckRules.CheckRules()
        End Sub

        ''' <summary>
        ''' Factory method. Creates a new, unsaved object.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function NewTree(ByVal controller As LibraryController, ByVal plotid As System.Guid) As Inventory.Tree
            ' The plot is fetched first so the plot-based constructor can copy its ID, number and
            ' key.
            Dim ThePlot As Plot
            ThePlot = Plot.GetPlot(controller, plotid)
            Return New Tree(controller, ThePlot)
        End Function

        Public Shared Function NewTree(ByVal controller As LibraryController, ByVal containingplot As Plot) As Inventory.Tree
            Return New Tree(controller, containingplot)
        End Function

        ''' <summary>
        ''' Throws from the constructor if a tree with treeID is already stored.
        ''' </summary>
        Public Shared Function NewTree(ByVal controller As LibraryController, ByVal plotID As System.Guid, ByVal treeID As System.Guid) As Inventory.Tree
            Return New Tree(controller, plotID, treeID)
        End Function

        ''' <summary>
        ''' Factory method. Retrieves the object.
        ''' </summary>
        ''' <param name="treeID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetTree(ByVal controller As LibraryController, ByVal treeID As System.Guid) As Inventory.Tree
            ' Returns a loaded tree that is not new, so edits made to it are written by Save
            ' through Update.
            Return New Tree(controller, treeID)
        End Function

        Public Shared Function GetTree(ByVal controller As LibraryController, ByVal treekey As String) As Inventory.Tree
            Return New Tree(controller, treekey)
        End Function


#End Region '/Constructors and Factory Methods 

#Region "Data Access Methods"

#Region "All Data Access Methods"

        ''' <summary>
        ''' Branch order matters: purge is tested before delete, and both require a stored tree.
        ''' Example: a new tree that is removed before its first Save matches no branch, so nothing
        ''' is written, yet IsNew is still cleared below; a second Save then takes the delete
        ''' branch.
        ''' </summary>
        Public Sub Save()
            If IsPurged = True AndAlso IsNew = False Then
                PurgeMe()
            ElseIf IsDeleted = True AndAlso IsNew = False Then
                Delete()
            ElseIf IsNew = True AndAlso IsDeleted = False AndAlso IsPurged = False Then
                Insert()
            ElseIf IsNew = False AndAlso IsDirty = True Then
                Update()
            End If
            ' Flags are cleared after every branch, including when nothing was written; the
            ' snapshots are refreshed inside Insert and Update instead.
            _isDirty = False
            _isNew = False
        End Sub

        ''' <summary>
        ''' Only marks the tree; the soft delete happens on the next Save.
        ''' </summary>
        Public Sub Remove()
            _isDeleted = True
        End Sub
        ''' <summary>
        ''' Only marks the tree; PurgeMe runs on the next Save, ahead of any delete.
        ''' </summary>
        Public Sub Purge()
            _isPurged = True
        End Sub

        ''' <summary>
        ''' The cast throws InvalidCastException when the interface is implemented by another class;
        ''' a rule set that was already built keeps the validation service it was created with.
        ''' </summary>
        Public Sub SetController(ByVal controller As Core.ILibraryController)
            _Controller = CType(controller, LibraryController)
        End Sub


#End Region

#Region "Fetch"

        ''' <summary>
        ''' Shared data access command. Not for general use.
        ''' </summary>
        ''' <param name="treeID"></param>
        ''' <remarks></remarks>
        Private Sub Fetch(ByVal treeID As System.Guid)

            ' Initialize period variables. Use the first measurement period, or the earliest as the first period for the plot
            Dim InventoryPeriodYear As Integer = 0
            If _Controller.MeasurementPeriods.Count > 1 Then
                InventoryPeriodYear = CType(_Controller.MeasurementPeriods.Item(_Controller.MeasurementPeriods.Count - 2), ProjectPeriod).PeriodYear
            ElseIf _Controller.MeasurementPeriods.Count = 1 Then
                InventoryPeriodYear = CType(_Controller.MeasurementPeriods.Item(0), ProjectPeriod).PeriodYear
            Else
                InventoryPeriodYear = _Controller.CurrentMeasurementPeriod.PeriodYear
            End If

            ' One connection serves the row read and both period loads, and the Using block closes
            ' it.
            Using cn As New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()

                Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                    cm.CommandType = System.Data.CommandType.StoredProcedure
                    cm.CommandText = "VALSAVIK_GetTreeById"
                    cm.Parameters.AddWithValue("TreeID", treeID)
                    Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()
                        ' Only the first row is read. Each column is copied only when it is not
                        ' DBNull, so a null column keeps the field's default, such as "N/A" for
                        ' SpeciesName.
                        dr.Read()
                        ' GetOrdinal finds columns by name, so the procedure's result must contain
                        ' every column named here or GetOrdinal throws IndexOutOfRangeException.
                        If Not dr.IsDBNull(dr.GetOrdinal("TreeID")) Then _TreeID = dr.GetGuid(dr.GetOrdinal("TreeID"))
                        If Not dr.IsDBNull(dr.GetOrdinal("PlotID")) Then _TreePlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))
                        If Not dr.IsDBNull(dr.GetOrdinal("PlotKey")) Then _TreePlotKey = dr.GetString(dr.GetOrdinal("PlotKey"))
                        ' PlotNumber is read as Int32 and TreeNumber and SpeciesCode as Int16 to
                        ' match the fields; a column of another type makes the typed getter throw
                        ' InvalidCastException.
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

                ' The loads use the key read from the row, so _TreeKey must be assigned above
                ' before this call.
                LoadPeriods(cn, _TreeKey)

                LoadCalculations(cn, _TreeKey)

            End Using

            ' Snapshots are taken after both loads, so the first dirty comparison treats the
            ' fetched values as unchanged.
            MakePeriodsSnapshot()
            MakeCalculationsSnapshot()

            ' Fields were written directly rather than through the setters, so no events fired and
            ' only the flags need resetting here.
            _isDirty = False
            _isNew = False

        End Sub

        ''' <summary>
        ''' Mirrors the ID overload line for line except for the procedure name and its TreeKey
        ''' parameter, so any change to a column mapping must be made in both.
        ''' </summary>
        Private Sub Fetch(ByVal treeKey As String)

            ' Initialize period variables. Use the first measurement period, or the earliest as the first period for the plot
            Dim InventoryPeriodYear As Integer = 0
            If _Controller.MeasurementPeriods.Count > 1 Then
                InventoryPeriodYear = CType(_Controller.MeasurementPeriods.Item(_Controller.MeasurementPeriods.Count - 2), ProjectPeriod).PeriodYear
            ElseIf _Controller.MeasurementPeriods.Count = 1 Then
                InventoryPeriodYear = CType(_Controller.MeasurementPeriods.Item(0), ProjectPeriod).PeriodYear
            Else
                InventoryPeriodYear = _Controller.CurrentMeasurementPeriod.PeriodYear
            End If

            Using cn As New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()

                Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                    cm.CommandType = System.Data.CommandType.StoredProcedure
                    cm.CommandText = "VALSAVIK_GetTreeByKey"
                    cm.Parameters.AddWithValue("TreeKey", treeKey)
                    Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()
                        dr.Read()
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
        ''' Gets all the periods in the data definitions’ LibraryController MeasurementPeriods SortedList, 
        ''' creates a new MeasurementPeriods item, 
        ''' which it then adds to the local SortedList in the Tree object. 
        ''' It then calls LoadPeriodMeasurements(), passing a reference to that MeasurementPeriods item 
        ''' which adds to it all its Measurement items from the database.
        ''' </summary>
        ''' <param name="cn"></param>
        ''' <remarks></remarks>
        Private Sub LoadPeriods(ByVal cn As System.Data.OleDb.OleDbConnection, ByVal treeKey As String)
            ' Builds one dictionary per controller measurement period, keyed by PeriodYear;
            ' SortedDictionary.Add throws ArgumentException if two periods share a year or if the
            ' method runs twice on the same tree.
            For Each aneval As Valsavik.ProjectManagement.ProjectPeriod In _Controller.MeasurementPeriods
                Dim periodmeasurements As New Dictionary(Of String, String)
                ' The empty dictionary is stored before it is filled; because it is the same
                ' object, LoadPeriodMeasurements fills the entry already held under that year.
                _TreeMeasurements.Add(aneval.PeriodYear, periodmeasurements)
                Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    ' One stored procedure call per period; OLE DB binds parameters by position
                    ' and ignores their names, so TreeKey must be added before PeriodID.
                    cm.CommandText = "_prjVALSAVIK_GetTreeMeasurementsForPeriodByKey"
                    cm.Parameters.AddWithValue("TreeKey", treeKey)
                    cm.Parameters.AddWithValue("PeriodID", aneval.PeriodID)
                    Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()
                        LoadPeriodMeasurements(dr, periodmeasurements)
                    End Using
                End Using
            Next
        End Sub


        ''' <summary>
        ''' Same pattern as LoadPeriods for the calculated values, writing into
        ''' _TreeCalculatedPeriods.
        ''' </summary>
        Private Sub LoadCalculations(ByVal cn As System.Data.OleDb.OleDbConnection, ByVal treeKey As String)
            For Each aneval As Valsavik.ProjectManagement.ProjectPeriod In _Controller.MeasurementPeriods
                Dim periodcalculations As New Dictionary(Of String, String)
                _TreeCalculatedPeriods.Add(aneval.PeriodYear, periodcalculations)
                Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "VALSAVIK_GetTreeCalculationsForPeriodByKey"
                    cm.Parameters.AddWithValue("TreeKey", treeKey)
                    cm.Parameters.AddWithValue("PeriodID", aneval.PeriodID)
                    Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()
                        LoadPeriodCalculations(dr, periodcalculations)
                    End Using
                End Using
            Next
        End Sub

        ''' <summary>
        ''' Reads at most the first row. Every column name becomes a key whether or not a row
        ''' exists; a missing row or a DBNull value is stored as "-1", and any other value as its
        ''' ToString text. Example: columns DBH and Height with a row of 21.5 and NULL give DBH
        ''' "21.5" and Height "-1".
        ''' </summary>
        Private Sub LoadPeriodMeasurements(ByVal dr As System.Data.OleDb.OleDbDataReader, ByVal measurements As Dictionary(Of String, String))
            Dim FieldName As String = String.Empty
            Dim FieldValue As String = String.Empty
            Dim i As Integer = 0

            ' Now get those values
            dr.Read()
            ' FieldCount comes from the result schema, so keys are created even when no row was
            ' returned.
            For i = 0 To dr.FieldCount - 1
                FieldName = dr.GetName(i)
                If dr.HasRows = True Then
                    If dr.IsDBNull(i) = False Then
                        FieldValue = dr.GetValue(i).ToString
                    Else
                        FieldValue = "-1"
                    End If
                Else
                    FieldValue = "-1"
                End If
                ' Dictionary.Add throws ArgumentException if the result set has two columns with
                ' the same name.
                measurements.Add(FieldName, FieldValue)
            Next
        End Sub

        ' Like LoadMeasurements, except that it is simpler yet, in that it simply reads what is in the Calculations table
        ' and puts them in the CalculationValues.
        Private Sub LoadPeriodCalculations(ByVal dr As System.Data.OleDb.OleDbDataReader, ByVal calculations As Dictionary(Of String, String))
            Dim FieldName As String = String.Empty
            Dim FieldValue As String = String.Empty
            Dim i As Integer = 0

            ' Now get those values
            dr.Read()
            ' Same column-by-column conversion as LoadPeriodMeasurements, including "-1" for
            ' DBNull or for no row.
            For i = 0 To dr.FieldCount - 1
                FieldName = dr.GetName(i)
                If dr.HasRows = True Then
                    If dr.IsDBNull(i) = False Then
                        FieldValue = dr.GetValue(i).ToString
                    Else
                        FieldValue = "-1"
                    End If
                Else
                    FieldValue = "-1"
                End If
                calculations.Add(FieldName, FieldValue)
            Next
        End Sub

        ''' <summary>
        ''' Writes the tree row with the factory's insert text. Then, on the same connection, it
        ''' creates a measurement row pair for every loaded period year and writes their values, and
        ''' finally snapshots the measurements.
        ''' </summary>
        Private Sub Insert()
            Using cn As New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                    ' The created date is reset to today at insert time, before DoInsertUpdate
                    ' binds it.
                    _CreatedDate = DateAndTime.Today
                    ' CommandType stays at its default of Text, because the factory returns
                    ' statement text rather than a procedure name.
                    cm.CommandText = _Controller.QueryDefinitionFactory(Me).CreateText()
                    DoInsertUpdate(cm)
                End Using

                ' Next, update Periods (Measurements and Calculations) OFF of NEW, not old values.
                ' That is, no need to compare new to old, just force data measurements to be Updated or Inserted.
                InsertPeriods(cn)

            End Using
            ' After this snapshot, MeasurementPeriodsAreDirty compares against the values just
            ' written.
            MakePeriodsSnapshot()
        End Sub

        ''' <summary>
        ''' The tree row and the measurement rows are written separately: the row only when the flag
        ''' is set, the measurements only when their values differ from the snapshot.
        ''' ChangeMeasurement sets the flag too, so a measurement edit writes both.
        ''' </summary>
        Private Sub Update()
            If _isDirty = True Then
                Using cn As New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                    cn.Open()
                    Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                        cm.CommandType = System.Data.CommandType.StoredProcedure
                        cm.CommandText = "VALSAVIK_UpdateTreebyKey"
                        DoInsertUpdate(cm)
                    End Using
                End Using
            End If
            ' This dirty check walks the snapshot again; the snapshot is refreshed only when
            ' measurements were written.
            If MeasurementPeriodsAreDirty() = True Then
                Using cn As New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                    cn.Open()
                    UpdatePeriods(cn)
                End Using
                MakePeriodsSnapshot()
            End If
        End Sub

        ''' <summary>
        ''' Shared by Insert and Update. It stamps today's date and a fixed user, then binds the
        ''' parameters in the fixed order that the insert text and the update procedure expect,
        ''' because OLE DB matches parameters by position.
        ''' </summary>
        Private Sub DoInsertUpdate(ByVal cm As System.Data.OleDb.OleDbCommand)
            _UpdDate = DateAndTime.Today
            _UpdUser = "appuser"
            ' RetrievalID is bound as zero.
            Dim retrievalID As Integer = 0
            With cm
                ' Audits
                .Parameters.AddWithValue("TreeID", _TreeID)
                ' Other fields
                .Parameters.AddWithValue("PlotID", _TreePlotID)
                .Parameters.AddWithValue("PlotKey", _TreePlotKey)
                .Parameters.AddWithValue("PlotNumber", _PlotNumber)
                .Parameters.AddWithValue("TreeKey", _TreeKey)
                .Parameters.AddWithValue("TreeNumber", _TreeNumber)
                .Parameters.AddWithValue("SpeciesCode", _SpeciesCode)
                ' Audit fields
                .Parameters.AddWithValue("CreatedDate", _CreatedDate)
                .Parameters.AddWithValue("UpdatedDate", _UpdDate)
                .Parameters.AddWithValue("UpdUser", _UpdUser)
                .Parameters.AddWithValue("RetrievalID", retrievalID)
                .ExecuteNonQuery()
            End With
        End Sub

        ''' <summary>
        ''' Inserts a measurement row pair for each loaded year, then UpdatePeriods writes the
        ''' values; its existence check queries the database after these inserts have run.
        ''' </summary>
        Private Sub InsertPeriods(ByVal cn As System.Data.OleDb.OleDbConnection)

            For Each aInventoryYear As Integer In _TreeMeasurements.Keys
                ' GetPeriodForYear maps the dictionary key back to the controller's period, giving
                ' the PeriodID and Number that the rows need.
                Dim PeriodToUpdate As ProjectManagement.IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(aInventoryYear)
                InsertPeriod(cn, PeriodToUpdate)
            Next

            UpdatePeriods(cn)

        End Sub

        Private Sub InsertCalculations(ByVal cn As System.Data.OleDb.OleDbConnection)

            For Each aInventoryYear As Integer In _TreeCalculatedPeriods.Keys
                Dim PeriodToUpdate As ProjectManagement.IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(aInventoryYear)
                InsertCalculation(cn, PeriodToUpdate)
            Next

            UpdateCalculations(cn)

        End Sub

        Private Sub InsertPeriod(ByVal cn As System.Data.OleDb.OleDbConnection, ByVal aperiod As ProjectManagement.IProjectPeriod)
            ' The measurement ID is generated here with NewGuid and bound to both inserts, so the
            ' base row and the custom row share it.
            Dim PeriodMeasID As Guid = System.Guid.NewGuid()
            ' Appends the period number, padded to two digits, to the tree key. Example: tree key
            ' "A7-0005" with period number 3 gives "A7-0005-03"; number 12 gives "A7-0005-12".
            Dim PeriodMeasKey As String = System.String.Format("{0}-{1:00}", _TreeKey, aperiod.Number)
            Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = System.Data.CommandType.Text
                ' The factory result is cast to TreeQueryDefinition to reach its tree-specific
                ' texts; the cast throws if the factory returns another type for a Tree.
                cm.CommandText = CType(_Controller.QueryDefinitionFactory(Me), TreeQueryDefinition).CreateTreeMeasurementText()
                With cm
                    'MeasurementID is a GUID generated by the server, not by us like TreeID and PlotID
                    .Parameters.AddWithValue("TreeMeasurementID", PeriodMeasID)
                    .Parameters.AddWithValue("TreeMeasKey", PeriodMeasKey)
                    .Parameters.AddWithValue("TreeID", _TreeID)
                    .Parameters.AddWithValue("TreeKey", _TreeKey)
                    .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                    .Parameters.AddWithValue("PeriodNumber", aperiod.Number)
                    .Parameters.AddWithValue("CreatedDate", Me.CreatedDate)
                    .Parameters.AddWithValue("UpdatedDate", Me.UpdatedDate)
                    .Parameters.AddWithValue("UpdUser", Me.LastUpdateUser)
                    .ExecuteNonQuery()
                    ' Create the Period Measurement Table Custom record
                    .Parameters.Clear()
                    ' The second statement takes only the ID and key; the parameters were cleared
                    ' first so positional binding does not feed it the first statement's values.
                    .CommandText = CType(_Controller.QueryDefinitionFactory(Me), TreeQueryDefinition).CreateTreeCustomMeasurementText()
                    .Parameters.AddWithValue("TreeMeasurementID", PeriodMeasID)
                    .Parameters.AddWithValue("TreeMeasKey", PeriodMeasKey)
                    .ExecuteNonQuery()
                End With
            End Using
        End Sub

        Private Sub InsertCalculation(ByVal cn As System.Data.OleDb.OleDbConnection, ByVal aperiod As ProjectManagement.IProjectPeriod)
            Dim newPeriodCalcID As System.Guid = System.Guid.NewGuid()
            Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "VALSAVIK_AddTreeCalculation"
                With cm
                    .Parameters.AddWithValue("TreeCalculationID", newPeriodCalcID)
                    .Parameters.AddWithValue("TreeID", _TreeID)
                    .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                    .Parameters.AddWithValue("PeriodNumber", aperiod.Number)
                    .Parameters.AddWithValue("CreatedDate", Me.CreatedDate)
                    .Parameters.AddWithValue("UpdatedDate", Me.UpdatedDate)
                    .Parameters.AddWithValue("UpdUser", Me.LastUpdateUser)
                    .ExecuteNonQuery()
                End With
            End Using
        End Sub

        ''' <summary>
        ''' For each loaded year, it first inserts the row pair when the database has none for that
        ''' period, then always runs the update, so the update has a row to write to.
        ''' </summary>
        Private Sub UpdatePeriods(ByVal cn As System.Data.OleDb.OleDbConnection)

            For Each aInventoryYear As Integer In _TreeMeasurements.Keys
                Dim PeriodToUpdate As ProjectManagement.IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(aInventoryYear)
                ' MeasurementExistsInPeriod opens a separate connection for every year.
                If MeasurementExistsInPeriod(_Controller, Me, PeriodToUpdate) = False Then
                    InsertPeriod(cn, PeriodToUpdate)
                End If
                UpdatePeriod(cn, PeriodToUpdate)
            Next

        End Sub

        Private Sub UpdateCalculations(ByVal cn As System.Data.OleDb.OleDbConnection)

            For Each aInventoryYear As Integer In _TreeMeasurements.Keys
                Dim PeriodToUpdate As ProjectManagement.IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(aInventoryYear)
                If CalculatedExistsInPeriod(_Controller, Me, PeriodToUpdate) = False Then
                    InsertCalculation(cn, PeriodToUpdate)
                End If
                UpdateCalculation(cn, PeriodToUpdate)
            Next

        End Sub


        ' What gets saved back to a period is only those periods that are currently being used in the Measurements
        ' Right now, the GUI only allows one year in there, but I designed the Measurements collection to hold multiple years so
        ' we can load measurements from some previous year.
        Private Sub UpdatePeriod(ByVal cn As System.Data.OleDb.OleDbConnection, ByVal aperiod As ProjectManagement.IProjectPeriod)
            ' One procedure call per period, with parameters bound in a fixed order: tree and
            ' period identifiers, base table fields, custom table fields, audit fields, then
            ' RetrievalID.
            Dim TableName As String = String.Empty
            Dim parametercount As Integer = 0
            Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "_prjVALSAVIK_UpdateTreeMeasurement"
                With cm
                    .Parameters.AddWithValue("TreeID", _TreeID)
                    .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                    ' Built with the same format as in InsertPeriod, so the key matches the row
                    ' created there.
                    .Parameters.AddWithValue("TreeMeasKey", String.Format("{0}-{1:00}", _TreeKey, aperiod.Number))
                    .Parameters.AddWithValue("TreeKey", _TreeKey)
                    .Parameters.AddWithValue("PeriodNumber", aperiod.Number)
                    ' Note that if the table.field is null in the dictionary, do not make a parameter for it!
                    ' Add the base table parameters
                    TableName = _Controller.TableInfo.TreeMeasurements
                    ' TableInfo.AddParameters gets the whole dictionary with a table name and a
                    ' year, and appends parameters for that table's columns from the entry for
                    ' aperiod.PeriodYear.
                    _Controller.TableInfo.AddParameters(_TreeMeasurements, cm, TableName, aperiod.PeriodYear)
                    ' Now add the custom table parameters
                    TableName = _Controller.TableInfo.TreeCustomMeasurements
                    ' Called again with the same dictionary for the custom table, so its
                    ' parameters follow the base table's in the positional order.
                    _Controller.TableInfo.AddParameters(_TreeMeasurements, cm, TableName, aperiod.PeriodYear)
                    ' Audit fields
                    .Parameters.AddWithValue("CreatedDate", Me.CreatedDate)
                    .Parameters.AddWithValue("UpdatedDate", Me.UpdatedDate)
                    .Parameters.AddWithValue("UpdUser", Me.LastUpdateUser)
                    ' parametercount is never changed, so RetrievalID is bound as zero, as in
                    ' DoInsertUpdate.
                    .Parameters.AddWithValue("RetrievalID", parametercount)
                    .ExecuteNonQuery()
                End With
            End Using


        End Sub

        Private Sub UpdateCalculation(ByVal cn As System.Data.OleDb.OleDbConnection, ByVal aperiod As ProjectManagement.IProjectPeriod)
            Dim TableName As String = String.Empty
            Dim parametercount As Integer = 0
            Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                With cm
                    ' Force the use of the base measurement period table
                    TableName = _Controller.TableInfo.TreeCalculations
                    .CommandText = "VALSAVIK_UpdateTreeCalculation"
                    .Parameters.AddWithValue("TreeID", _TreeID)
                    .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                    .Parameters.AddWithValue("PeriodNumber", aperiod.Number)
                    ' Note that if the table.field is null in the dictionary, do not make a parameter for it!
                    _Controller.TableInfo.AddParameters(_TreeCalculatedPeriods, cm, TableName, aperiod.PeriodYear)
                    ' Audit fields
                    .Parameters.AddWithValue("CreatedDate", Me.CreatedDate)
                    .Parameters.AddWithValue("UpdatedDate", Me.UpdatedDate)
                    .Parameters.AddWithValue("UpdUser", Me.LastUpdateUser)
                    .Parameters.AddWithValue("RetrievalID", parametercount)
                    .ExecuteNonQuery()
                End With
            End Using
        End Sub


        ''' <summary>
        ''' Binds the tree ID and then the deleted flag, in that order, to the factory's delete
        ''' text.
        ''' </summary>
        Private Sub Delete()
            ' NOTE the called query does not actually delete the data. 
            ' It sets DELETED = TRUE
            Using cn As New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                    cm.CommandType = System.Data.CommandType.Text
                    cm.CommandText = _Controller.QueryDefinitionFactory(Me).DeleteText()
                    cm.Parameters.AddWithValue("TreeID", _TreeID)
                    cm.Parameters.AddWithValue("Delete", _isDeleted)
                    cm.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Runs the factory's purge text for this tree ID; the object in memory keeps its data and
        ''' its purge flag.
        ''' </summary>
        Private Sub PurgeMe()
            Using cn As New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                    cm.CommandType = System.Data.CommandType.Text
                    cm.CommandText = _Controller.QueryDefinitionFactory(Me).PurgeText()
                    cm.Parameters.AddWithValue("TreeID", _TreeID)
                    cm.ExecuteNonQuery()
                End Using
            End Using
        End Sub

#End Region '/Fetch

#End Region '/Data Access Methods

#Region "Instance Methods"

        ''' <summary>
        ''' Central change path for every setter and for ChangeMeasurement. It marks the tree dirty
        ''' and rechecks the rules for that one field, so BrokenErrorChecks is current before
        ''' DataChanged and PropertyChanged reach listeners.
        ''' </summary>
        Private Sub OnPropertyChanged(ByVal fieldname As String)
            _isDirty = True

            ' Reading ErrorCheckRules here builds the rule set if needed, which requires the
            ' controller.
            ErrorCheckRules.CheckRules(fieldname)

            RaiseEvent DataChanged()
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(fieldname))
        End Sub

        ' Cause the TreeKey to get recalculated if any changes occur to the TreeNumber.
        Private Sub TreeNumberChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
            ' Runs during PropertyChanged, after the rule check for TreeNumber, so that check
            ' still sees the old TreeKey; the new key is written straight to the field and raises
            ' no TreeKey notification.
            Select Case e.PropertyName
                Case "TreeNumber"
                    ' Example: plot key "A7" with tree number 5 gives "A7-0005"; numbers above
                    ' 9999 print in full, so 12345 gives "A7-12345".
                    _TreeKey = String.Format("{0}-{1:0000}", _TreePlotKey, _TreeNumber)
                Case Else
            End Select
        End Sub

#Region "Measurements"

        ''' <summary>
        ''' Returns an empty string for an unknown year or field, while loaded nulls and missing
        ''' rows read as "-1", so callers can tell an absent field from a null value.
        ''' </summary>
        Public Function GetMeasurementForPeriod(ByVal period As Integer, ByVal fieldName As String) As String Implements IMeasurementRecord.GetMeasurementForPeriod
            ' In an array of dictionaries, find the FieldName for a particular period, that is, an array stored by index
            ' Period can appear once and only once, as it is a key. Measurements (a dictionary) can appear only once too.
            If _TreeMeasurements.Keys.Contains(period) = False Then
                Return String.Empty
            End If
            If _TreeMeasurements(period).Keys.Contains(fieldName) = False Then
                Return String.Empty
            Else
                Return _TreeMeasurements(period)(fieldName)
            End If
        End Function
        ''' <summary>
        ''' True only for years that were loaded, which are the controller's periods at the time the
        ''' tree was built.
        ''' </summary>
        Public Function HasMeasurementPeriod(ByVal period As Integer) As Boolean Implements IMeasurementRecord.HasMeasurementPeriod
            ' In an array of dictionaries, find the FieldName for any period.
            ' The dictionary contains periodIDs as keys.
            ' FieldName can appear once and only once, as it is a key. PeriodIDs can appear for multiple FieldNames.
            If _TreeMeasurements.Keys.Contains(period) = False Then
                Return False
            Else
                Return True
            End If
        End Function
        Public Function HasMeasurementField(ByVal fieldName As String) As Boolean Implements IMeasurementRecord.HasMeasurementField
            ' In an array of dictionaries, find the FieldName for the dictionary currently being used to record data (last one added).
            ' Therefore, ONLY interested in the last one added
            ' FieldName can appear once and only once, as it is a key. PeriodIDs can appear for multiple FieldNames.
            Dim iMeasurementPlaces As Integer = _TreeMeasurements.Keys.Last
            If _TreeMeasurements(iMeasurementPlaces).Keys.Contains(fieldName) = False Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Nothing is normalized to an empty string. Both the year and the field must already
        ''' exist, or the dictionary indexers throw KeyNotFoundException, so this method never adds
        ''' a field.
        ''' </summary>
        Public Sub ChangeMeasurement(ByVal periodyear As Integer, ByVal fieldname As String, ByVal value As String) Implements IMeasurementRecord.ChangeMeasurement
            If value Is Nothing Then
                value = String.Empty
            End If
            If _TreeMeasurements(periodyear)(fieldname).Equals(value) = False Then
                _TreeMeasurements(periodyear)(fieldname) = value
                ' The column name is passed as the property name, so rules and PropertyChanged
                ' listeners see the measurement as a property of the tree; this also sets
                ' _isDirty, so Update writes the tree row too.
                OnPropertyChanged(fieldname)
            End If
        End Sub

#End Region '/Measurements

#Region "Calculations"

        Public Function GetCalculationForPeriod(ByVal period As Integer, ByVal fieldName As String) As String Implements IMeasurementRecord.GetCalculationForPeriod
            Throw New System.NotImplementedException("GetCalculationForPeriod method not implemented.")
        End Function
        ''' <summary>
        ''' Reports whether the year has a calculated-values dictionary; LoadCalculations adds one
        ''' per controller period.
        ''' </summary>
        Public Function HasCalculatedPeriod(ByVal period As Integer) As Boolean Implements IMeasurementRecord.HasCalculatedPeriod
            ' In an array of dictionaries, find the FieldName for any period.
            ' The dictionary contains periodIDs as keys.
            ' FieldName can appear once and only once, as it is a key. PeriodIDs can appear for multiple FieldNames.
            If _TreeCalculatedPeriods.Keys.Contains(period) = False Then
                Return False
            Else
                Return True
            End If
        End Function
        Public Function HasCalculatedField(ByVal fieldName As String) As Boolean Implements IMeasurementRecord.HasCalculatedField
            ' In an array of dictionaries, find the FieldName for the dictionary currently being used to record data (last one added).
            ' Therefore, ONLY interested in the last one added
            ' FieldName can appear once and only once, as it is a key. PeriodIDs can appear for multiple FieldNames.
            Dim iMeasurementPlaces As Integer = _TreeCalculatedPeriods.Keys.Last
            If _TreeCalculatedPeriods(iMeasurementPlaces).Keys.Contains(fieldName) = False Then
                Return False
            Else
                Return True
            End If
        End Function
        Public Sub ChangeCalculatedField(ByVal periodyear As Integer, ByVal fieldname As String, ByVal value As String) Implements IMeasurementRecord.ChangeCalculatedField
            Throw New System.NotImplementedException("ChangeCalculated method not implemented.")
        End Sub

#End Region ' /Calculations

#Region "Misc"

        ''' <summary>
        ''' Rebuilds the snapshot from scratch with new inner dictionaries, so later edits to the
        ''' live dictionaries do not reach it; the values are strings and cannot change in place.
        ''' </summary>
        Private Sub MakePeriodsSnapshot()
            Dim dictionarycopy As Dictionary(Of String, String)
            _TreeMeasurementsCopy.Clear()
            For Each PeriodYear As Integer In _TreeMeasurements.Keys
                dictionarycopy = New Dictionary(Of String, String)
                _TreeMeasurementsCopy.Add(PeriodYear, dictionarycopy)
                For Each measkey As String In _TreeMeasurements(PeriodYear).Keys
                    Dim value As String = _TreeMeasurements(PeriodYear)(measkey)
                    dictionarycopy.Add(measkey, value)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Same copy for calculated values; called only from Fetch.
        ''' </summary>
        Private Sub MakeCalculationsSnapshot()
            Dim dictionarycopy As Dictionary(Of String, String)
            _TreeCalculatedPeriodsCopy.Clear()
            For Each PeriodYear As Integer In _TreeCalculatedPeriods.Keys
                dictionarycopy = New Dictionary(Of String, String)
                _TreeCalculatedPeriodsCopy.Add(PeriodYear, dictionarycopy)
                For Each measkey As String In _TreeCalculatedPeriods(PeriodYear).Keys
                    Dim value As String = _TreeCalculatedPeriods(PeriodYear)(measkey)
                    dictionarycopy.Add(measkey, value)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Walks the snapshot rather than the live data and stops at the first differing value.
        ''' With an empty snapshot, as for a new tree before its first Insert, it returns False.
        ''' Every snapshot year and field must still exist in the live dictionaries or the indexer
        ''' throws; ChangeMeasurement cannot add or remove keys, so the shapes stay matched.
        ''' </summary>
        Private Function MeasurementPeriodsAreDirty() As Boolean
            ' If any key change, then the periods are dirty
            Dim found As Boolean = False
            For Each PeriodYear As Integer In _TreeMeasurementsCopy.Keys
                For Each measkey As String In _TreeMeasurementsCopy(PeriodYear).Keys
                    Dim currentvalue As String = _TreeMeasurements(PeriodYear)(measkey)
                    Dim snapshotvalue As String = _TreeMeasurementsCopy(PeriodYear)(measkey)
                    ' String.Equals is ordinal and case-sensitive, so "21.5" against "21.50"
                    ' counts as a change.
                    found = (snapshotvalue.Equals(currentvalue) = False)
                    If found = True Then
                        Return found
                    End If
                Next
            Next
            Return found
        End Function

        Private Function CalculationPeriodsAreDirty() As Boolean
            ' If any key change, then the periods are dirty

            Dim found As Boolean = False
            For Each PeriodYear As Integer In _TreeCalculatedPeriodsCopy.Keys
                For Each measkey As String In _TreeCalculatedPeriodsCopy(PeriodYear).Keys
                    Dim currentvalue As String = _TreeCalculatedPeriods(PeriodYear)(measkey)
                    Dim snapshotvalue As String = _TreeCalculatedPeriodsCopy(PeriodYear)(measkey)
                    found = (snapshotvalue.Equals(currentvalue) = False)
                    If found = True Then
                        Return found
                    End If
                Next
            Next
            Return found
        End Function

#End Region ' /Misc

#End Region ' /Instance Methods 

#Region "Shared Methods"
        ''' <summary>
        ''' Runs the factory's tree measurement text on its own connection; the result is whether
        ''' the reader returned any row, not what the row holds.
        ''' </summary>
        Public Shared Function MeasurementExistsInPeriod(ByVal controller As LibraryController, ByVal atree As Tree, ByVal aperiod As ProjectManagement.IProjectPeriod) As Boolean
            Dim returnvalue As Boolean = False
            Using cn As New System.Data.OleDb.OleDbConnection(controller.DatabaseConnectionString)
                cn.Open()
                Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                    cm.CommandType = System.Data.CommandType.Text
                    cm.CommandText = CType(controller.QueryDefinitionFactory(atree), TreeQueryDefinition).TreeMeasurementExistsInPeriodText()
                    cm.Parameters.AddWithValue("TreeID", atree.TreeID)
                    cm.Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                    Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()
                        returnvalue = dr.HasRows
                    End Using
                End Using
            End Using
            Return returnvalue
        End Function

        ''' <summary>
        ''' Same row-present test for calculated values, through a stored procedure.
        ''' </summary>
        Public Shared Function CalculatedExistsInPeriod(ByVal controller As LibraryController, ByVal atree As Tree, ByVal aperiod As ProjectManagement.IProjectPeriod) As Boolean
            Dim returnvalue As Boolean = False
            Using cn As New System.Data.OleDb.OleDbConnection(controller.DatabaseConnectionString)
                cn.Open()
                Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                    cm.CommandType = System.Data.CommandType.StoredProcedure
                    cm.CommandText = "VALSAVIK_TreeCalculationExistsInPeriod"
                    cm.Parameters.AddWithValue("TreeID", atree.TreeID)
                    cm.Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                    Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()
                        returnvalue = dr.HasRows
                    End Using
                End Using
            End Using
            Return returnvalue
        End Function

        ''' <summary>
        ''' Delegates to the ID overload; the explicit-ID constructor relies on it to reject
        ''' duplicates.
        ''' </summary>
        Public Shared Function Exists(ByVal controller As LibraryController, ByVal atree As Tree) As Boolean
            Return Exists(controller, atree.TreeID)
        End Function
        Public Shared Function Exists(ByVal controller As LibraryController, ByVal atreeid As Guid) As Boolean
            Dim returnvalue As Boolean = False
            ' The table name comes from TableInfo and is joined into the SQL text, while the ID
            ' goes through the positional "?" parameter.
            Dim axtableName As String = controller.TableInfo.Trees
            Using cn As New System.Data.OleDb.OleDbConnection(controller.DatabaseConnectionString)
                cn.Open()
                Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                    cm.CommandType = System.Data.CommandType.Text
                    cm.CommandText = "SELECT TreeID FROM " & axtableName & " WHERE TreeID=?"
                    cm.Parameters.AddWithValue("TreeID", atreeid)
                    Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()
                        ' HasRows is True for one or more matching rows.
                        returnvalue = dr.HasRows
                    End Using
                End Using
            End Using
            Return returnvalue
        End Function
#End Region ' /Shared Methods 

    End Class
End Namespace
