' Represents one generator file attached to an analysis project and saves it through OLE DB stored
' procedures. An instance is built either empty for a project or from the current row of a data
' reader. It carries IsNew and IsDirty flags, and Insert, Update and DeleteSelf check those flags
' before they touch the database. The FileName setter goes through OnPropertyChanged, which marks
' the object dirty, re-runs validation for that field and raises PropertyChanged, so a containing
' BindingList sees the edit. Validation rules are created lazily from the controller, so the
' controller must be set before any rule check.
Imports System.Data.OleDb
Imports Quarara.Business.Validation.Core

Namespace ProjectManagement

    Public Class AnalysisGenerator
        Implements ProjectManagement.IAnalysisGenerator
        Implements ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#Region "Common"

        ''' <summary>
        ''' Supplies the connection string and the validation service; every database call and rule
        ''' check here goes through it.
        ''' </summary>
        Private _Controller As LibraryController = Nothing

#End Region

#Region "Properties"

        Public ReadOnly Property ID As System.Guid Implements IAnalysisGenerator.ID
            Get
                Return _ID
            End Get
        End Property

        Public ReadOnly Property ProjectID As System.Guid Implements IAnalysisGenerator.ProjectID
            Get
                Return _ProjectID
            End Get
        End Property

        Public Property [FileName] As String Implements IAnalysisGenerator.FileName
            Get
                Return _FileName
            End Get
            Set(value As String)
                ' Null is stored as empty, so the ordinal, case-sensitive Equals below never runs
                ' on Nothing, and assigning an unchanged name raises no event.
                If value Is Nothing Then value = String.Empty
                If Not _FileName.Equals(value) Then
                    _FileName = value
                    OnPropertyChanged("FileName")
                End If
            End Set
        End Property
        ''' <summary>
        ''' A fresh generator gets its own ID when it is constructed; Fetch overwrites it with the
        ''' stored ID when loading.
        ''' </summary>
        Private _ID As System.Guid = Guid.NewGuid
        Private _ProjectID As System.Guid = Guid.Empty
        Private _FileName As String = String.Empty

#End Region

#Region "State"

        Public ReadOnly Property IsDeleted As Boolean Implements IAnalysisGenerator.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property
        Private _isDeleted As Boolean = False

        Public ReadOnly Property IsDirty As Boolean Implements IAnalysisGenerator.IsDirty
            Get
                Return _isDirty
            End Get
        End Property
        Private _isDirty As Boolean = False

        Public ReadOnly Property IsNew As Boolean Implements IAnalysisGenerator.IsNew
            Get
                Return _isNew
            End Get
        End Property
        Private _isNew As Boolean = True

#End Region

#Region "Validation"

        Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
            Get
                ' Built on first use, so a constructor must assign _Controller before it calls
                ' CheckRules.
                If _ErrorChecks Is Nothing Then
                    _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
                End If
                Return _ErrorChecks
            End Get
        End Property
        Private _ErrorChecks As IErrorCheckRules

        Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements IAnalysisGenerator.BrokenErrorChecks
            Get
                Return ErrorCheckRules.GetBrokenErrorCheckRules
            End Get
        End Property

        Private Sub AddErrorChecks()

        End Sub

#End Region

#Region "Construction/Destruction"

        Private Sub New()
        End Sub

        Private Sub New(controller As LibraryController, ByVal projectid As System.Guid)
            Me._Controller = controller
            _ProjectID = projectid
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub

        ''' <summary>
        ''' Fetch runs before the rule check so that validation sees the loaded values rather than
        ''' the defaults.
        ''' </summary>
        Private Sub New(controller As LibraryController, ByVal dr As IDataReader)
            Me._Controller = controller
            Fetch(dr)
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub

#End Region

#Region "Data Operations"
        Friend Shared Function NewAnalysisGenerator(controller As LibraryController, projectid As Guid) As AnalysisGenerator
            Return New AnalysisGenerator(controller, projectid)
        End Function

        Public Shared Function GetAnalysisGenerator(controller As LibraryController, ByVal dr As IDataReader) As AnalysisGenerator
            Return New AnalysisGenerator(controller, dr)
        End Function


        ''' <summary>
        ''' Reads columns by name from the reader's current row, and a NULL column leaves the
        ''' field's default in place. Afterwards the object is marked as saved and unchanged.
        ''' </summary>
        Private Sub Fetch(ByVal dr As IDataReader)
            With dr
                If Not .IsDBNull(.GetOrdinal("ID")) Then _ID = .GetGuid(.GetOrdinal("ID"))
                If Not .IsDBNull(.GetOrdinal("ProjectID")) Then _ProjectID = .GetGuid(.GetOrdinal("ProjectID"))
                If Not .IsDBNull(.GetOrdinal("FileName")) Then _FileName = .GetString(.GetOrdinal("FileName"))
            End With
            _isDirty = False
            _isNew = False
        End Sub

        Friend Sub Insert()
            ' Example: a generator added with an empty file name never changes FileName, so it
            ' stays clean, this returns without writing anything, and IsNew stays True.
            If Not IsDirty Then Exit Sub ' don't need to save this because it has not changed since newer or last save
            Using DbConn As New OleDbConnection(_Controller.DatabaseConnectionString)
                DbConn.Open()
                Using cm = DbConn.CreateCommand
                    cm.CommandText = "PRESUP_AddAnalysisProjectGenerator"
                    DoInsertUpdate(cm)
                End Using
            End Using
            _isDirty = False
            _isNew = False
        End Sub

        Friend Sub Update()
            If Not IsDirty Then Exit Sub ' don't need to save this because it has not changed since newer or last save
            Using DbConn As New OleDbConnection(_Controller.DatabaseConnectionString)
                DbConn.Open()
                Using cm = DbConn.CreateCommand
                    cm.CommandText = "PRESUP_UpdateAnalysisProjectGenerator"
                    DoInsertUpdate(cm)
                End Using
            End Using
            _isDirty = False
        End Sub

        ''' <summary>
        ''' OLE DB passes stored-procedure parameters by position, so the order of these three
        ''' AddWithValue calls must match the procedure's parameter list; the names are not used for
        ''' matching.
        ''' </summary>
        Private Sub DoInsertUpdate(ByVal cm As OleDbCommand)
            With cm
                .CommandType = CommandType.StoredProcedure
                .Parameters.AddWithValue("ID", _ID)
                .Parameters.AddWithValue("ProjectID", _ProjectID)
                .Parameters.AddWithValue("FileName", _FileName)
                .ExecuteNonQuery()
            End With
        End Sub

        Friend Sub DeleteSelf()
            ' A new generator has no stored row yet, so there is nothing to delete, and the flags
            ' are left unchanged.
            If IsNew Then Exit Sub
            Using DbConn As New OleDbConnection(_Controller.DatabaseConnectionString)
                DbConn.Open()
                Using cm = DbConn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "PRESUP_DeleteAnalysisProjectGenerator"
                    cm.Parameters.AddWithValue("ID", _ID)
                    cm.ExecuteNonQuery()
                End Using
            End Using

        End Sub

        ''' <summary>
        ''' Shared path for the setter: it marks the object dirty, re-checks only the named field's
        ''' rules, then notifies listeners.
        ''' </summary>
        Private Sub OnPropertyChanged(ByVal fieldname As String)
            _isDirty = True
            ErrorCheckRules.CheckRules(fieldname)
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(fieldname))
        End Sub

#End Region

    End Class

End Namespace
