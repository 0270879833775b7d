' Holds one inventory plot record in memory: its site attributes, a per-period table of
' measurement values keyed by period year, and its tree and regeneration collections. The record
' loads from an OLE DB database and saves back to it. A new plot starts from the constructor that
' loads empty period measurements for a fresh ID, while an existing one is filled by Fetch.
' Property setters and ChangeMeasurement route through OnPropertyChanged, which marks the record
' dirty, re-runs validation for that field and raises change events. Save chooses Delete, Insert
' or Update from the IsNew, IsDeleted and IsDirty flags. A snapshot of the period values is taken
' after loading and saving, so later edits to measurements can be detected by comparing against
' it.
Imports System.ComponentModel

Namespace Inventory

Partial Public Class Plot
    Implements IPlot, IMeasurementRecord, Validation.Valsavik.IErrorCheckedObject, INotifyPropertyChanged

    ''' <summary>
    ''' Raised last by OnPropertyChanged for every changed property or measurement field, and also
    ''' handled inside this class to keep PlotKey in step with PlotNumber.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Recomputes the derived key whenever a PlotNumber change is announced, so PlotKey is never
    ''' set directly from outside.
    ''' </summary>
    Private Sub PlotNumberChanged(sender As Object, e As PropertyChangedEventArgs) Handles Me.PropertyChanged
        Select Case e.PropertyName
            Case "PlotNumber"
                ' Zero-pads the number to six digits: PlotNumber 42 gives "P000042", while a
                ' larger number such as 1234567 is not truncated and gives "P1234567".
                _PlotKey = String.Format("P{0:000000}", _PlotNumber)
        End Select
    End Sub

#Region " Business Properties and Methods "
    ''' <summary>
    ''' Every instance gets a fresh ID from this initializer before any constructor body runs; Fetch
    ''' overwrites it for stored plots. The two dates default to today's date with no time part.
    ''' </summary>
    Private _PlotID As System.Guid = System.Guid.NewGuid
    Private _ProjectID As System.Guid = System.Guid.Empty
    Private _CreatedDate As Date = Today
    Private _UpdDate As Date = Today

    Public ReadOnly Property PlotID As Guid Implements IPlot.PlotID
        Get
            Return _PlotID
        End Get
    End Property

    ''' <summary>
    ''' Read-only here; the value comes either from the database in Fetch or from PlotNumberChanged.
    ''' </summary>
    Public ReadOnly Property PlotKey As String Implements IPlot.PlotKey
        Get
            Return _PlotKey
        End Get
    End Property

    ''' <summary>
    ''' This and the following setters share one pattern: the field changes and OnPropertyChanged
    ''' runs only when the new value differs, so reassigning the current value neither marks the
    ''' record dirty nor re-runs validation.
    ''' </summary>
    Public Property ProjectID As System.Guid Implements IPlot.ProjectID
        Get
            Return _ProjectID
        End Get
        Set(value As System.Guid)
            If Not _ProjectID.Equals(value) Then
                _ProjectID = value
                OnPropertyChanged("ProjectID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A change here also refreshes PlotKey through the PropertyChanged handler, which then flows
    ''' into the measurement keys built at save time.
    ''' </summary>
    Public Property PlotNumber As Integer Implements IPlot.PlotNumber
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

    ''' <summary>
    ''' Nothing is stored as an empty string, so assigning Nothing to a plot whose habitat type is
    ''' already empty raises no change.
    ''' </summary>
    Public Property HabitatType As String Implements IPlot.HabitatType
        Get
            Return _HabitatType
        End Get
        Set(value As String)
            If value Is Nothing Then
                value = String.Empty
            End If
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
    ''' Builds an unsaved plot for a project; the constructor has already loaded empty period
    ''' measurements and run the validation rules.
    ''' </summary>
    Public Shared Function NewPlot(controller As LibraryController, projectID As System.Guid) As Plot
        Dim aPlot As Plot = New Plot(controller)
        aPlot.SetController(controller)
        ' Goes through the setter, so a non-empty project ID marks the plot dirty and re-checks
        ' that field's rules; Guid.Empty matches the default and raises nothing.
        aPlot.ProjectID = projectID
        Return aPlot
    End Function

    ''' <summary>
    ''' Loads an existing plot by ID through the constructor that calls Fetch.
    ''' </summary>
    Public Shared Function GetPlot(controller As LibraryController, plotID As System.Guid) As Plot
        Return New Plot(controller, plotID)
    End Function

    Public ReadOnly Property CreatedDate As Date Implements IPlot.CreatedDate
        Get
            Return _CreatedDate
        End Get
    End Property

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
    ''' Returns the live dictionary itself, so callers who edit it directly skip ChangeMeasurement
    ''' and its events; such edits are still seen by IsDirty through the snapshot comparison.
    ''' </summary>
    Public ReadOnly Property Measurements As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements IPlot.Measurements
        Get
            Return _PlotMeasurements
        End Get
    End Property

    ''' <summary>
    ''' Assigned in Fetch from the plot's stored ID.
    ''' </summary>
    Public ReadOnly Property PlotTrees As IPlotTrees Implements IPlot.PlotTrees
        Get
            Return _PlotTrees
        End Get
    End Property

    Public ReadOnly Property PlotRegen As IPlotRegenList Implements IPlot.PlotRegen
        Get
            Return _PlotRegen
        End Get
    End Property

#End Region

#Region "IMeasurementRecord"
    Public ReadOnly Property RecordType As MeasurementRecordType Implements IMeasurementRecord.RecordType
        Get
            Return _recordType
        End Get
    End Property
#End Region

#Region "Record State"

    ''' <summary>
    ''' Private so the error-check record type is reachable only through the IErrorCheckedObject
    ''' interface, keeping it apart from the public RecordType of IMeasurementRecord.
    ''' </summary>
    Private ReadOnly Property IErrorCheckedObject_RecordType As Validation.Valsavik.ErrorCheckedRecordType Implements Validation.Valsavik.IErrorCheckedObject.RecordType
        Get
            Return _errorCheckedRecordType
        End Get
    End Property

    Public ReadOnly Property IsDeleted As Boolean Implements IMeasurementRecord.IsDeleted
        Get
            Return _isDeleted
        End Get
    End Property

    ''' <summary>
    ''' True when a property was changed since the last load or save, or when any period value
    ''' differs from the snapshot taken by MakePeriodsSnapshot.
    ''' </summary>
    Public ReadOnly Property IsDirty As Boolean Implements IMeasurementRecord.IsDirty
        Get
            Return _isDirty OrElse MeasurementPeriodsAreDirty()
        End Get
    End Property

    Public ReadOnly Property IsNew As Boolean Implements IMeasurementRecord.IsNew
        Get
            Return _isNew
        End Get
    End Property


#End Region

#Region "Error Checks"

    ''' <summary>
    ''' Created lazily from the controller's validation service on first use, so _Controller must be
    ''' set before anything touches this property; both constructors assign it first for that
    ''' reason.
    ''' </summary>
    Private ReadOnly Property ErrorCheckRules As Validation.Core.IErrorCheckRules
        Get
            If _ErrorChecks Is Nothing Then
                _ErrorChecks = DirectCast(_Controller.ValidationService, Validation.Core.IValidationService).NewErrorCheckRules(Me)
            End If
            Return _ErrorChecks
        End Get
    End Property

    ''' <summary>
    ''' Asks the rule set for the rules that failed at the last check.
    ''' </summary>
    Public ReadOnly Property BrokenErrorChecks As Validation.Core.IBrokenErrorCheckRulesCollection Implements Validation.Core.IErrorCheckedParent.BrokenErrorChecks
        Get
            Return ErrorCheckRules.GetBrokenErrorCheckRules()
        End Get
    End Property

    ''' <summary>
    ''' Registers this plot's rules with the validation service; the constructors call it before
    ''' running all rules once.
    ''' </summary>
    Private Sub AddErrorChecks()
        DirectCast(_Controller.ValidationService, Validation.Core.IValidationService).AddErrorChecks(ErrorCheckRules)
    End Sub

#End Region

#Region " Construction "

    Private Sub New()
        ' Required for new instance creation
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Starts as None and is what the private IErrorCheckedObject.RecordType property reports.
    ''' </summary>
    Private _errorCheckedRecordType As Validation.Valsavik.ErrorCheckedRecordType = Validation.Valsavik.ErrorCheckedRecordType.None

    ''' <summary>
    ''' Constructor for a new plot: the period measurements are loaded for the freshly generated
    ''' PlotID, which gives every period its full set of field names, normally filled with "-1" when
    ''' no stored row exists.
    ''' </summary>
    Private Sub New(controller As LibraryController)
        ' Required for new instance creation
        MyBase.New()

        _Controller = controller
        ' Add Required Periods
        Using cn As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            ' No snapshot is taken here, so until the first Insert the period comparison in
            ' IsDirty finds nothing to compare and only the property flag counts.
            LoadPeriods(cn, PlotID)
        End Using
        ' Rules must be registered before CheckRules runs, and both need the controller assigned
        ' above.
        AddErrorChecks()
        ErrorCheckRules.CheckRules()

    End Sub

    ''' <summary>
    ''' Constructor for a stored plot; Fetch fills every field, the periods and the child lists
    ''' before the rules are registered and run.
    ''' </summary>
    Private Sub New(controller As LibraryController, plotID As System.Guid)
        ' Required for new instance creation
        MyBase.New()

        _Controller = controller
        Fetch(plotID)
        AddErrorChecks()
        ErrorCheckRules.CheckRules()

    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Picks one database action from the flags: deleted and stored gives Delete, new and not
    ''' deleted gives Insert, stored and dirty gives Update. A plot that is both new and deleted was
    ''' never written, so nothing is sent for it.
    ''' </summary>
    Public Sub Save()
        If IsDeleted AndAlso Not IsNew Then
            Delete()
        ElseIf IsNew AndAlso Not IsDeleted Then
            Insert()
        ElseIf Not IsNew AndAlso IsDirty Then
            Update()
        End If
        ' The flags are cleared whichever branch ran. IsDirty then depends only on the period
        ' snapshot, which Update and Insert refresh.
        _isDirty = False
        _isNew = False
        ' Else Not IsDirty - Do Nothing
    End Sub

    ''' <summary>
    ''' Only flags the record; the row is removed on the next Save.
    ''' </summary>
    Public Sub Remove()
        _isDeleted = True
    End Sub

#End Region

#Region " ILibraryRecord "

    ''' <summary>
    ''' Accepts the interface type but casts to LibraryController, so any other implementation
    ''' raises InvalidCastException.
    ''' </summary>
    Public Sub SetController(controller As Core.ILibraryController)
        _Controller = DirectCast(controller, LibraryController)
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Reads the plot row, its period measurements and its child collections over one open
    ''' connection, then clears the change flags.
    ''' </summary>
    Private Sub Fetch(plotID As Guid)
        ' Do DB Query 
        Using cn As New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand()
                cm.CommandType = System.Data.CommandType.Text
                ' The select statement comes from the query definition the controller provides for
                ' this object.
                cm.CommandText = _Controller.QueryDefinitionFactory(Me).RetrieveText
                cm.Parameters.AddWithValue("PlotID", plotID)
                Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader
                    ' Continue Fetch - should only be one record so dont do a loop
                    dr.Read()
                    ' Push data into the business object here.
                    With dr
                        ' Each column that is null keeps the field's current value, so a null
                        ' PlotID or date leaves the generated ID or today's date in place.
                        If Not .IsDBNull(.GetOrdinal("PlotID")) Then _PlotID = .GetGuid(.GetOrdinal("PlotID"))
                        ' The stored key is taken as is and not rebuilt from PlotNumber, because
                        ' these assignments bypass the setters and raise no events.
                        If Not .IsDBNull(.GetOrdinal("PlotKey")) Then _PlotKey = .GetString(.GetOrdinal("PlotKey"))
                        If Not .IsDBNull(.GetOrdinal("ProjectID")) Then _ProjectID = .GetGuid(.GetOrdinal("ProjectID"))
                        If Not .IsDBNull(.GetOrdinal("PlotNumber")) Then _PlotNumber = .GetInt32(.GetOrdinal("PlotNumber"))
                        If Not .IsDBNull(.GetOrdinal("PlotTypeID")) Then _PlotTypeID = .GetInt16(.GetOrdinal("PlotTypeID"))
                        If Not .IsDBNull(.GetOrdinal("StateCode")) Then _StateCode = .GetInt16(.GetOrdinal("StateCode"))
                        If Not .IsDBNull(.GetOrdinal("CountyCode")) Then _CountyCode = .GetInt16(.GetOrdinal("CountyCode"))
                        If Not .IsDBNull(.GetOrdinal("ManagementUnit")) Then _ManagementUnit = .GetInt16(.GetOrdinal("ManagementUnit"))
                        If Not .IsDBNull(.GetOrdinal("Compartment")) Then _Compartment = .GetInt16(.GetOrdinal("Compartment"))
                        If Not .IsDBNull(.GetOrdinal("QuadSheet")) Then _QuadSheet = .GetInt16(.GetOrdinal("QuadSheet"))
                        If Not .IsDBNull(.GetOrdinal("Elevation")) Then _Elevation = .GetInt16(.GetOrdinal("Elevation"))
                        If Not .IsDBNull(.GetOrdinal("Aspect")) Then _Aspect = .GetInt16(.GetOrdinal("Aspect"))
                        If Not .IsDBNull(.GetOrdinal("SlopePercent")) Then _SlopePercent = .GetInt16(.GetOrdinal("SlopePercent"))
                        If Not .IsDBNull(.GetOrdinal("SlopePosition")) Then _SlopePosition = .GetInt16(.GetOrdinal("SlopePosition"))
                        If Not .IsDBNull(.GetOrdinal("HabitatType")) Then _HabitatType = .GetString(.GetOrdinal("HabitatType"))
                        If Not .IsDBNull(.GetOrdinal("Landform")) Then _Landform = .GetInt16(.GetOrdinal("Landform"))
                        If Not .IsDBNull(.GetOrdinal("SoilCode")) Then _SoilCode = .GetInt16(.GetOrdinal("SoilCode"))
                        If Not .IsDBNull(.GetOrdinal("UTMNorthingCoordinate")) Then _UTMNorthingCoordinate = .GetInt32(.GetOrdinal("UTMNorthingCoordinate"))
                        If Not .IsDBNull(.GetOrdinal("UTMEastingCoordinate")) Then _UTMEastingCoordinate = .GetInt32(.GetOrdinal("UTMEastingCoordinate"))
                        If Not .IsDBNull(.GetOrdinal("UTMZone")) Then _UTMZone = .GetInt16(.GetOrdinal("UTMZone"))
                        If Not .IsDBNull(.GetOrdinal("PerAcreExpansion")) Then _PerAcreExpansion = .GetInt16(.GetOrdinal("PerAcreExpansion"))
                        If Not .IsDBNull(.GetOrdinal("Created")) Then _CreatedDate = .GetDateTime(.GetOrdinal("Created"))
                        If Not .IsDBNull(.GetOrdinal("Updated")) Then _UpdDate = .GetDateTime(.GetOrdinal("Updated"))
                        If Not .IsDBNull(.GetOrdinal("UpdUser")) Then _UpdUser = .GetString(.GetOrdinal("UpdUser"))
                    End With
                End Using
            End Using
            ' The snapshot is taken right after loading so that IsDirty starts false for the
            ' period values.
            LoadPeriods(cn, _PlotID)
            MakePeriodsSnapshot()
            ' Both child lists are loaded with the same controller and the plot's stored ID.
            _PlotTrees = Quarara.Business.Valsavik.Inventory.PlotTrees.GetPlotTrees(_Controller, _PlotID)
            _PlotRegen = PlotRegenList.GetPlotRegenList(_Controller, _PlotID)
        End Using
        ' Cleared after all loading because the reads above set fields directly and never run
        ' OnPropertyChanged.
        _isDirty = False
        _isNew = False
    End Sub

    ''' <summary>
    ''' Adds one entry per measurement period known to the controller, keyed by the period's year,
    ''' and fills it from a stored procedure call per period on the caller's open connection.
    ''' </summary>
    Private Sub LoadPeriods(cn As System.Data.OleDb.OleDbConnection, ByRef plotID As System.Guid)
        For Each period As ProjectManagement.ProjectPeriod In _Controller.MeasurementPeriods
            Dim meas As New Dictionary(Of String, String)
            ' The entry is added before it is filled; two periods with the same year would make
            ' Add throw ArgumentException.
            _PlotMeasurements.Add(period.PeriodYear, meas)
            Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "_prjVALSAVIK_GetPlotMeasurementsForPeriod"
                cm.Parameters.AddWithValue("PlotID", plotID)
                cm.Parameters.AddWithValue("PeriodID", period.PeriodID)
                Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader
                    LoadPeriodMeasurements(dr, meas)
                End Using
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Turns the first row of the reader into field-name to text pairs, using the reader's column
    ''' names so every column appears even when no row came back.
    ''' </summary>
    Private Sub LoadPeriodMeasurements(dr As System.Data.OleDb.OleDbDataReader, measurements As Dictionary(Of String, String))
        Dim fieldname As String = String.Empty
        Dim value As String = String.Empty
        Dim fcount As Integer = 0

        ' Only the first row is used; later rows are ignored.
        dr.Read()
        For fcount = 0 To dr.FieldCount - 1
            fieldname = dr.GetName(fcount)
            If dr.HasRows Then
                If Not dr.IsDBNull(fcount) Then
                    ' IsDate accepts date values and also strings that parse as dates, so both are
                    ' rewritten in the current culture's short date form without the time.
                    If IsDate(dr.GetValue(fcount)) Then
                        value = DateTime.Parse(dr.GetValue(fcount).ToString()).ToShortDateString
                    Else
                        value = dr.GetValue(fcount).ToString()
                    End If
                Else
                    ' Null columns and columns of an empty result are both stored as "-1", which
                    ' GetMeasurementForPeriod returns unchanged; an unknown field there returns an
                    ' empty string instead.
                    value = "-1"
                End If
            Else
                value = "-1"
            End If
            ' A result with two columns of the same name would make Add throw ArgumentException.
            measurements.Add(fieldname, value)
        Next

    End Sub

    ''' <summary>
    ''' Writes a new plot row, then one measurement row per period, then the period values, all on
    ''' the same connection, and finally snapshots the values.
    ''' </summary>
    Private Sub Insert()
        ' Load Business object values to db
        Using cn As New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand()
                ' The created date is stamped only on insert; Update leaves the stored date alone.
                _CreatedDate = Today
                cm.CommandText = _Controller.QueryDefinitionFactory(Me).CreateText
                DoInsertUpdate(cm)
            End Using
            ' Must follow the plot row because each measurement row refers to this plot's ID and
            ' key.
            InsertPeriods(cn)
            MakePeriodsSnapshot()

        End Using
    End Sub

    ''' <summary>
    ''' Writes the plot row and, only when a period value changed since the snapshot, rewrites every
    ''' period and takes a new snapshot.
    ''' </summary>
    Private Sub Update()
        ' Load Business object values to db
        Using cn As New System.Data.OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand()
                cm.CommandText = _Controller.QueryDefinitionFactory(Me).UpdateText
                DoInsertUpdate(cm)
            End Using
            ' Only the period comparison is checked here, so a change to plot properties alone
            ' does not touch the measurement rows.
            If MeasurementPeriodsAreDirty() Then
                UpdatePeriods(cn)
                MakePeriodsSnapshot()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Shared by Insert and Update; the command text differs but both receive the same parameter
    ''' list.
    ''' </summary>
    Private Sub DoInsertUpdate(cm As System.Data.OleDb.OleDbCommand)
        _UpdDate = Today
        ' Every save stamps today's date and this fixed user name, which then also go into the
        ' measurement rows through UpdatedDate and LastUpdateUser.
        _UpdUser = "appuser"
        With cm
            Dim RetrievalID As Integer = 0 'Proc Sets this based on last log record allocated to transaction
            .CommandType = CommandType.Text
            ' OleDbCommand binds parameters by position rather than by name, so this order must
            ' match the placeholders in both the create and the update text.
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
            .Parameters.AddWithValue("RetrievalID", RetrievalID)
            .ExecuteNonQuery()
        End With
    End Sub

    ''' <summary>
    ''' Inserts a measurement row for every period present in the dictionary, then fills all of them
    ''' through UpdatePeriods.
    ''' </summary>
    Private Sub InsertPeriods(cn As System.Data.OleDb.OleDbConnection)

        For Each period As Integer In _PlotMeasurements.Keys
            Dim aperiod As ProjectManagement.IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(period)
            InsertPeriod(cn, aperiod)
        Next

        ' By now each period's row exists, so UpdatePeriods finds them and only writes values.
        UpdatePeriods(cn)

    End Sub

    ''' <summary>
    ''' Creates the base and custom measurement rows for one period under a new measurement ID and a
    ''' key built from the plot key and period number.
    ''' </summary>
    Private Sub InsertPeriod(cn As System.Data.OleDb.OleDbConnection, aperiod As ProjectManagement.IProjectPeriod)
        Dim measID As Guid = Guid.NewGuid
        ' With PlotKey "P000042" and period number 3 the key is "P000042-03"; the number is padded
        ' to two digits.
        Dim measKey As String = String.Format("{0}-{1:00}", _PlotKey, aperiod.Number)

        ' The new ID and key are written back into the in-memory values; ChangeMeasurement sets
        ' the dirty flag and raises events, and Save clears that flag afterwards.
        If Measurements(aperiod.PeriodYear).ContainsKey("MeasurementID") Then
            ChangeMeasurement(aperiod.PeriodYear, "MeasurementID", measID.ToString)
        End If
        ' The field check looks only at the latest period year, while the ID check above looks at
        ' this period.
        If HasMeasurementField("PlotMeasKey") Then
            ChangeMeasurement(aperiod.PeriodYear, "PlotMeasKey", measKey)
        End If

        Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
            cm.CommandType = CommandType.Text
            cm.CommandText = DirectCast(_Controller.QueryDefinitionFactory(Me), PlotQueryDefinition).CreatePlotMeasurementText()
            With cm
                .Parameters.AddWithValue("MeasurementID", measID)
                .Parameters.AddWithValue("PlotMeasKey", measKey)
                .Parameters.AddWithValue("PlotID", _PlotID)
                .Parameters.AddWithValue("PlotKey", _PlotKey)
                .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                .Parameters.AddWithValue("PeriodNumber", aperiod.Number)
                .Parameters.AddWithValue("Created", CreatedDate)
                .Parameters.AddWithValue("Updated", UpdatedDate)
                .Parameters.AddWithValue("UpdUser", LastUpdateUser)

                .ExecuteNonQuery()
                ' The same command is reused for the custom measurement insert, so the first set
                ' of parameters is cleared before the second set is added.
                .Parameters.Clear()

                'Custom Measurements
                .CommandText = DirectCast(_Controller.QueryDefinitionFactory(Me), PlotQueryDefinition).CreatePlotCustomMeasurementText()
                .Parameters.AddWithValue("MeasurementID", measID)
                .Parameters.AddWithValue("PlotMeasKey", measKey)

                .ExecuteNonQuery()

            End With
        End Using
    End Sub

    ''' <summary>
    ''' For each period, creates the measurement rows first if none exist for this plot and period,
    ''' then writes the period's values.
    ''' </summary>
    Private Sub UpdatePeriods(cn As System.Data.OleDb.OleDbConnection)

        For Each period As Integer In _PlotMeasurements.Keys
            Dim aPeriod As ProjectManagement.IProjectPeriod = _Controller.MeasurementPeriods.GetPeriodForYear(period)
            ' The existence check opens its own connection rather than using cn.
            If Not MeasurementExistsInPeriod(_Controller, Me, aPeriod) Then
                InsertPeriod(cn, aPeriod)
            End If
            UpdatePeriod(cn, aPeriod)
        Next

    End Sub

    ''' <summary>
    ''' Sends one stored procedure call per period carrying the key columns, the standard and custom
    ''' values for that period's year, and the audit values.
    ''' </summary>
    Private Sub UpdatePeriod(cn As System.Data.OleDb.OleDbConnection, aperiod As ProjectManagement.IProjectPeriod)
        Dim qry As String = String.Empty
        Dim RetrievalID As Integer = 0 'Proc Sets this based on last log record allocated to transaction
        Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
            cm.CommandType = CommandType.StoredProcedure
            cm.CommandText = "_prjVALSAVIK_UpdatePlotMeasurement"

            With cm
                .Parameters.AddWithValue("PlotID", _PlotID)
                .Parameters.AddWithValue("PeriodID", aperiod.PeriodID)
                ' Rebuilt with the same format as in InsertPeriod, so a changed PlotNumber is
                ' carried into the key here too.
                .Parameters.AddWithValue("PlotMeasKey", String.Format("{0}-{1:00}", _PlotKey, aperiod.Number))
                .Parameters.AddWithValue("PlotKey", _PlotKey)
                .Parameters.AddWithValue("PeriodNumber", aperiod.Number)

                'Standard period Measurements
                qry = _Controller.TableInfo.PlotMeasurements
                ' The controller's table info adds parameters from this period's values for each
                ' table in turn, standard fields before custom ones, ahead of the audit
                ' parameters; the procedure depends on that order.
                _Controller.TableInfo.AddParameters(_PlotMeasurements, cm, qry, aperiod.PeriodYear)
                'Custom period Measurements
                qry = _Controller.TableInfo.PlotCustomMeasurements
                _Controller.TableInfo.AddParameters(_PlotMeasurements, cm, qry, aperiod.PeriodYear)

                .Parameters.AddWithValue("Created", CreatedDate)
                .Parameters.AddWithValue("Updated", UpdatedDate)
                .Parameters.AddWithValue("UpdUser", LastUpdateUser)
                .Parameters.AddWithValue("RetrievalID", RetrievalID)
                .ExecuteNonQuery()
            End With
        End Using

    End Sub

#End Region

#Region " Property Changed logic "

    ''' <summary>
    ''' Common path for every tracked change: marks the record dirty, re-checks only the rules for
    ''' the named field, then raises the events.
    ''' </summary>
    Private Sub OnPropertyChanged(fieldname As String)
        _isDirty = True
        ErrorCheckRules.CheckRules(fieldname)

        RaiseEvent DataChanged()

        ' Raised after the rule check, so when PlotNumber changes its rules run before the
        ' PropertyChanged handler refreshes PlotKey.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(fieldname))
    End Sub

    ''' <summary>
    ''' Returns an empty string when the period year or the field is unknown, so callers can tell a
    ''' missing field from a stored null, which reads as "-1".
    ''' </summary>
    Public Function GetMeasurementForPeriod(period As Integer, fieldName As String) As String Implements IMeasurementRecord.GetMeasurementForPeriod
        Dim value As String

        If Not _PlotMeasurements.Keys.Contains(period) Then
            value = String.Empty
        ElseIf Not _PlotMeasurements(period).Keys.Contains(fieldName) Then
            value = String.Empty
        Else
            value = _PlotMeasurements(period)(fieldName)
        End If

        Return value

    End Function

    Public Function HasMeasurementPeriod(period As Integer) As Boolean Implements IMeasurementRecord.HasMeasurementPeriod
        If _PlotMeasurements.Keys.Contains(period) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks only at the highest period year, since the sorted dictionary keeps years in ascending
    ''' order; with no periods loaded, Last throws InvalidOperationException.
    ''' </summary>
    Public Function HasMeasurementField(ByVal fieldName As String) As Boolean
        Dim lastYear As Integer = _PlotMeasurements.Keys.Last
        If _PlotMeasurements(lastYear).Keys.Contains(fieldName) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The period year and field must already exist, since the lookup throws KeyNotFoundException
    ''' otherwise; Nothing is stored as an empty string, and only a real change marks the record
    ''' dirty.
    ''' </summary>
    Public Sub ChangeMeasurement(periodyear As Integer, fieldname As String, value As String) Implements IMeasurementRecord.ChangeMeasurement
        If value Is Nothing Then value = String.Empty
        If Not _PlotMeasurements(periodyear)(fieldname).Equals(value) Then
            _PlotMeasurements(periodyear)(fieldname) = value
            OnPropertyChanged(fieldname)
        End If
    End Sub

    ''' <summary>
    ''' Copies every period's values into a separate dictionary, so later edits to the live values
    ''' can be found by comparison; the strings are shared, which is harmless because strings cannot
    ''' be changed.
    ''' </summary>
    Private Sub MakePeriodsSnapshot()
        _PlotMeasurementsCopy.Clear()
        For Each period As Integer In _PlotMeasurements.Keys
            Dim measures As New Dictionary(Of String, String)
            _PlotMeasurementsCopy.Add(period, measures)
            For Each measname As String In _PlotMeasurements(period).Keys
                Dim value As String = _PlotMeasurements(period)(measname)
                measures.Add(measname, value)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Walks the snapshot and stops at the first field whose live value differs, for example "12"
    ''' in the snapshot against "14" now returns True at once.
    ''' </summary>
    Private Function MeasurementPeriodsAreDirty() As Boolean
        Dim IsDirty As Boolean = False
        For Each period As Integer In _PlotMeasurementsCopy.Keys
            For Each field As String In _PlotMeasurementsCopy(period).Keys
                ' Fields added to the live values after the snapshot are never compared, because
                ' the loop only visits snapshot entries.
                Dim value As String = _PlotMeasurements(period)(field)
                IsDirty = Not _PlotMeasurementsCopy(period)(field).Equals(value)
                If IsDirty Then Return IsDirty
            Next
        Next
        Return IsDirty
    End Function

    ''' <summary>
    ''' Asks the database whether a measurement row exists for this plot and period, answering from
    ''' whether the query returned any row.
    ''' </summary>
    Public Shared Function MeasurementExistsInPeriod(controller As LibraryController, aplot As Plot, aperiod As ProjectManagement.IProjectPeriod) As Boolean
        Dim retVal As Boolean = False
        Using cn As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection(controller.DatabaseConnectionString)
            cn.Open()
            Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.Text
                cm.CommandText = DirectCast(controller.QueryDefinitionFactory(aplot), PlotQueryDefinition).PlotMeasurementExistInPeriodText()

                cm.Parameters.AddWithValue("PlotID", aplot.PlotID)
                cm.Parameters.AddWithValue("PeriodID", aperiod.PeriodID)

                Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()
                    ' Continue Fetch - should only be one record so dont do a loop
                    Return dr.HasRows
                End Using
            End Using
        End Using
        Return retVal
    End Function

#End Region

    ''' <summary>
    ''' Convenience overload that checks by the plot's ID.
    ''' </summary>
    Public Shared Function Exists(controller As LibraryController, aplot As Plot) As Boolean
        Return Exists(controller, aplot.PlotID)
    End Function

    ''' <summary>
    ''' Reports whether a row with this ID exists in the plots table named by the controller's table
    ''' info.
    ''' </summary>
    Public Shared Function Exists(controller As LibraryController, aplotid As Guid) As Boolean
        Dim retVal As Boolean = False
        Dim qry As String = controller.TableInfo.Plots
        Using cn As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection(controller.DatabaseConnectionString)
            cn.Open()
            Using cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.Text
                ' The ID is written into the SQL text inside braces instead of being passed as a
                ' parameter.
                cm.CommandText = "SELECT PlotID FROM " & qry & " WHERE PlotID={" & aplotid.ToString & "}"
                Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()
                    ' Continue Fetch - should only be one record so dont do a loop
                    Return dr.HasRows
                End Using
            End Using
        End Using
        Return retVal
    End Function

End Class

End Namespace
