' Represents one regeneration measurement record and moves it between memory and an OleDb
' database, mostly through stored procedures. Shared factory methods pick one of the private
' constructors: start a new record for a plot, start one under a caller-supplied ID, or load an
' existing one. Measured values are held as text in two dictionaries, log elements and calc
' elements, keyed by the column names the load queries return. A snapshot of each dictionary is
' taken after loading or writing, and Update compares against these snapshots to decide which
' writes to run. Setters and ChangeElement go through OnPropertyChanged, and Save then chooses
' Insert, Update or Delete from the deleted, new and dirty flags.
Option Strict On
Imports Quarara.Business.Valsavik.ProjectManagement
Namespace Inventory
Public Class Regen
    Implements IInventoryItem
    Implements Validation.Valsavik.IErrorCheckedObject
    Implements IRegen
    Public Event DataChanged() Implements IInventoryItem.DataChanged
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Fills the defaults shared by every constructor; _Controller stays Nothing, so database calls
    ''' and ErrorCheckRules fail until SetController supplies one.
    ''' </summary>
    Private Sub New()
        _Controller = Nothing
        _RegenID = Guid.NewGuid()
        'Create an empty regen
        _PlotID = Guid.Empty
        _RegenPlotKey = ""
        _PeriodID = Guid.Empty
        _PlotNumber = 0
        _SpeciesName = "N/A"
        _CreatedDate = Today
        _UpdDate = Today
        _UpdUser = "N/A"
        _PeriodYear = 0

        'Get the element Lists
        _RegenLogElements = New Dictionary(Of String, String)
        _RegenCalcElements = New Dictionary(Of String, String)

        _recordType = InventoryItemType.Regen
        _errorCheckedRecordType = Validation.Valsavik.ErrorCheckedRecordType.Regen
        _isDeleted = False
        _isDirty = False
        _isNew = True
    End Sub

    ''' <summary>
    ''' Starts a new record under the given ID instead of a generated one, and throws if a row with
    ''' that ID is already in the measurements table.
    ''' </summary>
    Private Sub New(ByVal controller As LibraryController,
            ByVal plotID As Guid,
            ByVal regenID As Guid)

        _Controller = Nothing
        _RegenID = Guid.NewGuid()

        'Create an empty regen
        _PlotID = Guid.Empty
        _RegenPlotKey = ""
        _PeriodID = Guid.Empty
        _PlotNumber = 0
        _SpeciesName = "N/A"
        _CreatedDate = Today
        _UpdDate = Today
        _UpdUser = "N/A"
        _PeriodYear = 0

        'Get the element Lists
        _RegenLogElements = New Dictionary(Of String, String)
        _RegenCalcElements = New Dictionary(Of String, String)

        _recordType = InventoryItemType.Regen
        _errorCheckedRecordType = Validation.Valsavik.ErrorCheckedRecordType.Regen
        _isDeleted = False
        _isDirty = False
        _isNew = True

        ' _RegenID must be set before Exists runs, because Exists(controller, Me) reads RegenKey,
        ' which returns _RegenID.
        _Controller = controller
        _RegenID = regenID
        Dim rExists As Boolean = Exists(_Controller, Me)

        If rExists = False Then
            ' Plot identity and number come from the stored plot, while period ID and year come
            ' from the controller's current measurement period.
            Dim cp As Plot = Plot.GetPlot(_Controller, plotID)
            With cp
                _PlotID = .PlotID
                _RegenPlotKey = .PlotKey
            End With
            _PeriodID = _Controller.CurrentMeasurementPeriod.PeriodID

            _PlotNumber = cp.PlotNumber
            _PeriodYear = _Controller.CurrentMeasurementPeriod.PeriodYear

            ' No row exists yet for this ID, so the reader has no rows and every column is added
            ' with NO_VALUE. This gives the dictionary its full set of keys, which ChangeElement
            ' and the key built in InsertRegen need.
            Using cn As OleDb.OleDbConnection = New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                LoadLogElements(cn, _RegenID)
            End Using
            ' Rules are registered before CheckRules evaluates them, so broken checks are known as
            ' soon as the object exists.
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        Else
            Throw New System.Exception("Regen ID " & RegenKey.ToString & " already exists.")
        End If
    End Sub

    ''' <summary>
    ''' Starts a new record in the given plot under a freshly generated ID; unlike the ID-taking
    ''' constructor, it skips the existence check.
    ''' </summary>
    Private Sub New(ByVal controller As LibraryController,
            ByVal containingplot As Plot)

        _Controller = Nothing
        _RegenID = Guid.NewGuid()
        'Create an empty regen
        _PlotID = Guid.Empty
        _RegenPlotKey = ""
        _PeriodID = Guid.Empty
        _PlotNumber = 0
        _SpeciesName = "N/A"
        _CreatedDate = Today
        _UpdDate = Today
        _UpdUser = "N/A"
        _PeriodYear = 0

        'Get the element Lists
        _RegenLogElements = New Dictionary(Of String, String)
        _RegenCalcElements = New Dictionary(Of String, String)

        _recordType = InventoryItemType.Regen
        _errorCheckedRecordType = Validation.Valsavik.ErrorCheckedRecordType.Regen
        _isDeleted = False
        _isDirty = False
        _isNew = True

        _Controller = controller
        With containingplot
            _PlotID = .PlotID
            _RegenPlotKey = .PlotKey
        End With
        _PeriodID = _Controller.CurrentMeasurementPeriod.PeriodID

        _PlotNumber = containingplot.PlotNumber
        _PeriodYear = _Controller.CurrentMeasurementPeriod.PeriodYear

        Using cn As OleDb.OleDbConnection = New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            LoadLogElements(cn, _RegenID)
        End Using
        AddErrorChecks()
        ErrorCheckRules.CheckRules()
    End Sub

    ''' <summary>
    ''' Loads an existing record; Fetch overwrites the defaults set above and clears the new and
    ''' dirty flags.
    ''' </summary>
    Private Sub New(ByVal controller As LibraryController,
            ByVal regenmeasurementID As Guid)

        _Controller = Nothing
        _RegenID = Guid.NewGuid()
        'Create an empty regen
        _PlotID = Guid.Empty
        _RegenPlotKey = ""
        _PeriodID = Guid.Empty
        _PlotNumber = 0
        _SpeciesName = "N/A"
        _CreatedDate = Today
        _UpdDate = Today
        _UpdUser = "N/A"
        _PeriodYear = 0

        'Get the element Lists
        _RegenLogElements = New Dictionary(Of String, String)
        _RegenCalcElements = New Dictionary(Of String, String)

        _recordType = InventoryItemType.Regen
        _errorCheckedRecordType = Validation.Valsavik.ErrorCheckedRecordType.Regen
        _isDeleted = False
        _isDirty = False
        _isNew = True

        _Controller = controller
        Fetch(regenmeasurementID)
        AddErrorChecks()
        ErrorCheckRules.CheckRules()
    End Sub

    ''' <summary>
    ''' Looks up the plot first, then uses the plot-based constructor.
    ''' </summary>
    Public Shared Function NewRegen(ByVal controller As LibraryController, ByVal plotID As Guid) As Regen
        Dim cplot As Plot = Plot.GetPlot(controller, plotID)
        Return New Regen(controller, cplot)
    End Function

    Public Shared Function NewRegen(ByVal controller As LibraryController, ByVal containingplot As Plot) As Regen
        Return New Regen(controller, containingplot)
    End Function

    Public Shared Function NewRegen(ByVal controller As LibraryController, ByVal plotID As Guid, ByVal regenID As Guid) As Regen
        Return New Regen(controller, plotID, regenID)
    End Function

    ''' <summary>
    ''' The key is passed to VALSAVIK_GetRegen as the measurement ID; the row read decides every
    ''' loaded value.
    ''' </summary>
    Public Shared Function GetRegen(ByVal controller As LibraryController, ByVal regenkey As Guid) As Regen
        Return New Regen(controller, regenkey)
    End Function

    ''' <summary>
    ''' Deleted items that were saved before are deleted from the database, and deleted items never
    ''' saved are skipped. New items are inserted, and existing items are written only when IsDirty
    ''' is true.
    ''' </summary>
    Public Sub Save() Implements IInventoryItem.Save
        If Me.IsDeleted Then
            If Not Me.IsNew Then
                Delete()
            Else
                'Don't need to do anything. The object is marked for deletion,
                'but if it isn't persisted we don't need to do anything.
            End If
        Else
            If Me.IsNew Then
                Insert()
            Else
                If Me.IsDirty Then
                    Update()
                End If
            End If
        End If
        ' Flags are reset on every branch, including a deleted item that was never written, so a
        ' second Save with no changes does nothing.
        _isDirty = False
        _isNew = False
    End Sub

    ''' <summary>
    ''' Only marks the item; nothing is removed from the database until Save calls Delete.
    ''' </summary>
    Public Sub Remove() Implements IInventoryItem.Remove
        _isDeleted = True
    End Sub

    Public Sub SetController(ByVal controller As Quarara.Business.Core.ILibraryController) Implements IRegen.SetController
        ' CType throws InvalidCastException if the supplied controller is not a LibraryController.
        _Controller = CType(controller, LibraryController)
    End Sub

    ''' <summary>
    ''' Reads the record's scalar fields, then its log and calc elements, all on one open
    ''' connection, and ends by taking snapshots so the loaded object starts clean.
    ''' </summary>
    Private Sub Fetch(ByVal regenID As Guid)
        Using cn As OleDb.OleDbConnection = New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cm As OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "VALSAVIK_GetRegen"
                cm.Parameters.AddWithValue("RegenID", regenID)
                Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
                    dr.Read()
                    ' Each column is assigned only when it is not null, so a null column keeps the
                    ' default set in the constructor, such as "N/A" for SpeciesName.
                    If Not dr.IsDBNull(dr.GetOrdinal("MeasurementID")) Then _RegenID = dr.GetGuid(dr.GetOrdinal("MeasurementID"))
                    If Not dr.IsDBNull(dr.GetOrdinal("PlotID")) Then _PlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))
                    If Not dr.IsDBNull(dr.GetOrdinal("PlotKey")) Then _RegenPlotKey = dr.GetString(dr.GetOrdinal("PlotKey"))
                    If Not dr.IsDBNull(dr.GetOrdinal("ProjectPeriodID")) Then _PeriodID = dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))

                    If Not dr.IsDBNull(dr.GetOrdinal("PlotNumber")) Then _PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))
                    ' This fills _SpeciesCode, which InsertRegen sends; the SpeciesCode property
                    ' reads the log element instead.
                    If Not dr.IsDBNull(dr.GetOrdinal("SpeciesCode")) Then _SpeciesCode = dr.GetInt16(dr.GetOrdinal("SpeciesCode"))
                    If Not dr.IsDBNull(dr.GetOrdinal("SpeciesName")) Then _SpeciesName = dr.GetString(dr.GetOrdinal("SpeciesName"))
                    If Not dr.IsDBNull(dr.GetOrdinal("Created")) Then _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))
                    If Not dr.IsDBNull(dr.GetOrdinal("Updated")) Then _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))
                    If Not dr.IsDBNull(dr.GetOrdinal("UpdUser")) Then _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))
                End Using
            End Using

            ' The year is looked up from the record's own period rather than from the controller's
            ' current period.
            _PeriodYear = Period.GetPeriod(_Controller, _PeriodID).PeriodYear

            ' The first reader and command are disposed by this point, so the same connection can
            ' run the two element queries.
            LoadLogElements(cn, regenID)
            LoadCalcElements(cn, regenID)
        End Using
        ' Snapshots taken right after loading make LogElementsAreDirty and CalcElementsAreDirty
        ' false until a value changes.
        MakeLogElementsSnapshot()
        MakeCalcElementsSnapshot()
        _isDirty = False
        _isNew = False
    End Sub

    ''' <summary>
    ''' Builds one dictionary entry per result column from the first row. The key is the column
    ''' name, and the value is the column value's ToString, or NO_VALUE when the value is null or
    ''' there is no row. Add throws on a key already present, so this depends on the dictionary
    ''' being freshly created, as each constructor does.
    ''' </summary>
    Private Sub LoadLogElements(ByVal cn As OleDb.OleDbConnection, ByVal regenID As Guid)
        Dim elName As String = String.Empty
        Dim elValue As String = String.Empty
        Dim El As Integer = 0
        Using cm As OleDb.OleDbCommand = cn.CreateCommand
            cm.CommandType = CommandType.StoredProcedure
            cm.CommandText = "_prjVALSAVIK_GetRegenMeasurements"
            cm.Parameters.AddWithValue("RegenID", regenID)
            Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
                dr.Read()
                For El = 0 To dr.FieldCount - 1
                    elName = dr.GetName(El)
                    ' HasRows covers a new record with no stored row; column names still come from
                    ' the result schema, so the keys are filled even then.
                    If dr.HasRows Then
                        If Not dr.IsDBNull(El) Then
                            elValue = dr.GetValue(El).ToString
                        Else
                            elValue = NO_VALUE
                        End If
                    Else
                        elValue = NO_VALUE
                    End If
                    _RegenLogElements.Add(elName, elValue)
                Next El
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same shape as LoadLogElements, but fills the calc dictionary from the calculations
    ''' procedure.
    ''' </summary>
    Private Sub LoadCalcElements(ByVal cn As OleDb.OleDbConnection, ByVal regenID As Guid)
        Dim elName As String = String.Empty
        Dim elValue As String = String.Empty
        Dim El As Integer = 0
        Using cm As OleDb.OleDbCommand = cn.CreateCommand
            cm.CommandType = CommandType.StoredProcedure
            cm.CommandText = "VALSAVIK_GetRegenCalculations"
            cm.Parameters.AddWithValue("RegenID", regenID)
            Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
                dr.Read()
                For El = 0 To dr.FieldCount - 1
                    elName = dr.GetName(El)
                    If dr.HasRows Then
                        If Not dr.IsDBNull(El) Then
                            elValue = dr.GetValue(El).ToString
                        Else
                            elValue = NO_VALUE
                        End If
                    Else
                        elValue = NO_VALUE
                    End If
                    _RegenCalcElements.Add(elName, elValue)
                Next El
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes the standard row and then the custom row with one reused command. UpdateRegen then
    ''' writes the full set of log element values for the same ID.
    ''' </summary>
    Private Sub Insert()
        Using cn As OleDb.OleDbConnection = New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cm As OleDb.OleDbCommand = cn.CreateCommand
                ' The created date is stamped before the insert parameters read it.
                _CreatedDate = Today
                cm.CommandText = "VALSAVIK_AddRegenMeasurement"
                InsertRegen(cm, MeasurementTableType.Standard)
                cm.CommandText = "VALSAVIK_AddRegenCustomMeasurement"
                InsertRegen(cm, MeasurementTableType.Custom)
            End Using
            ' The insert calls send only identity and key columns, so this update is what stores
            ' the measured values.
            UpdateRegen(cn)
        End Using

        ' Only the log snapshot is refreshed here; the calc snapshot is not touched by an insert.
        MakeLogElementsSnapshot()
    End Sub

    Private Sub Update()
        ' The log write also runs when the dirty flag is set, so a change to a scalar property
        ' alone still reaches the database.
        If LogElementsAreDirty() OrElse _isDirty Then
            Using cn As OleDb.OleDbConnection = New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                UpdateRegen(cn)
            End Using
            MakeLogElementsSnapshot()
        End If
        ' Calc values are written separately, and only when they differ from their snapshot, on
        ' their own connection.
        If CalcElementsAreDirty() Then
            Using cn As OleDb.OleDbConnection = New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                UpdateCalcRegen(cn)
            End Using
            MakeCalcElementsSnapshot()
        End If
    End Sub

    ''' <summary>
    ''' Sends one insert for the chosen table. OleDb binds parameters by position, not name, so the
    ''' order of AddWithValue calls must match the procedure's parameter order.
    ''' </summary>
    Private Sub InsertRegen(ByVal cm As OleDb.OleDbCommand, ByVal table As MeasurementTableType)
        _UpdDate = Today
        _UpdUser = "appuser"
        Dim RetrievalID As Integer = 0
        ' The key joins the plot key, the two-digit period number, and the MinorPlot, SpeciesCode
        ' and IDBH elements. For example, "P12", period 3, "2", "316" and "1" give
        ' "P12-03-2-316-1". Item throws KeyNotFoundException if any of the three elements is
        ' missing.
        Dim RegenKey As String = String.Format("{0}-{1:00}-{2}-{3}-{4}", _RegenPlotKey, _Controller.CurrentMeasurementPeriod.Number, _RegenLogElements.Item("MinorPlot"), _RegenLogElements.Item("SpeciesCode"), _RegenLogElements.Item("IDBH"))

        With cm
            .CommandType = CommandType.StoredProcedure
            ' The same command is reused for the standard and custom inserts, so parameters from
            ' the previous call must be cleared.
            .Parameters.Clear()

            Select Case table
                Case MeasurementTableType.Standard
                    .Parameters.AddWithValue("RegenMeasurementID", _RegenID)
                    .Parameters.AddWithValue("RegenMeasKey", RegenKey)
                    .Parameters.AddWithValue("PlotID", _PlotID)
                    .Parameters.AddWithValue("PlotKey", _RegenPlotKey)
                    .Parameters.AddWithValue("PeriodID", _PeriodID)
                    .Parameters.AddWithValue("PlotNumber", _PlotNumber)
                    .Parameters.AddWithValue("SpeciesCode", _SpeciesCode)
                    .Parameters.AddWithValue("CreatedDate", _CreatedDate)
                    .Parameters.AddWithValue("UpdatedDate", _UpdDate)
                    .Parameters.AddWithValue("UpdUser", _UpdUser)
                    ' RetrievalID is always sent as 0.
                    .Parameters.AddWithValue("RetrievalID", RetrievalID)
                Case MeasurementTableType.Custom
                    .Parameters.AddWithValue("RegenMeasurementID", _RegenID)
                    .Parameters.AddWithValue("RegenMeasKey", RegenKey)
            End Select
            .ExecuteNonQuery()
        End With
    End Sub

    ''' <summary>
    ''' Sends one update carrying the fixed identity fields, then the log elements mapped to two
    ''' tables, then the audit fields. With positional OleDb binding, the order of this whole
    ''' sequence must match the procedure's parameters.
    ''' </summary>
    Private Sub UpdateRegen(ByVal cn As OleDb.OleDbConnection)
        Dim tablename As String = String.Empty
        Dim RetrievalID As Integer = 0
        ' The audit fields are stamped first because the CreatedDate, UpdatedDate and
        ' LastUpdateUser properties are read further down.
        _UpdDate = Today
        _UpdUser = "appuser"
        ' Built the same way as in InsertRegen, so the insert and update calls send the same key
        ' for the same values; the period number is that of the record's own period.
        Dim RegenKey As String = String.Format("{0}-{1:00}-{2}-{3}-{4}", _RegenPlotKey, Period.GetPeriod(_Controller, _PeriodID).Number, _RegenLogElements.Item("MinorPlot"), _RegenLogElements.Item("SpeciesCode"), _RegenLogElements.Item("IDBH"))

        Using cm As OleDb.OleDbCommand = cn.CreateCommand
            With cm
                .CommandType = CommandType.StoredProcedure
                .CommandText = "_prjVALSAVIK_UpdateRegenMeasurement"
                .Parameters.AddWithValue("RegenMeasurementID", _RegenID)
                .Parameters.AddWithValue("RegenMeasKey", RegenKey)
                .Parameters.AddWithValue("PlotID", _PlotID)
                .Parameters.AddWithValue("PlotKey", _RegenPlotKey)
                .Parameters.AddWithValue("PeriodID", _PeriodID)
                .Parameters.AddWithValue("PlotNumber", _PlotNumber)

                tablename = _Controller.TableInfo.RegenMeasurements
                ' TableInfo.AddParameters picks, from the log elements, the parameters for the
                ' named table; the same dictionary is passed for both tables.
                _Controller.TableInfo.AddParameters(_RegenLogElements, cm, tablename)

                tablename = _Controller.TableInfo.RegenCustomMeasurements
                _Controller.TableInfo.AddParameters(_RegenLogElements, cm, tablename)
                .Parameters.AddWithValue("CreatedDate", CreatedDate)
                .Parameters.AddWithValue("UpdatedDate", UpdatedDate)
                .Parameters.AddWithValue("UpdUser", LastUpdateUser)
                .Parameters.AddWithValue("RetrievalID", RetrievalID)
                .ExecuteNonQuery()
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Writes the calc elements for this ID through the calculation procedure, using the same
    ''' parameter order pattern as UpdateRegen.
    ''' </summary>
    Private Sub UpdateCalcRegen(ByVal cn As OleDb.OleDbConnection)
        Dim tablename As String = String.Empty
        Dim RetrievalID As Integer = 0
        _UpdDate = Today
        _UpdUser = "appuser"

        Using cm As OleDb.OleDbCommand = cn.CreateCommand
            With cm
                .CommandType = CommandType.StoredProcedure
                tablename = _Controller.TableInfo.RegenCalculations
                .CommandText = "VALSAVIK_UpdateRegenCalculation"
                .Parameters.AddWithValue("RegenMeasurementID", _RegenID)

                _Controller.TableInfo.AddParameters(_RegenCalcElements, cm, tablename)

                .Parameters.AddWithValue("CreatedDate", CreatedDate)
                .Parameters.AddWithValue("UpdatedDate", UpdatedDate)
                .Parameters.AddWithValue("UpdUser", LastUpdateUser)
                .Parameters.AddWithValue("RetrievalID", RetrievalID)
                .ExecuteNonQuery()
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Runs three Access-style parameter queries that remove the standard, custom and calculation
    ''' rows. The calculation row is matched by CalculationID against this record's measurement ID.
    ''' </summary>
    Private Sub Delete()
        Dim SQL1 As String = "PARAMETERS RegenID Guid; DELETE MeasurementID FROM RegenMeasurements WHERE (((MeasurementID)=[RegenID]));"
        Dim SQL2 As String = "PARAMETERS RegenID Guid; DELETE MeasurementID FROM RegenCustomMeasurements WHERE (((MeasurementID)=[RegenID]));"
        Dim SQL3 As String = "PARAMETERS RegenID Guid; DELETE CalculationID FROM RegenCalculations WHERE (((CalculationID)=[RegenID]));"
        Using cn As OleDb.OleDbConnection = New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cm As OleDb.OleDbCommand = cn.CreateCommand
                With cm
                    .CommandType = CommandType.Text
                    ' One parameter serves all three statements because only CommandText changes
                    ' between runs.
                    .Parameters.AddWithValue("RegenID", _RegenID)

                    ' The statements run separately with no transaction, so an exception in a
                    ' later one leaves the earlier deletions in place.
                    .CommandText = SQL1
                    .ExecuteNonQuery()

                    .CommandText = SQL2
                    .ExecuteNonQuery()

                    .CommandText = SQL3
                    .ExecuteNonQuery()

                End With
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Steps run in this order: set the dirty flag, re-run the rules for that field, raise
    ''' DataChanged, then raise PropertyChanged. PropertyChanged also runs ElementChanged, so an
    ''' exception there reaches the caller after the value is already stored and marked dirty.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal fieldname As String)
        _isDirty = True
        ErrorCheckRules.CheckRules(fieldname)
        RaiseEvent DataChanged()
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(fieldname))
    End Sub

    ''' <summary>
    ''' Changes one log element by name; the Item getter throws KeyNotFoundException for a name not
    ''' loaded as a column.
    ''' </summary>
    Public Sub ChangeElement(ByVal fieldname As String, ByVal value As String) Implements IInventoryItem.ChangeElement

        ' Nothing is stored as an empty string, so later Equals calls on dictionary values never
        ' see Nothing.
        If value Is Nothing Then value = String.Empty

        ' The comparison is ordinal and case-sensitive; an unchanged value raises no events and
        ' leaves the dirty flag alone.
        If Not _RegenLogElements.Item(fieldname).Equals(value) Then
            _RegenLogElements.Item(fieldname) = value
            OnPropertyChanged(fieldname)
        End If
    End Sub

    ''' <summary>
    ''' Keeps SpeciesName in line with the species code stored in the log elements. For "316", the
    ''' name comes from the controller. For "abc", the name becomes "N/A" and an exception is
    ''' thrown.
    ''' </summary>
    Private Sub ElementChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        Select Case e.PropertyName
            Case "SpeciesCode"
                ' IsNumeric also accepts decimals, which CInt rounds to even, so "12.5" looks up
                ' species 12.
                If IsNumeric(_RegenLogElements(e.PropertyName)) Then
                    _SpeciesName = _Controller.GetSpeciesName(CInt(_RegenLogElements(e.PropertyName)))
                Else
                    _SpeciesName = "N/A"
                    Throw New Exception("Invalid Species Code. Species Code must be valid numeric species code.")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Same rules as ChangeElement but for the calc dictionary; it raises the same events, and
    ''' Update writes these values through CalcElementsAreDirty.
    ''' </summary>
    Public Sub ChangeCalcElement(ByVal fieldname As String, ByVal value As String) Implements IRegen.ChangeCalcElement

        If value Is Nothing Then value = String.Empty

        If Not _RegenCalcElements.Item(fieldname).Equals(value) Then
            _RegenCalcElements.Item(fieldname) = value
            OnPropertyChanged(fieldname)
        End If
    End Sub

    ''' <summary>
    ''' Copies every current log key and value into the snapshot after clearing it. Strings are
    ''' immutable, so later changes to the live dictionary do not alter the copy.
    ''' </summary>
    Private Sub MakeLogElementsSnapshot()
        _RegenLogElementsCopy.Clear()
        Dim propname As String
        Dim propvalue As String
        For Each propname In _RegenLogElements.Keys
            propvalue = _RegenLogElements(propname)
            _RegenLogElementsCopy.Add(propname, propvalue)
        Next propname
    End Sub

    Private Sub MakeCalcElementsSnapshot()
        _RegenCalcElementsCopy.Clear()
        Dim propname As String
        Dim propvalue As String
        For Each propname In _RegenCalcElements.Keys
            propvalue = _RegenCalcElements(propname)
            _RegenCalcElementsCopy.Add(propname, propvalue)
        Next propname
    End Sub

    ''' <summary>
    ''' Walks the snapshot's keys and returns True at the first value that differs from the live
    ''' dictionary. Before the first snapshot, the snapshot is empty, so this is False and a new
    ''' record's dirtiness rests on _isDirty alone. A key removed from the live dictionary through
    ''' LogElements makes the lookup throw.
    ''' </summary>
    Private Function LogElementsAreDirty() As Boolean
        Dim dirty As Boolean = False
        Dim propname As String
        Dim propvalue As String
        Dim snapvalue As String
        For Each propname In _RegenLogElementsCopy.Keys
            propvalue = _RegenLogElements(propname)
            snapvalue = _RegenLogElementsCopy(propname)
            dirty = Not snapvalue.Equals(propvalue)
            If dirty Then
                Return dirty
            End If
        Next propname
        Return dirty
    End Function

    ''' <summary>
    ''' Same check for calc elements against their snapshot.
    ''' </summary>
    Private Function CalcElementsAreDirty() As Boolean
        Dim dirty As Boolean = False
        Dim propname As String
        Dim propvalue As String
        Dim snapvalue As String
        For Each propname In _RegenCalcElementsCopy.Keys
            propvalue = _RegenCalcElements(propname)
            snapvalue = _RegenCalcElementsCopy(propname)

            dirty = Not snapvalue.Equals(propvalue)
            If dirty Then
                Return dirty
            End If
        Next propname
        Return dirty
    End Function

    ''' <summary>
    ''' Checks by the regen's own ID via RegenKey.
    ''' </summary>
    Shared Function Exists(ByVal controller As LibraryController, ByVal aregen As Regen) As Boolean
        Return Exists(controller, aregen.RegenKey)
    End Function

    ''' <summary>
    ''' Returns True when any row in the measurements table has this measurement ID. The table name
    ''' comes from TableInfo and is joined into the SQL text, while the ID is bound to the
    ''' positional ? parameter.
    ''' </summary>
    Shared Function Exists(ByVal controller As LibraryController, ByVal aregenkey As Guid) As Boolean
        Dim registered As Boolean = False
        Dim RegenTable As String = controller.TableInfo.RegenMeasurements

        Using cn As OleDb.OleDbConnection = New OleDb.OleDbConnection(controller.DatabaseConnectionString)
            cn.Open()
            Using cm As OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.Text
                cm.CommandText = "SELECT MeasurementID FROM " & RegenTable & " WHERE MeasurementID=?"
                cm.Parameters.AddWithValue("MeasurementID", aregenkey)

                Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
                    registered = dr.HasRows
                End Using
            End Using
        End Using

        Return registered
    End Function

    ''' <summary>
    ''' Required by every database call and by ErrorCheckRules; set by a constructor or by
    ''' SetController.
    ''' </summary>
    Private _Controller As LibraryController
    Private _RegenID As Guid
    Private _PlotID As Guid
    Private _RegenPlotKey As String
    Private _PeriodID As Guid
    Private _PlotNumber As Integer
    Private _SpeciesCode As Short
    Private _SpeciesName As String
    Private _CreatedDate As Date
    Private _UpdDate As Date
    Private _UpdUser As String
    Private _PeriodYear As Integer

    ''' <summary>
    ''' Keys are the column names returned by the measurements query; values are text, with NO_VALUE
    ''' for nulls.
    ''' </summary>
    Private _RegenLogElements As Dictionary(Of String, String)
    ''' <summary>
    ''' Created here rather than in a constructor, so the snapshot methods can call Clear on every
    ''' path.
    ''' </summary>
    Private _RegenLogElementsCopy As New Dictionary(Of String, String)

    Private _RegenCalcElements As Dictionary(Of String, String)
    Private _RegenCalcElementsCopy As New Dictionary(Of String, String)

    Private ReadOnly _recordType As InventoryItemType
    Private ReadOnly _errorCheckedRecordType As Validation.Valsavik.ErrorCheckedRecordType
    Private _isDeleted As Boolean
    Private _isDirty As Boolean
    Private _isNew As Boolean

    ''' <summary>
    ''' The same ID serves as the regen key and as the record ID for error checking.
    ''' </summary>
    Public ReadOnly Property RegenKey() As Guid Implements IRegen.RegenKey, Validation.Valsavik.IErrorCheckedObject.RecordID
        Get
            Return _RegenID
        End Get
    End Property

    Public Property RegenPlotID() As Guid Implements IRegen.RegenPlotID
        Get
            Return _PlotID
        End Get
        Set(ByVal value As Guid)
            ' Setters raise change notifications only when the value actually differs; the same
            ' applies to RegenPeriodID and PlotNumber.
            If Not _PlotID.Equals(value) Then
                _PlotID = value
                OnPropertyChanged("RegenPlotID")
            End If
        End Set
    End Property

    Public ReadOnly Property PlotKey As String
        Get
            Return _RegenPlotKey
        End Get
    End Property

    Public Property RegenPeriodID() As Guid Implements IRegen.RegenPeriodID
        Get
            Return _PeriodID
        End Get
        Set(ByVal value As Guid)
            If Not _PeriodID.Equals(value) Then
                _PeriodID = value
                OnPropertyChanged("RegenPeriodID")
            End If
        End Set
    End Property

    Public Property PlotNumber() As Integer Implements IInventoryItem.PlotNumber
        Get
            Return _PlotNumber
        End Get
        Set(ByVal value As Integer)
            If Not _PlotNumber.Equals(value) Then
                _PlotNumber = value
                OnPropertyChanged("PlotNumber")
            End If
        End Set
    End Property

    Public Property SpeciesCode() As Short Implements IRegen.SpeciesCode
        Get
            ' Converts the stored text each time it is read; CShort throws if that text cannot be
            ' converted to a Short.
            Return CShort(_RegenLogElements("SpeciesCode"))
        End Get
        Set(ByVal value As Short)
            If Not CShort(_RegenLogElements("SpeciesCode")).Equals(value) Then
                ' Stored as text in the log elements; OnPropertyChanged then triggers
                ' ElementChanged, which refreshes SpeciesName.
                _RegenLogElements("SpeciesCode") = value.ToString
                OnPropertyChanged("SpeciesCode")
            End If
        End Set
    End Property

    Public ReadOnly Property SpeciesName() As String Implements IRegen.SpeciesName
        Get
            Return _SpeciesName
        End Get
    End Property

    Public ReadOnly Property CreatedDate() As Date Implements IRegen.CreatedDate
        Get
            Return _CreatedDate
        End Get
    End Property

    Public ReadOnly Property UpdatedDate() As Date Implements IRegen.UpdatedDate
        Get
            Return _UpdDate
        End Get
    End Property

    Public ReadOnly Property LastUpdateUser() As String Implements IRegen.LastUpdateUser
        Get
            Return _UpdUser
        End Get
    End Property

    Public ReadOnly Property ItemKey() As String Implements IInventoryItem.ItemKey
        Get
            ' Text form of the Guid, such as the ID shown in the exception thrown by the ID-taking
            ' constructor.
            Return RegenKey.ToString
        End Get
    End Property

    Public ReadOnly Property PeriodYear() As Integer Implements IRegen.PeriodYear
        Get
            Return _PeriodYear
        End Get
    End Property

    ''' <summary>
    ''' Returns the live dictionary itself, so callers can change values without going through
    ''' ChangeElement and without raising events.
    ''' </summary>
    Public ReadOnly Property LogElements() As Dictionary(Of String, String) Implements IInventoryItem.LogElements
        Get
            Return _RegenLogElements
        End Get
    End Property

    Public ReadOnly Property CalcElements() As Dictionary(Of String, String) Implements IRegen.CalcElements
        Get
            Return _RegenCalcElements
        End Get
    End Property

    Public ReadOnly Property RecordType() As InventoryItemType Implements IInventoryItem.RecordType
        Get
            Return _recordType
        End Get
    End Property
    Private ReadOnly Property ErrorCheckedRecordType As Validation.Valsavik.ErrorCheckedRecordType Implements Validation.Valsavik.IErrorCheckedObject.RecordType
        Get
            Return _errorCheckedRecordType
        End Get
    End Property
    Public ReadOnly Property IsDeleted As Boolean Implements IInventoryItem.IsDeleted
        Get
            Return _isDeleted
        End Get
    End Property

    Public ReadOnly Property IsDirty As Boolean Implements IInventoryItem.IsDirty
        Get
            ' Includes differences from the log snapshot, so values edited straight through
            ' LogElements still count. Calc changes count only through the _isDirty flag that
            ' ChangeCalcElement sets.
            Return _isDirty OrElse LogElementsAreDirty()
        End Get
    End Property

    Public ReadOnly Property IsNew As Boolean Implements IInventoryItem.IsNew
        Get
            Return _isNew
        End Get
    End Property

    Private _ErrorChecks As Validation.Core.IErrorCheckRules
    ''' <summary>
    ''' Created on first use from the controller's validation service, which needs _Controller set.
    ''' </summary>
    Private ReadOnly Property ErrorCheckRules As Validation.Core.IErrorCheckRules
        Get
            If _ErrorChecks Is Nothing Then
                _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
            End If
            Return _ErrorChecks
        End Get
    End Property
    Public ReadOnly Property BrokenErrorChecks As Validation.Core.IBrokenErrorCheckRulesCollection Implements IRegen.BrokenErrorChecks, Validation.Valsavik.IErrorCheckedObject.BrokenErrorChecks
        Get
            Return ErrorCheckRules.GetBrokenErrorCheckRules
        End Get
    End Property
    Public ReadOnly Property IsValid As Boolean Implements Validation.Valsavik.IErrorCheckedObject.IsValid
        Get
            ' Valid means no broken rules in the current evaluation.
            Return BrokenErrorChecks.Count = 0
        End Get
    End Property
    Private Sub AddErrorChecks()
        ' Lets the validation service register its rules for this record; constructors call this
        ' before the first CheckRules.
        _Controller.ValidationService.AddErrorChecks(ErrorCheckRules)

    End Sub
End Class
End Namespace
