' Represents one application column read from the database, with its table, data type and category
' IDs, its Active flag and a sorted list of code/label pairs. It is built through two shared
' factories. GetAppColumn opens its own connection and loads the column by ID. GetAppColumnByDr
' copies the current row of a caller's reader and reuses the caller's connection for the code
' list. Active is the only writable value: changing it marks the object dirty, and Update sends
' the ID and Active flag back over a caller's open connection. Validation rules come lazily from
' the controller's validation service, so each constructor that runs them assigns _Controller
' first.
Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik

Namespace ProjectManagement

    Public Class AppColumn
        Implements IAppColumn
        Implements ComponentModel.INotifyPropertyChanged

#Region "Public Events"
        Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler _
            Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region

#Region "Public Overrides Methods"
        ''' <summary>
        ''' Equality rests on AppColumnID alone, so two instances loaded separately for the same row
        ''' compare equal even if their Active flags differ; Nothing or any other type gives False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If TypeOf (obj) Is AppColumn Then
                Return CType(obj, AppColumn).AppColumnID.Equals(_AppColumnID)
            Else
                Return False
            End If
        End Function

#End Region

#Region "Public Properties"
        Public ReadOnly Property AppColumnID As Guid _
           Implements IAppColumn.AppColumnID
            Get
                Return _AppColumnID
            End Get
        End Property

        Public ReadOnly Property TableID As Integer _
            Implements IAppColumn.TableID
            Get
                Return _TableID
            End Get
        End Property

        Public ReadOnly Property TableName As String _
            Implements IAppColumn.TableName
            Get
                Return _TableName
            End Get
        End Property

        Public ReadOnly Property DataTypeID As Integer _
            Implements IAppColumn.DataTypeID
            Get
                Return _DataTypeID
            End Get
        End Property

        Public ReadOnly Property CategoryTypeID As Integer _
            Implements IAppColumn.CategoryTypeID
            Get
                Return _CategoryTypeID
            End Get
        End Property

        Public ReadOnly Property ColumnName As String _
            Implements IAppColumn.ColumnName
            Get
                Return _ColumnName
            End Get
        End Property

        Public ReadOnly Property Description As String _
            Implements IAppColumn.Description
            Get
                Return _Description
            End Get
        End Property

        Public Property Active As Boolean _
            Implements IAppColumn.Active
            Get
                Return _Active
            End Get
            Set(value As Boolean)
                _Active = value
                OnPropertyChanged("Active")
            End Set
        End Property

        ''' <summary>
        ''' Returns the object's own dictionary rather than a copy, so changes made by callers show
        ''' up here; keys are the codes, kept in order by the default string comparer.
        ''' </summary>
        Public ReadOnly Property CodeList As SortedDictionary(Of String, String) _
            Implements IAppColumn.CodeList
            Get
                Return _CodeList
            End Get
        End Property

        Public ReadOnly Property IsDeleted As Boolean _
            Implements IAppColumn.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property

        Public ReadOnly Property IsDirty As Boolean _
            Implements IAppColumn.IsDirty
            Get
                Return _isDirty
            End Get
        End Property

        Public ReadOnly Property IsNew As Boolean _
            Implements IAppColumn.IsNew
            Get
                Return _isNew
            End Get
        End Property
#End Region

#Region "Validation Rules"
        Private _ErrorChecks As IErrorCheckRules

        ''' <summary>
        ''' Created on first use from the controller's validation service and reused afterwards;
        ''' reading it while _Controller is Nothing raises a NullReferenceException.
        ''' </summary>
        Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
            Get
                If _ErrorChecks Is Nothing Then
                    _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
                End If
                Return _ErrorChecks
            End Get
        End Property

        Public ReadOnly Property BrokenErrorChecking As IBrokenErrorCheckRulesCollection _
            Implements IAppColumn.BrokenErrorChecking
            Get
                ' Each read asks the rule set afresh; nothing is cached in this property.
                Return ErrorCheckRules.GetBrokenErrorCheckRules()
            End Get
        End Property

        Private Sub AddErrorChecks()
            'Nothing yet
        End Sub
#End Region

#Region "Private Variables"
        Private _Controller As LibraryController = Nothing
        ''' <summary>
        ''' Each instance starts with a new random ID; loading replaces it only when the row's ID
        ''' column is not null.
        ''' </summary>
        Private _AppColumnID As Guid = Guid.NewGuid
        Private _TableID As Integer = 0
        Private _TableName As String = String.Empty
        Private _DataTypeID As Integer = 0
        Private _CategoryTypeID As Integer = 0
        Private _ColumnName As String = String.Empty
        Private _Description As String = String.Empty
        Private _Active As Boolean = False
        Private _CodeList As New SortedDictionary(Of String, String)
        Private _isDeleted As Boolean = False
        Private _isDirty As Boolean = False
        ''' <summary>
        ''' Only Fetch sets this and _isDirty to False; DrFetch leaves both as they are.
        ''' </summary>
        Private _isNew As Boolean = True
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Leaves _Controller Nothing and runs no rules.
        ''' </summary>
        Private Sub New()
            'Nothing yet.
            MyBase.New
        End Sub

        ''' <summary>
        ''' The controller must be stored before ErrorCheckRules is read, because the lazy getter
        ''' asks it for the validation service.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController)
            _Controller = controller
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub

        ''' <summary>
        ''' Loads before checking, so the rules run against the fetched values rather than the
        ''' defaults.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController,
                        ByVal appcolumnID As Guid)
            _Controller = controller
            Fetch(appcolumnID)
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub

        ''' <summary>
        ''' The caller must already have advanced dr to a row with Read, and cn must be open,
        ''' because the code list is queried on cn while dr is still open.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController,
                        ByVal dr As OleDbDataReader,
                        ByVal cn As OleDbConnection)
            _Controller = controller
            DrFetch(dr, cn)
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub

