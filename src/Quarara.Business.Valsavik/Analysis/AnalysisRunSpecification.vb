' Represents one filter condition of an analysis run: a column, a comparison type and a value set,
' plus a measurement year and project period. It is built either new for a run or from a
' data-reader row, both times with a LibraryController that supplies column metadata, validation
' and the connection string. Property setters mark the object dirty, validate that property and
' raise PropertyChanged. Insert, Update and DeleteSelf then write through OleDb stored procedures.
' SetOriginals snapshots every field and Reset restores that snapshot, and Evaluate turns the
' condition into an ICompRules object that tests a plot.
Imports System.ComponentModel
Imports Quarara.Business.Valsavik.Inventory

Namespace Analysis
	Public Class AnalysisRunSpecification
		Implements INotifyPropertyChanged
		Implements IAnalysisRunSpecification

		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
		' reporting library controls
		Private _Controller As LibraryController = Nothing
		''' <summary>
		''' Assigning an equal value is ignored, so it neither marks the object dirty nor raises
		''' PropertyChanged; RunID, FieldNameID, ComparisonTypeID, ProjectPeriodID and ValueSet
		''' repeat this guard.
		''' </summary>
		Public Property MeasurementYear As Integer Implements IAnalysisRunSpecification.MeasurementYear
			Get
				Return SpecificationMeasurementYear
			End Get
			Set(ByVal value As Integer)
				If Not SpecificationMeasurementYear.Equals(value) Then
					SpecificationMeasurementYear = value
					OnPropertyChanged("MeasurementYear")
				End If
			End Set
		End Property
		Private SpecificationMeasurementYear As Integer = 0

		''' <summary>
		''' Column metadata created by both Friend constructors; FieldName resolves the column ID
		''' against it.
		''' </summary>
		Private AppCollection As ProjectManagement.IAppColumns = Nothing
		Public ReadOnly Property ACollection As ProjectManagement.IAppColumns Implements IAnalysisRunSpecification.ACollection
			Get
				Return AppCollection
			End Get
		End Property
		Private Column As ProjectManagement.IAppColumn = Nothing
		''' <summary>
		''' Unlike the other settable properties, this setter does not mark the object dirty,
		''' validate or raise PropertyChanged, and the value is neither loaded nor saved.
		''' </summary>
		Public Property ThisColumn As ProjectManagement.IAppColumn
			Get
				Return Column
			End Get
			Set(value As ProjectManagement.IAppColumn)
				Column = value
			End Set
		End Property

		''' <summary>
		''' An ID the collection does not contain gives the empty string, which Evaluate then passes
		''' on as the field name.
		''' </summary>
		Public ReadOnly Property FieldName As String Implements IAnalysisRunSpecification.FieldName
			Get
				If ACollection.ContainsKey(FieldNameID) Then
					Return ACollection.ItemByKey(FieldNameID).ColumnName
				Else
					Return String.Empty
				End If
			End Get
		End Property

		''' <summary>
		''' A fresh Guid for each instance; Fetch overwrites it with the stored SpecificationID, and
		''' it is the key used by DeleteSelf and by the list lookups.
		''' </summary>
		Private SpecificationID As Guid = Guid.NewGuid
		Public ReadOnly Property ID As Guid Implements IAnalysisRunSpecification.ID
			Get
				Return SpecificationID
			End Get
		End Property
		Private SpecificationRunID As Guid = Guid.Empty
		Public Property RunID As Guid Implements IAnalysisRunSpecification.RunID
			Get
				Return SpecificationRunID
			End Get
			Set(ByVal value As Guid)
				If Not SpecificationRunID.Equals(value) Then
					SpecificationRunID = value
					OnPropertyChanged("RunID")
				End If
			End Set
		End Property
		Private SpecificationFieldNameID As Guid = Guid.Empty
		Public Property FieldNameID As Guid Implements IAnalysisRunSpecification.FieldNameID
			Get
				Return SpecificationFieldNameID
			End Get
			Set(ByVal value As Guid)
				If Not SpecificationFieldNameID.Equals(value) Then
					SpecificationFieldNameID = value
					OnPropertyChanged("FieldNameID")
				End If
			End Set
		End Property
		Private SpecificationComparisonTypeID As ComparatorType = ComparatorType.EqualTo
		Public Property ComparisonTypeID As ComparatorType Implements IAnalysisRunSpecification.ComparisonTypeID
			Get
				Return SpecificationComparisonTypeID
			End Get
			Set(ByVal value As ComparatorType)
				If Not SpecificationComparisonTypeID.Equals(value) Then
					SpecificationComparisonTypeID = value
					OnPropertyChanged("ComparisonTypeID")
				End If
			End Set
		End Property
		Private SpecificationProjectPeriodID As Guid = Guid.Empty
		Public Property ProjectPeriodID As Guid Implements IAnalysisRunSpecification.ProjectPeriodID
			Get
				Return SpecificationProjectPeriodID
			End Get
			Set(ByVal value As Guid)
				If Not SpecificationProjectPeriodID.Equals(value) Then
					SpecificationProjectPeriodID = value
					OnPropertyChanged("ProjectPeriodID")
				End If
			End Set
		End Property
		Private SpecificationValueSet As String = String.Empty
		Public Property ValueSet As String Implements IAnalysisRunSpecification.ValueSet
			Get
				Return SpecificationValueSet
			End Get
			Set(ByVal value As String)
				' Nothing is normalized first, so assigning Nothing to an empty value set counts
				' as no change.
				If value Is Nothing Then value = String.Empty
				If Not SpecificationValueSet.Equals(value) Then
					SpecificationValueSet = value
					OnPropertyChanged("ValueSet")
				End If
			End Set
		End Property
		''' <summary>
		''' Today is taken when the object is constructed. Neither date nor _UpdUser is changed
		''' elsewhere except by Reset, so they reach the database as set here.
		''' </summary>
		Private _CreatedDate As Date = Today
		Public ReadOnly Property CreatedDate As Date Implements IAnalysisRunSpecification.CreatedDate
			Get
				Return _CreatedDate
			End Get
		End Property
		Private _UpdDate As Date = Today
		Public ReadOnly Property UpdatedDate As Date Implements IAnalysisRunSpecification.UpdatedDate
			Get
				Return _UpdDate
			End Get
		End Property
		Private _UpdUser As String = "N/A"
		Public ReadOnly Property LastUpdateUser As String Implements IAnalysisRunSpecification.LastUpdateUser
			Get
				Return _UpdUser
			End Get
		End Property
		Private _isDeleted As Boolean = False
		Public ReadOnly Property IsDeleted As Boolean Implements IAnalysisRunSpecification.IsDeleted
			Get
				Return _isDeleted
			End Get
		End Property
		Private _isDirty As Boolean = False
		Public ReadOnly Property IsDirty As Boolean Implements IAnalysisRunSpecification.IsDirty
			Get
				Return _isDirty
			End Get
		End Property
		Private _isNew As Boolean = True
		Public ReadOnly Property IsNew As Boolean Implements IAnalysisRunSpecification.IsNew
			Get
				Return _isNew
			End Get
		End Property

		''' <summary>
		''' Builds a new rules object on each call from the current comparison type, resolved column
		''' name and value set, then evaluates it against the plot for MeasurementYear.
		''' </summary>
		Public Function Evaluate(plot As IPlot) As Boolean Implements IAnalysisRunSpecification.Evaluate
			Dim rulesFactory As New CompRulesFactory
			Dim rules As ICompRules = rulesFactory.DefineCompRules(SpecificationComparisonTypeID, Me.FieldName, Me.ValueSet)

			Return rules.Evaluate(plot, MeasurementYear)
		End Function

		Private Sub New()

			SetOriginals()
		End Sub

		''' <summary>
		''' A specification added to a run starts new and clean, so Insert skips it until a setter
		''' changes something. The snapshot is taken before validation, so Reset returns to these
		''' starting values.
		''' </summary>
		Friend Sub New(ByVal controller As LibraryController, ByVal runID As Guid)
			_Controller = controller
			AppCollection = ProjectManagement.AppColumns.NewAppColumns(controller)
			SpecificationRunID = runID
			SetOriginals()

			AddErrorChecks()
			' ReSharper disable once UnusedVariable
			' this validates everything we've done so far
			Dim errcheck = ErrorCheckRules.CheckRules
		End Sub

		''' <summary>
		''' Fetch assigns fields directly instead of using the setters. Loading therefore raises no
		''' PropertyChanged, leaves the object clean and marks it not new, and SetOriginals records
		''' that loaded state for Reset.
		''' </summary>
		Friend Sub New(ByVal controller As LibraryController, ByVal dr As IDataReader)
			_Controller = controller
			AppCollection = ProjectManagement.AppColumns.NewAppColumns(controller)
			Fetch(dr)
			SetOriginals()

			AddErrorChecks()
			' ReSharper disable once UnusedVariable
			' this validates everything we've done so far
			Dim errcheck = ErrorCheckRules.CheckRules
		End Sub

		Private _ErrorChecks As Validation.Core.IErrorCheckRules = Nothing
		Private ReadOnly Property ErrorCheckRules As Validation.Core.IErrorCheckRules
			Get
				' Created on first use from the controller's validation service, so every path
				' that validates (the constructors, BrokenErrorChecks and the guarded setters)
				' needs _Controller to be set.
				If _ErrorChecks Is Nothing Then _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
				Return _ErrorChecks
			End Get
		End Property
		Public ReadOnly Property BrokenErrorChecks As Validation.Core.IBrokenErrorCheckRulesCollection Implements IAnalysisRunSpecification.BrokenErrorChecks
			Get
				Return ErrorCheckRules.GetBrokenErrorCheckRules()

			End Get
		End Property

		Private Sub AddErrorChecks()
			' you must add at least one error check in order for the ErrorCheckRules.CheckRules() line to validate something

		End Sub

		Private Sub Fetch(ByVal dr As IDataReader)
			With dr
				If Not .IsDBNull(.GetOrdinal("SpecificationID")) Then SpecificationID = .GetGuid(.GetOrdinal("SpecificationID"))
				If Not .IsDBNull(.GetOrdinal("RunID")) Then SpecificationRunID = .GetGuid(.GetOrdinal("RunID"))
				If Not .IsDBNull(.GetOrdinal("ProjectPeriodID")) Then SpecificationProjectPeriodID = .GetGuid(.GetOrdinal("ProjectPeriodID"))
				' The stored ColumnID becomes FieldNameID.
				If Not .IsDBNull(.GetOrdinal("ColumnID")) Then SpecificationFieldNameID = .GetGuid(.GetOrdinal("ColumnID"))
				If Not .IsDBNull(.GetOrdinal("ComparisonTypeID")) Then SpecificationComparisonTypeID = .GetInt32(.GetOrdinal("ComparisonTypeID"))
				If Not .IsDBNull(.GetOrdinal("ValueSet")) Then SpecificationValueSet = .GetString(.GetOrdinal("ValueSet"))
				' PeriodYear is read as a 16-bit integer and widened into MeasurementYear.
				If Not .IsDBNull(.GetOrdinal("PeriodYear")) Then SpecificationMeasurementYear = .GetInt16(.GetOrdinal("PeriodYear"))
			End With
			_isDirty = False
			_isNew = False

		End Sub

		''' <summary>
		''' A clean object, new or not, is skipped without touching the database. After writing, the
		''' object is marked saved and not new, so the next list Update calls Update rather than
		''' Insert.
		''' </summary>
		Friend Sub Insert()
			If Not Me.IsDirty Then Exit Sub
			Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
				cn.Open()
				Using cm As OleDb.OleDbCommand = cn.CreateCommand
					cm.CommandText = "PRESUP_AddAnalysisRunSpecification"
					DoInsertUpdate(cm)
				End Using
			End Using
			_isDirty = False
			_isNew = False

		End Sub

		''' <summary>
		''' Sends the same parameters as Insert but to the update procedure, and leaves IsNew
		''' unchanged.
		''' </summary>
		Friend Sub Update()
			If Not Me.IsDirty Then Exit Sub

			Dim RetrievalID As Integer = 0

			Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
				cn.Open()
				Using cm As OleDb.OleDbCommand = cn.CreateCommand
					cm.CommandText = "PRESUP_UpdateAnalysisRunSpecification"
					DoInsertUpdate(cm)
				End Using
			End Using
			_isDirty = False
		End Sub
		''' <summary>
		''' Shared by Insert and Update, so both procedures receive the same eleven parameters.
		''' OleDb binds parameters by position, not by name, so the order of these calls must match
		''' each procedure's parameter list.
		''' </summary>
		Private Sub DoInsertUpdate(ByVal cm As OleDb.OleDbCommand)
			Dim RetrievalID As Integer = 0
			Dim SpecNumber As Integer = 0
			With cm
				.CommandType = CommandType.StoredProcedure
				.Parameters.AddWithValue("SpecificationID", SpecificationID)
				.Parameters.AddWithValue("RunID", SpecificationRunID)
				.Parameters.AddWithValue("ProjectPeriodID", ProjectPeriodID)
				.Parameters.AddWithValue("ColumnID", SpecificationFieldNameID)
				.Parameters.AddWithValue("ComparisonTypeID", SpecificationComparisonTypeID)
				' SpecificationNumber and RetrievalID are sent from the local variables above,
				' which hold 0.
				.Parameters.AddWithValue("SpecificationNumber", SpecNumber)
				.Parameters.AddWithValue("ValueSet", SpecificationValueSet)
				.Parameters.AddWithValue("Created", _CreatedDate)
				.Parameters.AddWithValue("Updated", _UpdDate)
				.Parameters.AddWithValue("UpdUser", _UpdUser)
				.Parameters.AddWithValue("RetrievalID", RetrievalID)

				.ExecuteNonQuery()

			End With

		End Sub

		''' <summary>
		''' A specification still marked new has no row, so it is skipped. Otherwise the row is
		''' deleted by SpecificationID, and the dirty and new flags are left as they are.
		''' </summary>
		Friend Sub DeleteSelf()
			If Me.IsNew Then Exit Sub
			Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
				cn.Open()
				Using cm As OleDb.OleDbCommand = cn.CreateCommand
					cm.CommandType = CommandType.StoredProcedure
					cm.CommandText = "PRESUP_DeleteAnalysisRunSpecification"
					cm.Parameters.AddWithValue("SpecificationID", SpecificationID)
					cm.ExecuteNonQuery()
				End Using
			End Using
		End Sub
		''' <summary>
		''' The dirty flag is set before validation and notification, so PropertyChanged handlers
		''' already see IsDirty as True.
		''' </summary>
		Private Sub OnPropertyChanged(ByVal fieldname As String)
			_isDirty = True
			' ReSharper disable once UnusedVariable
			Dim errcheck = ErrorCheckRules.CheckRules(fieldname)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(fieldname))
		End Sub

		''' <summary>
		''' Restores every field from the last snapshot, including ID, IsDirty and IsNew, without
		''' raising PropertyChanged or revalidating.
		''' </summary>
		Public Sub Reset() Implements IAnalysisRunSpecification.Reset

			SpecificationMeasurementYear = SpecificationMeasurementYear_orig
			AppCollection = AppCollection_orig
			Column = Column_orig
			SpecificationID = SpecificationID_orig
			SpecificationRunID = SpecificationRunID_orig
			SpecificationFieldNameID = SpecificationFieldNameID_orig
			SpecificationComparisonTypeID = SpecificationComparisonTypeID_orig
			SpecificationProjectPeriodID = SpecificationProjectPeriodID_orig
			SpecificationValueSet = SpecificationValueSet_orig
			_CreatedDate = _CreatedDate_orig
			_UpdDate = _UpdDate_orig
			_UpdUser = _UpdUser_orig
			_isDeleted = _isDeleted_orig
			_isDirty = _isDirty_orig
			_isNew = _isNew_orig

		End Sub
	'Originals start
		Private SpecificationMeasurementYear_orig As Integer = SpecificationMeasurementYear
		''' <summary>
		''' The _orig initializers run before any constructor body, so they first hold the field
		''' defaults until a constructor calls SetOriginals.
		''' </summary>
		Private AppCollection_orig As ProjectManagement.IAppColumns = AppCollection
		Private Column_orig As ProjectManagement.IAppColumn = Column
		Private SpecificationID_orig As Guid = SpecificationID
		Private SpecificationRunID_orig As Guid = SpecificationRunID
		Private SpecificationFieldNameID_orig As Guid = SpecificationFieldNameID
		Private SpecificationComparisonTypeID_orig As ComparatorType = SpecificationComparisonTypeID
		Private SpecificationProjectPeriodID_orig As Guid = SpecificationProjectPeriodID
		Private SpecificationValueSet_orig As String = SpecificationValueSet
		Private _CreatedDate_orig As Date = _CreatedDate
		Private _UpdDate_orig As Date = _UpdDate
		Private _UpdUser_orig As String = _UpdUser
		Private _isDeleted_orig As Boolean = _isDeleted
		Private _isDirty_orig As Boolean = _isDirty
		Private _isNew_orig As Boolean = _isNew
	'Originals end
		Public Sub SetOriginals() Implements IAnalysisRunSpecification.SetOriginals
			SpecificationMeasurementYear_orig = SpecificationMeasurementYear
			AppCollection_orig = AppCollection
			Column_orig = Column
			SpecificationID_orig = SpecificationID
			SpecificationRunID_orig = SpecificationRunID
			SpecificationFieldNameID_orig = SpecificationFieldNameID
			SpecificationComparisonTypeID_orig = SpecificationComparisonTypeID
			SpecificationProjectPeriodID_orig = SpecificationProjectPeriodID
			SpecificationValueSet_orig = SpecificationValueSet
			_CreatedDate_orig = _CreatedDate
			_UpdDate_orig = _UpdDate
			_UpdUser_orig = _UpdUser
			_isDeleted_orig = _isDeleted
			_isDirty_orig = _isDirty
			_isNew_orig = _isNew

		End Sub
	End Class
End Namespace
