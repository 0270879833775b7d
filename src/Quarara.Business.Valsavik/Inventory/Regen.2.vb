' Represents one regeneration measurement for a plot in the current measurement period. It holds
' fixed key fields plus two dictionaries, mapping column name to string value, loaded from stored
' procedures: log elements and calc elements. Factory methods either build an unsaved item for a
' plot or fetch an existing one by key. Edits through the setters or
' ChangeElement/ChangeCalcElement mark the item dirty, re-run that field's validation rules and
' raise both change events. Save picks Delete, Insert or Update from the IsNew/IsDeleted/IsDirty
' flags, and dictionary edits are detected by comparing against snapshot copies taken after loads
' and writes. A controller must be present before any database or validation work, because the
' connection string, table names and rule sets all come from it.
Option Strict On
Option Explicit On
Option Infer Off

Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Core

Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Valsavik.Utils


Namespace Inventory
	Public Class Regen
		Implements IRegen

#Region " Declarations "

		''' <summary>
		''' Starts as a fresh Guid, so an item built from a plot alone keeps this key; Fetch and the
		''' explicit-ID constructor overwrite it.
		''' </summary>
		Private _RegenID As Guid = Guid.NewGuid 'Regen
		Private _PlotID As Guid = Guid.Empty 'Containing plot
		Private _RegenPlotKey As String = ""
		Private _PeriodID As Guid = Guid.Empty 'Period
		Private _PlotNumber As Int32 = 0
		''' <summary>
		''' Today carries the date only, with a midnight time; the same holds for every stamp set in
		''' this class.
		''' </summary>
		Private _CreatedDate As DateTime = Today
		Private _UpdDate As DateTime = Today
		''' <summary>
		''' Stays "N/A" until Insert, UpdateRegen or UpdateCalcRegen sets it, or Fetch reads it from
		''' the row.
		''' </summary>
		Private _UpdUser As String = "N/A"
		Private _PeriodYear As Integer = 0

		''' <summary>
		''' Both dictionaries are keyed by the result-set column names. The Copy dictionaries are
		''' snapshots that LogElementsAreDirty and CalcElementsAreDirty compare against to find
		''' edits made since the last load or write.
		''' </summary>
		Private _RegenLogElements As New Dictionary(Of String, String)
		Private _RegenCalcElements As New Dictionary(Of String, String)
		Private _RegenLogElementsCopy As New Dictionary(Of String, String)
		Private _RegenCalcElementsCopy As New Dictionary(Of String, String)

		'Inventory Item properties
		Private _Controller As LibraryController = Nothing
		Private _recordType As InventoryItemType = InventoryItemType.Regen
		Private _errorCheckedRecordType As Validation.Valsavik.ErrorCheckedRecordType = Validation.Valsavik.ErrorCheckedRecordType.RegenMeasurement
		Private _isDeleted As Boolean = False
		Private _isDirty As Boolean = False
		''' <summary>
		''' Cleared by Fetch and by Save; nothing sets it back to True.
		''' </summary>
		Private _isNew As Boolean = True

#End Region