#End Region

#Region "Public Factory Methods"
        Public Shared Function GetAppColumn(ByVal controller As LibraryController,
                                            ByVal appcolumnID As Guid) As AppColumn
            ' Opens and closes its own connection for this one column.
            Return New AppColumn(controller, appcolumnID)
        End Function

        Public Shared Function GetAppColumnByDr(ByVal controller As LibraryController,
                                                ByVal dr As OleDbDataReader,
                                                ByVal cn As OleDbConnection) As AppColumn
            ' Used while a caller walks a result set; neither dr nor cn is closed or advanced
            ' here.
            Return New AppColumn(controller, dr, cn)
        End Function
#End Region

#Region "Database Methods"
        ''' <summary>
        ''' Each column is looked up by name, so a result set without one of these names makes
        ''' GetOrdinal throw; a null value keeps the field's default, for example Active stays False
        ''' and strings stay empty.
        ''' </summary>
        Private Sub DrFetch(ByVal dr As OleDbDataReader,
                        ByVal cn As OleDbConnection)
            If Not dr.IsDBNull(dr.GetOrdinal("ID")) Then _AppColumnID = dr.GetGuid(dr.GetOrdinal("ID"))
            If Not dr.IsDBNull(dr.GetOrdinal("TableID")) Then _TableID = dr.GetInt32(dr.GetOrdinal("TableID"))
            If Not dr.IsDBNull(dr.GetOrdinal("TableName")) Then _TableName = dr.GetString(dr.GetOrdinal("TableName"))
            If Not dr.IsDBNull(dr.GetOrdinal("DataTypeID")) Then _DataTypeID = dr.GetInt32(dr.GetOrdinal("DataTypeID"))
            If Not dr.IsDBNull(dr.GetOrdinal("CategoryTypeID")) Then _CategoryTypeID = dr.GetInt32(dr.GetOrdinal("CategoryTypeID"))
            If Not dr.IsDBNull(dr.GetOrdinal("ColumnName")) Then _ColumnName = dr.GetString(dr.GetOrdinal("ColumnName"))
            If Not dr.IsDBNull(dr.GetOrdinal("Description")) Then _Description = dr.GetString(dr.GetOrdinal("Description"))
            If Not dr.IsDBNull(dr.GetOrdinal("Active")) Then _Active = dr.GetBoolean(dr.GetOrdinal("Active"))

            ' Must follow the ID read above, because the code query filters on _AppColumnID.
            FetchCodeList(cn)
        End Sub

        ''' <summary>
        ''' Fills the code list of the column whose ID is loaded, on the caller's open connection.
        ''' </summary>
        Private Sub FetchCodeList(ByVal cn As OleDbConnection)
            Using cm As OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "GetAppColumnCodes"
                ' OleDb binds parameters by position, so the single value supplied is what counts,
                ' not the name ColumnID.
                cm.Parameters.AddWithValue("ColumnID", _AppColumnID)
                Using dr2 As OleDbDataReader = cm.ExecuteReader
                    Do While dr2.Read
                        ' Pairs with a null code or label are skipped; a duplicate code makes Add
                        ' throw ArgumentException, which stops the load and keeps the pairs read
                        ' so far.
                        If Not dr2.IsDBNull(dr2.GetOrdinal("Code")) AndAlso
                           Not dr2.IsDBNull(dr2.GetOrdinal("CodeLabel")) Then
                            _CodeList.Add(dr2.GetString(dr2.GetOrdinal("Code")), dr2.GetString(dr2.GetOrdinal("CodeLabel")))
                        End If
                    Loop
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Reads at most the first row. When none comes back, every field keeps its default,
        ''' including the generated ID, and the code list is then queried with that ID.
        ''' </summary>
        Private Sub Fetch(ByVal appcolumnID As Guid)
            Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                Using cm As OleDbCommand = cn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "APPCOLUMN_GetAppColumn"
                    cm.Parameters.AddWithValue("ID", appcolumnID)
                    Using dr As OleDbDataReader = cm.ExecuteReader
                        If dr.HasRows Then
                            dr.Read()
                            If Not dr.IsDBNull(dr.GetOrdinal("ID")) Then _AppColumnID = dr.GetGuid(dr.GetOrdinal("ID"))
                            If Not dr.IsDBNull(dr.GetOrdinal("TableID")) Then _TableID = dr.GetInt32(dr.GetOrdinal("TableID"))
                            If Not dr.IsDBNull(dr.GetOrdinal("TableName")) Then _TableName = dr.GetString(dr.GetOrdinal("TableName"))
                            If Not dr.IsDBNull(dr.GetOrdinal("DataTypeID")) Then _DataTypeID = dr.GetInt32(dr.GetOrdinal("DataTypeID"))
                            If Not dr.IsDBNull(dr.GetOrdinal("CategoryTypeID")) Then _CategoryTypeID = dr.GetInt32(dr.GetOrdinal("CategoryTypeID"))
                            If Not dr.IsDBNull(dr.GetOrdinal("ColumnName")) Then _ColumnName = dr.GetString(dr.GetOrdinal("ColumnName"))
                            If Not dr.IsDBNull(dr.GetOrdinal("Description")) Then _Description = dr.GetString(dr.GetOrdinal("Description"))
                            If Not dr.IsDBNull(dr.GetOrdinal("Active")) Then _Active = dr.GetBoolean(dr.GetOrdinal("Active"))
                        End If
                    End Using
                End Using
                ' Runs after the first reader is disposed but while the connection is still open,
                ' so one connection serves both queries.
                FetchCodeList(cn)
            End Using
            ' Set after the load so a freshly fetched column reports clean and not new.
            _isDirty = False
            _isNew = False
        End Sub

        Private Sub Insert()
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' The caller owns cn and must have it open; the dirty flag is cleared only when
        ''' ExecuteNonQuery returns without throwing.
        ''' </summary>
        Friend Sub Update(ByVal cn As OleDbConnection)
            Using cm As OleDbCommand = cn.CreateCommand
                cm.CommandText = "BO_UpdateAppColumns"
                DoInsertUpdate(cm)
                _isDirty = False
            End Using
        End Sub

        Private Sub DoInsertUpdate(ByVal cm As OleDbCommand)
            With cm
                .CommandType = CommandType.StoredProcedure
                ' With positional binding, ColumnID then Active must match the order of the
                ' procedure's parameters.
                .Parameters.AddWithValue("ColumnID", AppColumnID)
                .Parameters.AddWithValue("Active", Active)
                .ExecuteNonQuery()
            End With
        End Sub

        Private Sub Delete()
            Throw New NotImplementedException()
        End Sub
#End Region

#Region "Private methods"
        ''' <summary>
        ''' The dirty flag is set before the event fires, so handlers already see IsDirty True; no
        ''' rules are rechecked here, unlike Period.
        ''' </summary>
        Private Sub OnPropertyChanged(fieldname As String)
            _isDirty = True
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(fieldname))
        End Sub
#End Region

    End Class

End Namespace