#Region " IInventoryItem Interface implementation "

		'Inventory Item Events
		Public Event DataChanged() Implements IInventoryItem.DataChanged
		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements IInventoryItem.PropertyChanged

		'Inventory Item Properties.
		Public ReadOnly Property RegenKey() As Guid Implements IInventoryItem.RegenKey
			Get
				Return _RegenID
			End Get
		End Property
		Public Property RegenPlotID() As Guid Implements IInventoryItem.RegenPlotID
			Get
				Return _PlotID
			End Get
			Set(ByVal Value As Guid)
				If Not _PlotID.Equals(Value) Then
					_PlotID = Value
					Me.OnPropertyChanged("RegenPlotID")
				End If
			End Set
		End Property

		Public ReadOnly Property PlotKey() As String
			Get
				Return _RegenPlotKey
			End Get
		End Property

		Public Property RegenPeriodID() As Guid Implements IInventoryItem.RegenPeriodID
			Get
				Return _PeriodID
			End Get
			Set(ByVal Value As Guid)
				If Not _PeriodID.Equals(Value) Then
					_PeriodID = Value
					Me.OnPropertyChanged("RegenPeriodID")
				End If
			End Set
		End Property

		Public Property PlotNumber() As Int32 Implements IInventoryItem.PlotNumber
			Get
				Return _PlotNumber
			End Get
			Set(ByVal Value As Int32)
				If Not _PlotNumber.Equals(Value) Then
					_PlotNumber = Value
					Me.OnPropertyChanged("PlotNumber")
				End If
			End Set
		End Property

		Public ReadOnly Property CreatedDate() As DateTime Implements IInventoryItem.CreatedDate
			Get
				Return _CreatedDate
			End Get
		End Property

		Public ReadOnly Property UpdatedDate() As DateTime Implements IInventoryItem.UpdatedDate
			Get
				Return _UpdDate
			End Get
		End Property

		Public ReadOnly Property LastUpdateUser() As String Implements IInventoryItem.LastUpdateUser
			Get
				Return _UpdUser
			End Get
		End Property

		Public ReadOnly Property ItemKey() As String Implements IInventoryItem.ItemKey
			Get
				Return RegenKey.ToString
			End Get
		End Property

		Public ReadOnly Property PeriodYear() As Int32 Implements IInventoryItem.PeriodYear
			Get
				Return _PeriodYear
			End Get
		End Property

		Public ReadOnly Property LogElements() As Dictionary(Of String, String) Implements IInventoryItem.LogElements
			Get
				Return _RegenLogElements
			End Get
		End Property

		Public ReadOnly Property CalcElements() As Dictionary(Of String, String) Implements IInventoryItem.CalcElements
			Get
				Return _RegenCalcElements
			End Get
		End Property

		Public ReadOnly Property RecordType() As InventoryItemType Implements IInventoryItem.RecordType
			Get
				Return _recordType
			End Get
		End Property

		''' <summary>
		''' Private, so this value is reachable only through the IErrorCheckedObject interface,
		''' while the public RecordType serves IInventoryItem.
		''' </summary>
		Private ReadOnly Property ErrorCheckedRecordType() As Validation.Valsavik.ErrorCheckedRecordType Implements Validation.Valsavik.IErrorCheckedObject.RecordType
			Get
				Return _errorCheckedRecordType
			End Get
		End Property

		Public ReadOnly Property IsDeleted() As Boolean Implements IInventoryItem.IsDeleted
			Get
				Return _isDeleted
			End Get
		End Property

		''' <summary>
		''' Calc element edits are covered through _isDirty, which ChangeCalcElement sets via
		''' OnPropertyChanged; only the log dictionary is also compared with its snapshot here.
		''' </summary>
		Public ReadOnly Property IsDirty() As Boolean Implements IInventoryItem.IsDirty
			Get
				Return _isDirty OrElse Me.LogElementsAreDirty
			End Get
		End Property

		Public ReadOnly Property IsNew() As Boolean Implements IInventoryItem.IsNew
			Get
				Return _isNew
			End Get
		End Property

		'Error checking
		'Declaration
		Private _ErrorChecks As IErrorCheckRules

		'Response
		Private ReadOnly Property ErrorCheckRules() As IErrorCheckRules
			Get
				' Created lazily on first use and kept for the item's life, so _Controller must be
				' set before the first access; a later SetController does not rebuild the rules.
				If _ErrorChecks Is Nothing Then
					_ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
				End If
				Return _ErrorChecks
			End Get
		End Property

		Public ReadOnly Property BrokenErrorChecks() As IBrokenErrorCheckRulesCollection Implements IInventoryItem.BrokenErrorChecks
			Get
				' Each read asks the rules object for its current broken set; the constructors
				' evaluate every rule, and OnPropertyChanged re-evaluates one field at a time.
				Return ErrorCheckRules.GetBrokenErrorCheckRules
			End Get
		End Property

		Private Sub AddErrorChecks()
			_Controller.ValidationService.AddErrorChecks(ErrorCheckRules)
		End Sub

#End Region

#Region " Constructors "

		''' <summary>
		''' Private, so every item comes from a factory method with a controller.
		''' </summary>
		Private Sub New()
		End Sub

		''' <summary>
		''' Throws when the ID already has a row. Otherwise plot fields come from the Plot and the
		''' period from the controller's current measurement period. Because no row exists,
		''' LoadLogElements gets an empty result and sets every column to "-1". Calc elements stay
		''' empty, because only Fetch loads them.
		''' </summary>
		Private Sub New(ByVal controller As LibraryController, ByVal plotID As Guid, ByVal regenID As Guid)

			_Controller = controller
			_RegenID = regenID

			' Exists reads RegenKey, so _RegenID has to be assigned on the line above before this
			' check.
			If Not Exists(_Controller, Me) Then

				Dim plt As Plot = Plot.GetPlot(_Controller, plotID)
				Me._PlotID = plt.PlotID
				_RegenPlotKey = plt.PlotKey
				Me._PeriodID = _Controller.CurrentMeasurementPeriod.PeriodID
				_PlotNumber = plt.PlotNumber


				_PeriodYear = _Controller.CurrentMeasurementPeriod.PeriodYear

				Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
					cn.Open()
					LoadLogElements(cn, _RegenID)
				End Using

				' Rules are registered first so that the full CheckRules call that follows
				' evaluates all of them once.
				Me.AddErrorChecks()
				ErrorCheckRules.CheckRules()
			Else
				Throw New Exception("Regen ID " & RegenKey.ToString & " already exists.")
			End If

		End Sub
		'Alternate constructor.  The PK is composite.
		Private Sub New(ByVal controller As LibraryController, ByVal containingplot As Plot)

			' This path keeps the Guid.NewGuid key from the field initializer and does not call
			' Exists. A new Guid has no row, so every log element loads as "-1".
			_Controller = controller

			Me._PlotID = containingplot.PlotID
			_RegenPlotKey = containingplot.PlotKey
			Me._PeriodID = _Controller.CurrentMeasurementPeriod.PeriodID
			_PlotNumber = containingplot.PlotNumber

			_PeriodYear = _Controller.CurrentMeasurementPeriod.PeriodYear

			Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
				cn.Open()
				LoadLogElements(cn, _RegenID)
			End Using

			Me.AddErrorChecks()
			ErrorCheckRules.CheckRules()

		End Sub


		''' <summary>
		''' Loads an existing record through Fetch, which also clears IsNew and takes the snapshots
		''' before the rules are evaluated.
		''' </summary>
		Private Sub New(ByVal controller As LibraryController, ByVal regenmeasurementID As Guid)

			_Controller = controller

			Me.Fetch(regenmeasurementID)

			Me.AddErrorChecks()
			ErrorCheckRules.CheckRules()

		End Sub

#End Region

#Region " Factory Methods "

		''' <summary>
		''' Looks up the Plot and then takes the same path as the Plot overload below.
		''' </summary>
		Public Shared Function NewRegen(ByVal controller As LibraryController, ByVal plotID As Guid) As Regen

			'Do not need to create the record to enable 'dirty' checking.
			Dim plt As Plot = Plot.GetPlot(controller, plotID)

			Return New Regen(controller, plt)

		End Function

		Public Shared Function NewRegen(ByVal controller As LibraryController, ByVal containingplot As Plot) As Regen

			'Do not need to create the record to enable 'dirty' checking.

			Return New Regen(controller, containingplot)

		End Function

		''' <summary>
		''' The caller supplies the key; the constructor throws if that key is already stored.
		''' </summary>
		Public Shared Function NewRegen(ByVal controller As LibraryController, ByVal plotID As Guid, ByVal regenID As Guid) As Regen

			Return New Regen(controller, plotID, regenID)

		End Function

		Public Shared Function GetRegen(ByVal controller As LibraryController, ByVal aregenkey As Guid) As Regen

			Return New Regen(controller, aregenkey)

		End Function

		''' <summary>
		''' Decision by flags: deleted and stored gives Delete; new and not deleted gives Insert;
		''' stored and dirty gives Update; new and deleted touches nothing. Both flags are cleared
		''' in every case, but _isDeleted is left set.
		''' </summary>
		Public Sub Save() Implements IInventoryItem.Save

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
		''' Only marks the item; the rows are removed when Save runs.
		''' </summary>
		Public Sub Remove() Implements IInventoryItem.Remove
			_isDeleted = True
		End Sub

		''' <summary>
		''' CType throws InvalidCastException when the argument is not a LibraryController.
		''' </summary>
		Public Sub SetController(ByVal controller As ILibraryController) Implements IInventoryItem.SetController
			_Controller = CType(controller, LibraryController)
		End Sub
#End Region

#Region " Friend members "

		''' <summary>
		''' Reads the header row with VALSAVIK_GetRegen, where null columns keep their field
		''' defaults. It then fills both dictionaries over the same open connection and takes
		''' snapshots, so a freshly loaded item reports clean.
		''' </summary>
		Private Sub Fetch(ByVal regenID As Guid)

			'Get the property values from the database.
			Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
				cn.Open()

				'Get Regen data
				Using cm As OleDb.OleDbCommand = cn.CreateCommand
					cm.CommandType = CommandType.StoredProcedure
					cm.CommandText = "VALSAVIK_GetRegen"
					cm.Parameters.AddWithValue("RegenID", regenID)
					Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
						dr.Read()
						If Not dr.IsDBNull(dr.GetOrdinal("MeasurementID")) Then _RegenID = dr.GetGuid(dr.GetOrdinal("MeasurementID"))
						If Not dr.IsDBNull(dr.GetOrdinal("PlotID")) Then _PlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))
						If Not dr.IsDBNull(dr.GetOrdinal("PlotKey")) Then _RegenPlotKey = dr.GetString(dr.GetOrdinal("PlotKey"))
						If Not dr.IsDBNull(dr.GetOrdinal("ProjectPeriodID")) Then _PeriodID = dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))
						If Not dr.IsDBNull(dr.GetOrdinal("PlotNumber")) Then _PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))
						If Not dr.IsDBNull(dr.GetOrdinal("Created")) Then _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))
						If Not dr.IsDBNull(dr.GetOrdinal("Updated")) Then _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))
						If Not dr.IsDBNull(dr.GetOrdinal("UpdUser")) Then _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))
					End Using
				End Using

				' Must follow the reader block, because it needs the _PeriodID just read.
				_PeriodYear = Period.GetPeriod(_Controller, _PeriodID).PeriodYear

				LoadLogElements(cn, regenID)
				LoadCalcElements(cn, regenID)
			End Using


			' Snapshots are taken after both loads, so later edits are compared against the stored
			' values.
			Me.MakeLogElementsSnapshot()
			Me.MakeCalcElementsSnapshot()
			_isDirty = False
			_isNew = False

		End Sub

		''' <summary>
		''' Uses only the first row. Each column becomes a key holding its value as text, and null
		''' or no row gives "-1". Example: columns A, B with row (5, NULL) gives {A:"5", B:"-1"}; an
		''' empty result gives both "-1". Dictionary.Add throws on a duplicate key, so this can run
		''' once per instance.
		''' </summary>
		Private Sub LoadLogElements(ByVal cn As OleDb.OleDbConnection, ByVal regenID As Guid)

			Dim fieldname As String = String.Empty
			Dim value As String = String.Empty
			Dim i As Integer = 0
			Using cm As OleDb.OleDbCommand = cn.CreateCommand
				cm.CommandType = CommandType.StoredProcedure
				cm.CommandText = "_prjVALSAVIK_GetRegenMeasurements"
				cm.Parameters.AddWithValue("RegenID", regenID)
				Using dr As OleDb.OleDbDataReader = cm.ExecuteReader

					dr.Read()
					'get some details from the first row first
					For i = 0 To dr.FieldCount - 1
						fieldname = dr.GetName(i)
						' When Read found no row, HasRows is False and GetValue is never reached.
						If dr.HasRows Then
							If Not dr.IsDBNull(i) Then
								value = dr.GetValue(i).ToString
							Else
								value = "-1"
							End If
						Else
							value = "-1"
						End If
						_RegenLogElements.Add(fieldname, value)
					Next

				End Using
			End Using

		End Sub

		''' <summary>
		''' Same pattern as LoadLogElements, writing to the calc dictionary from the calculations
		''' procedure.
		''' </summary>
		Private Sub LoadCalcElements(ByVal cn As OleDb.OleDbConnection, ByVal regenID As Guid)

			Dim fieldname As String = String.Empty
			Dim value As String = String.Empty
			Dim i As Integer = 0
			Using cm As OleDb.OleDbCommand = cn.CreateCommand
				cm.CommandType = CommandType.StoredProcedure
				cm.CommandText = "VALSAVIK_GetRegenCalculations"
				cm.Parameters.AddWithValue("RegenID", regenID)
				Using dr As OleDb.OleDbDataReader = cm.ExecuteReader

					dr.Read()
					'get some details from the first row first
					For i = 0 To dr.FieldCount - 1
						fieldname = dr.GetName(i)
						If dr.HasRows Then
							If Not dr.IsDBNull(i) Then
								value = dr.GetValue(i).ToString
							Else
								value = "-1"
							End If
						Else
							value = "-1"
						End If
						_RegenCalcElements.Add(fieldname, value)
					Next

				End Using
			End Using

		End Sub

		''' <summary>
		''' Creates the standard row and the custom row with key fields only, then UpdateRegen
		''' writes the log element values into them on the same connection. The update depends on
		''' those rows already existing. Calc elements are not written here, and only the log
		''' snapshot is refreshed.
		''' </summary>
		Private Sub Insert()

			Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
				cn.Open()

				Using cm As OleDb.OleDbCommand = cn.CreateCommand

					' CreatedDate is reset to the insert day, replacing the construction-day
					' value.
					_CreatedDate = Today
					cm.CommandText = "VALSAVIK_AddRegenMeasurement"
					InsertRegen(cm, MeasurementTableType.Standard)

					' The same command is reused; InsertRegen clears the parameters before each
					' call.
					cm.CommandText = "VALSAVIK_AddRegenCustomMeasurement"
					InsertRegen(cm, MeasurementTableType.Custom)

				End Using

				UpdateRegen(cn)

			End Using
			Me.MakeLogElementsSnapshot()

		End Sub

		''' <summary>
		''' The two parts are independent, and each refreshes its own snapshot. Because
		''' ChangeCalcElement sets _isDirty, a calc-only edit runs both: for example,
		''' ChangeCalcElement("X", "3") leads to UpdateRegen and then UpdateCalcRegen.
		''' </summary>
		Private Sub Update()

			If _isDirty OrElse LogElementsAreDirty() Then
				Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
					cn.Open()
					UpdateRegen(cn)
				End Using
				Me.MakeLogElementsSnapshot()
			End If

			If CalcElementsAreDirty() Then
				Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
					cn.Open()
					UpdateCalcRegen(cn)
				End Using
				Me.MakeCalcElementsSnapshot()
			End If

		End Sub

		''' <summary>
		''' OleDb binds parameters by position, not by name, so the order of these AddWithValue
		''' calls must match the procedure's parameter order. The custom table receives only the ID,
		''' and RetrievalID is always 0.
		''' </summary>
		Private Sub InsertRegen(ByVal cm As OleDb.OleDbCommand, ByVal table As MeasurementTableType)
			_UpdDate = Today
			_UpdUser = "appuser"
			Dim retrievalID As Integer = 0
			With cm
				.CommandType = CommandType.StoredProcedure
				.Parameters.Clear()

				Select Case table
					Case MeasurementTableType.Standard
						.Parameters.AddWithValue("RegenMeasurementID", _RegenID)
						.Parameters.AddWithValue("PlotID", _PlotID)
						.Parameters.AddWithValue("PlotKey", _RegenPlotKey)
						.Parameters.AddWithValue("PeriodID", _PeriodID)
						.Parameters.AddWithValue("PlotNumber", _PlotNumber)
						.Parameters.AddWithValue("CreatedDate", _CreatedDate)
						.Parameters.AddWithValue("UpdatedDate", _UpdDate)
						.Parameters.AddWithValue("UpdUser", _UpdUser)
						.Parameters.AddWithValue("RetrievalID", retrievalID)
					Case MeasurementTableType.Custom
						.Parameters.AddWithValue("RegenMeasurementID", _RegenID)
				End Select

				.ExecuteNonQuery()
			End With

		End Sub

		''' <summary>
		''' Parameters go in this order: fixed keys (PeriodID before PlotKey, unlike the insert),
		''' then log element values for the standard table, then for the custom table, then the
		''' stamps. With positional OleDb binding, reordering any of these shifts every later value.
		''' </summary>
		Private Sub UpdateRegen(ByVal cn As OleDb.OleDbConnection)

			Dim tableName As String = String.Empty
			Dim retrievalID As Integer = 0
			_UpdDate = Today
			_UpdUser = "appuser"
			Using cm As OleDb.OleDbCommand = cn.CreateCommand
				cm.CommandType = CommandType.StoredProcedure
				cm.CommandText = "_prjVALSAVIK_UpdateRegenMeasurement"
				With cm
					.Parameters.AddWithValue("RegenMeasurementID", _RegenID)
					.Parameters.AddWithValue("PlotID", _PlotID)
					.Parameters.AddWithValue("PeriodID", _PeriodID)
					.Parameters.AddWithValue("PlotKey", _RegenPlotKey)
					.Parameters.AddWithValue("PlotNumber", _PlotNumber)

					tableName = _Controller.TableInfo.RegenMeasurements
					' The same log dictionary supplies the values for both tables; only the table
					' name passed in differs.
					_Controller.TableInfo.AddParameters(_RegenLogElements, cm, tableName)
					tableName = _Controller.TableInfo.RegenCustomMeasurements
					_Controller.TableInfo.AddParameters(_RegenLogElements, cm, tableName)
					.Parameters.AddWithValue("CreatedDate", CreatedDate)
					.Parameters.AddWithValue("UpdatedDate", UpdatedDate)
					.Parameters.AddWithValue("UpdUser", LastUpdateUser)
					.Parameters.AddWithValue("RetrievalID", retrievalID)
					.ExecuteNonQuery()
				End With
			End Using

		End Sub

		''' <summary>
		''' Same positional layout as UpdateRegen, but with only the ID, the calc element values for
		''' the calculations table, and the stamps.
		''' </summary>
		Private Sub UpdateCalcRegen(ByVal cn As OleDb.OleDbConnection)

			Dim tableName As String = String.Empty
			Dim retrievalID As Integer = 0
			_UpdDate = Today
			_UpdUser = "appuser"

			Using cm As OleDb.OleDbCommand = cn.CreateCommand
				cm.CommandType = CommandType.StoredProcedure
				With cm
					tableName = _Controller.TableInfo.RegenCalculations
					.CommandText = "VALSAVIK_UpdateRegenCalculation"
					.Parameters.AddWithValue("RegenMeasurementID", _RegenID)
					_Controller.TableInfo.AddParameters(_RegenCalcElements, cm, tableName)
					.Parameters.AddWithValue("CreatedDate", CreatedDate)
					.Parameters.AddWithValue("UpdatedDate", UpdatedDate)
					.Parameters.AddWithValue("UpdUser", LastUpdateUser)
					.Parameters.AddWithValue("RetrievalID", retrievalID)
					.ExecuteNonQuery()
				End With
			End Using

		End Sub

		''' <summary>
		''' Three parameter-declaring text queries remove the standard, custom and calculation rows
		''' whose ID equals this item's key.
		''' </summary>
		Private Sub Delete()

			Dim cmdtextRegen As String = "PARAMETERS RegenID Guid; " &
										"DELETE MeasurementID " &
										"FROM RegenMeasurements " &
										"WHERE (((MeasurementID)=[RegenID]));"

			Dim cmdtextRegenCustom As String = "PARAMETERS RegenID Guid; " &
										"DELETE MeasurementID " &
										"FROM RegenCustomMeasurements " &
										"WHERE (((MeasurementID)=[RegenID]));"

			Dim cmdtextRegenCalc As String = "PARAMETERS RegenID Guid; " &
										"DELETE CalculationID " &
										"FROM RegenCalculations " &
										"WHERE (((CalculationID)=[RegenID]));"

			Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
				cn.Open()
				Using cm As OleDb.OleDbCommand = cn.CreateCommand
					cm.CommandType = CommandType.Text
					' Added once and reused, because each of the three queries declares the same
					' single parameter.
					cm.Parameters.AddWithValue("RegenID", _RegenID)

					cm.CommandText = cmdtextRegen
					cm.ExecuteNonQuery()

					cm.CommandText = cmdtextRegenCustom
					cm.ExecuteNonQuery()

					cm.CommandText = cmdtextRegenCalc
					cm.ExecuteNonQuery()

				End Using
			End Using

		End Sub

		''' <summary>
		''' Marks the item dirty, re-checks only the rules tied to this field, and then raises both
		''' events, so listeners already see the updated broken rules. Callers invoke it only when a
		''' value actually changes.
		''' </summary>
		Private Sub OnPropertyChanged(ByVal fieldname As String)

			_isDirty = True
			Me.ErrorCheckRules.CheckRules(fieldname)
			RaiseEvent DataChanged()
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(fieldname))

		End Sub

		''' <summary>
		''' Null becomes an empty string. The Item lookup throws KeyNotFoundException for a name
		''' that was not loaded, so only columns returned by the stored procedure can be set.
		''' Example: "-1" to "12" fires the change; "12" again does nothing.
		''' </summary>
		Public Sub ChangeElement(ByVal fieldname As String, ByVal value As String)

			If value Is Nothing Then
				value = String.Empty
			End If

			'If no change then just exit.  Otherwise issue changing event and rules.
			If Not _RegenLogElements.Item(fieldname).Equals(value) Then
				_RegenLogElements.Item(fieldname) = value

				Me.OnPropertyChanged(fieldname)
			End If

		End Sub

		''' <summary>
		''' Field names passed to the rules and events share one namespace with the log element
		''' names.
		''' </summary>
		Public Sub ChangeCalcElement(ByVal fieldname As String, ByVal value As String)

			If value Is Nothing Then
				value = String.Empty
			End If

			'If no change then just exit.  Otherwise issue changing event and rules.
			If Not _RegenCalcElements.Item(fieldname).Equals(value) Then
				_RegenCalcElements.Item(fieldname) = value

				Me.OnPropertyChanged(fieldname)
			End If

		End Sub

		''' <summary>
		''' Copies key and value pairs, so later writes to the live dictionary leave the copy
		''' unchanged.
		''' </summary>
		Private Sub MakeLogElementsSnapshot()

			_RegenLogElementsCopy.Clear()
			For Each key As String In _RegenLogElements.Keys
				Dim value As String = _RegenLogElements.Item(key)
				_RegenLogElementsCopy.Add(key, value)
			Next

		End Sub

		Private Sub MakeCalcElementsSnapshot()

			_RegenCalcElementsCopy.Clear()
			For Each key As String In _RegenCalcElements.Keys
				Dim value As String = _RegenCalcElements.Item(key)
				_RegenCalcElementsCopy.Add(key, value)
			Next

		End Sub

		''' <summary>
		''' Walks the snapshot's keys, so every snapshot key must exist in the live dictionary or
		''' Item throws. An empty snapshot, as on a new item before its first save, returns False.
		''' </summary>
		Private Function LogElementsAreDirty() As Boolean

			Dim dirty As Boolean = False

			'Assume not dirty. As soon as a difference is found return dirty status.
			For Each key As String In _RegenLogElementsCopy.Keys
				Dim value As String = _RegenLogElements.Item(key)
				dirty = Not (_RegenLogElementsCopy.Item(key).Equals(value))
				If dirty Then
					Return dirty
				End If
			Next

			Return dirty

		End Function

		''' <summary>
		''' Same comparison as LogElementsAreDirty, applied to the calc dictionary.
		''' </summary>
		Private Function CalcElementsAreDirty() As Boolean

			Dim dirty As Boolean = False

			'Assume not dirty. As soon as a difference is found return dirty status.
			For Each key As String In _RegenCalcElementsCopy.Keys
				Dim value As String = _RegenCalcElements.Item(key)
				dirty = Not (_RegenCalcElementsCopy.Item(key).Equals(value))
				If dirty Then
					Return dirty
				End If
			Next

			Return dirty

		End Function

		''' <summary>
		''' Returns -1 for any input; the collection argument is not read.
		''' </summary>
		Private Function NextTempID(ByVal col As Collection) As Integer

			'Used to create a temp record that has local scope.
			Return -1

		End Function

		Public Shared Function Exists(ByVal controller As LibraryController, ByVal aregen As Regen) As Boolean
			' Checks by the item's RegenKey, so the key must be set before calling.
			Return Exists(controller, aregen.RegenKey)
		End Function

		''' <summary>
		''' Opens its own connection and returns True when any row in the regen measurements table,
		''' named by TableInfo, has this ID. Only the table name is concatenated into the SQL; the
		''' ID is bound through the positional ? placeholder.
		''' </summary>
		Public Shared Function Exists(ByVal controller As LibraryController, ByVal aregenkey As Guid) As Boolean

			Dim existing As Boolean = False
			Dim tableName As String = controller.TableInfo.RegenMeasurements
			Using cn As New OleDb.OleDbConnection(controller.DatabaseConnectionString)
				cn.Open()
				Using cm As OleDb.OleDbCommand = cn.CreateCommand
					cm.CommandType = CommandType.Text
					cm.CommandText = "SELECT MeasurementID FROM " & tableName & " WHERE MeasurementID=?"
					cm.Parameters.AddWithValue("MeasurementID", aregenkey)
					'first, check to see if this item already exists in the database.
					Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
						existing = dr.HasRows
					End Using
				End Using 'cmd
			End Using 'cn

			Return existing

		End Function
#End Region

	End Class
End Namespace
