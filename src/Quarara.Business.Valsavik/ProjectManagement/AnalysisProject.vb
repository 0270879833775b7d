' Loads, edits and saves one analysis project record and its generator list through OLE DB stored
' procedures. NewAnalysisProject checks whether the project ID is stored, then either loads the
' project or builds an empty new object. Fetch reads the project row and then loads the generators
' for that project. Setters and any change in the generator list go through OnPropertyChanged,
' which sets IsDirty. Remove only flags the object; Save then picks Delete, Insert or Update from
' the IsNew, IsDeleted and IsDirty flags, and each of those also writes the generator list through
' its Update.
Imports System.Data.OleDb
Imports Quarara.Business.Validation.Core

Namespace ProjectManagement

    Public Class AnalysisProject
        Implements ProjectManagement.IAnalysisProject
        Implements ComponentModel.INotifyPropertyChanged

#Region "Common"

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Supplies the connection string and the validation service for every query and rule check
        ''' in this class.
        ''' </summary>
        Private _Controller As LibraryController = Nothing

#End Region

#Region "Properties"

        Public ReadOnly Property ProjectID As System.Guid Implements IAnalysisProject.ProjectID
            Get
                Return _ProjectID
            End Get
        End Property
        ''' <summary>
        ''' Set only from the stored row by Fetch; it has no setter and is not among the saved
        ''' parameters.
        ''' </summary>
        Public ReadOnly Property Description As String Implements IAnalysisProject.Description
            Get
                Return _Description
            End Get
        End Property
        ''' <summary>
        ''' An Int32 needs no null handling, and Equals skips the event when the same size is
        ''' assigned.
        ''' </summary>
        Public Property TUNFileSize As Int32 Implements IAnalysisProject.TUNFileSize
            Get
                Return _TUNFileSize
            End Get
            Set(value As Int32)
                If Not _TUNFileSize.Equals(value) Then
                    _TUNFileSize = value
                    OnPropertyChanged("TUNFileSize")
                End If
            End Set
        End Property
        Public Property TUNFileName As String Implements IAnalysisProject.TUNFileName
            Get
                Return _TUNFileName
            End Get
            Set(value As String)
                ' Null becomes empty, so the ordinal Equals never sees Nothing, and clearing a
                ' value that is already empty raises no change.
                If value Is Nothing Then value = String.Empty
                If Not _TUNFileName.Equals(value) Then
                    _TUNFileName = value
                    OnPropertyChanged("TUNFileName")
                End If
            End Set
        End Property

        Public Property REFFileName As String Implements IAnalysisProject.REFFileName
            Get
                Return _REFFileName
            End Get
            Set(value As String)
                If value Is Nothing Then value = String.Empty
                If Not _REFFileName.Equals(value) Then
                    _REFFileName = value
                    OnPropertyChanged("REFFileName")
                End If
            End Set
        End Property

        Public Property CFIDataPath As String Implements IAnalysisProject.CFIDataPath
            Get
                Return _CFIDataPath
            End Get
            Set(value As String)
                If value Is Nothing Then value = String.Empty
                If Not _CFIDataPath.Equals(value) Then
                    _CFIDataPath = value
                    OnPropertyChanged("CFIDataPath")
                End If
            End Set
        End Property

        Public Property ProjectPath As String Implements IAnalysisProject.ProjectPath
            Get
                Return _ProjectPath
            End Get
            Set(value As String)
                If value Is Nothing Then value = String.Empty
                If Not _ProjectPath.Equals(value) Then
                    _ProjectPath = value
                    OnPropertyChanged("ProjectPath")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Returns the same list instance held in _AnalysisGenerators. Callers add and remove
        ''' generators through it, and those changes mark this project dirty.
        ''' </summary>
        Public ReadOnly Property Generators As IAnalysisGenerators Implements IAnalysisProject.Generators
            Get
                Return _AnalysisGenerators
            End Get
        End Property

        Public ReadOnly Property CreatedDate As DateTime Implements IAnalysisProject.CreatedDate
            Get
                Return _CreatedDate
            End Get
        End Property

        Public ReadOnly Property UpdatedDate As DateTime Implements IAnalysisProject.UpdatedDate
            Get
                Return _UpdDate
            End Get
        End Property

        Public ReadOnly Property LastUpdateUser As String Implements IAnalysisProject.LastUpdateUser
            Get
                Return _UpdUser
            End Get
        End Property

        Private _ProjectID As System.Guid = Guid.Empty
        Private _Description As String = String.Empty
        Private _TUNFileSize As Int32 = 0
        Private _TUNFileName As String = String.Empty
        Private _REFFileName As String = String.Empty
        Private _CFIDataPath As String = String.Empty
        Private _ProjectPath As String = String.Empty
        ''' <summary>
        ''' WithEvents ties ListChanged to OnAnalysisGeneratorsChanged, and each assignment of a new
        ''' list moves the subscription to that list.
        ''' </summary>
        Private WithEvents _AnalysisGenerators As AnalysisGenerators = Nothing
        ''' <summary>
        ''' Today gives the local date with no time part; Insert and DoInsertUpdate restamp these
        ''' dates when saving.
        ''' </summary>
        Private _CreatedDate As DateTime = Today
        Private _UpdDate As DateTime = Today
        ''' <summary>
        ''' Kept until a row is loaded or a save overwrites it with a fixed user name.
        ''' </summary>
        Private _UpdUser As String = "N/A"
        Private _RetrievalID As Int32 = 0

#End Region

#Region "Validation"
        Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
            Get
                ' Built on first use, so _Controller must already be assigned when a constructor
                ' calls CheckRules.
                If _ErrorChecks Is Nothing Then
                    _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
                End If
                Return _ErrorChecks
            End Get
        End Property
        Private _ErrorChecks As IErrorCheckRules

        Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements IAnalysisProject.BrokenErrorChecks
            Get
                Return ErrorCheckRules.GetBrokenErrorCheckRules
            End Get
        End Property

        Private Sub AddErrorChecks()

        End Sub

#End Region

#Region "State Properties"
        Public ReadOnly Property IsDeleted As Boolean Implements IAnalysisProject.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property

        Public ReadOnly Property IsDirty As Boolean Implements IAnalysisProject.IsDirty
            Get
                Return _isDirty
            End Get
        End Property
        Private _isDirty As Boolean = False

        Public ReadOnly Property IsNew As Boolean Implements IAnalysisProject.IsNew
            Get
                Return _isNew
            End Get
        End Property

        Private _isNew As Boolean = True
        Private _isDeleted As Boolean = False


#End Region

#Region "Construction/Destruction"

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Used for projects with no stored row. It starts with an empty generator list and runs
        ''' the rules while ProjectID is still Guid.Empty; NewAnalysisProject sets the ID
        ''' afterwards.
        ''' </summary>
        Private Sub New(controller As LibraryController)
            Me._Controller = controller
            _AnalysisGenerators = AnalysisGenerators.NewAnalysisGenerators(_Controller)
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub

        ''' <summary>
        ''' Fetch runs before the rule check so that the rules see the loaded values.
        ''' </summary>
        Private Sub New(controller As LibraryController, ByVal projectID As Guid)
            Me._Controller = controller
            Fetch(projectID)
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub

#End Region

#Region "Data Operations"

#Region "Fetch"

        ''' <summary>
        ''' Costs one existence query plus, for a stored project, a full load. Either way the
        ''' returned object carries projectID; for a new one IsNew stays True, so the first Save
        ''' inserts it.
        ''' </summary>
        Public Shared Function NewAnalysisProject(controller As LibraryController, projectID As Guid) As AnalysisProject
            Dim proj As AnalysisProject = Nothing
            If Not ProjectExists(controller, projectID) Then
                proj = New AnalysisProject(controller)
                proj.SetProjectID(projectID)
            Else
                proj = GetAnalysisProject(controller, projectID)
            End If
            Return proj
        End Function
        ''' <summary>
        ''' Sets the ID directly, bypassing OnPropertyChanged, so the new object is not marked
        ''' dirty; Insert runs for new objects whether they are dirty or not.
        ''' </summary>
        Private Sub SetProjectID(projectID As Guid)
            _ProjectID = projectID
        End Sub
        Public Shared Function GetAnalysisProject(controller As LibraryController, projectID As Guid) As AnalysisProject
            Return New AnalysisProject(controller, projectID)
        End Function

        Public Sub Save() Implements IAnalysisProject.Save
            ' Worked cases: deleted and stored runs Delete; new and not deleted runs Insert even
            ' when clean; stored and dirty runs Update; new and deleted, or stored and clean,
            ' writes nothing.
            If IsDeleted AndAlso Not IsNew Then
                Delete()
            ElseIf IsNew AndAlso Not IsDeleted Then
                Insert()
            ElseIf Not IsNew AndAlso IsDirty Then
                Update()
            End If
            ' The flags are cleared after every branch, including those that write nothing, so a
            ' project removed before it was ever saved ends as not new and not dirty. _isDeleted
            ' is not reset here.
            _isDirty = False
            _isNew = False
        End Sub

        ''' <summary>
        ''' Only sets the flag; nothing is deleted until Save runs.
        ''' </summary>
        Public Sub Remove() Implements IAnalysisProject.Remove
            _isDeleted = True
        End Sub

        ''' <summary>
        ''' Reloads from the database, which drops unsaved edits and replaces the generator list.
        ''' The empty property name tells bound listeners that every property changed. Because it
        ''' goes through OnPropertyChanged, the project ends up dirty, so a following Save on a
        ''' stored project runs Update.
        ''' </summary>
        Public Sub Reset() Implements IAnalysisProject.Reset
            Fetch(ProjectID)
            OnPropertyChanged(String.Empty)
        End Sub

        ''' <summary>
        ''' Assigns fields directly rather than through the setters, so loading raises no change
        ''' events.
        ''' </summary>
        Private Sub Fetch(projectID As Guid)
            Using DbConn As New OleDbConnection(_Controller.DatabaseConnectionString)
                DbConn.Open()
                Using cm = DbConn.CreateCommand

                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "PRESUP_GetAnalysisProject"
                    cm.Parameters.AddWithValue("ProjectID", projectID)
                    Using dr = cm.ExecuteReader()
                        With dr
                            If Not .Read() Then
                                ' No stored row: the object stays a new, unsaved project with this ID.
                                _ProjectID = projectID
                                If _AnalysisGenerators Is Nothing Then _AnalysisGenerators = AnalysisGenerators.NewAnalysisGenerators(_Controller)
                                Return
                            End If
                            ' Column names differ from property names here (TUNSize,
                            ' CFIDataPathName, ProjectPathName). A NULL column keeps the field's
                            ' current value, which during Reset is the previous value rather than
                            ' the default.
                            If Not .IsDBNull(.GetOrdinal("ProjectID")) Then _ProjectID = .GetGuid(.GetOrdinal("ProjectID"))
                            If Not .IsDBNull(.GetOrdinal("Description")) Then _Description = .GetString(.GetOrdinal("Description"))
                            If Not .IsDBNull(.GetOrdinal("TUNSize")) Then _TUNFileSize = .GetInt32(.GetOrdinal("TUNSize"))
                            If Not .IsDBNull(.GetOrdinal("TUNFileName")) Then _TUNFileName = .GetString(.GetOrdinal("TUNFileName"))
                            If Not .IsDBNull(.GetOrdinal("REFFileName")) Then _REFFileName = .GetString(.GetOrdinal("REFFileName"))
                            If Not .IsDBNull(.GetOrdinal("CFIDataPathName")) Then _CFIDataPath = .GetString(.GetOrdinal("CFIDataPathName"))
                            If Not .IsDBNull(.GetOrdinal("ProjectPathName")) Then _ProjectPath = .GetString(.GetOrdinal("ProjectPathName"))
                            If Not .IsDBNull(.GetOrdinal("Created")) Then _CreatedDate = .GetDateTime(.GetOrdinal("Created"))
                            If Not .IsDBNull(.GetOrdinal("Updated")) Then _UpdDate = .GetDateTime(.GetOrdinal("Updated"))
                            If Not .IsDBNull(.GetOrdinal("UpdUser")) Then _UpdUser = .GetString(.GetOrdinal("UpdUser"))
                            If Not .IsDBNull(.GetOrdinal("RetrievalID")) Then _RetrievalID = .GetInt32(.GetOrdinal("RetrievalID"))
                        End With
                    End Using
                End Using
            End Using
            ' Runs after the project connection has closed, because the generator list opens its
            ' own connection. The list is filled before it is assigned here, so loading its rows
            ' raises no ListChanged on this project. The new list replaces any previous one.
            _AnalysisGenerators = AnalysisGenerators.GetAnalysisGenerators(_Controller, _ProjectID)
            _isDirty = False
            _isNew = False
        End Sub

#End Region

#Region "Save"
        Private Sub Insert()
            Using DbConn As New OleDbConnection(_Controller.DatabaseConnectionString)
                DbConn.Open()
                Using cm = DbConn.CreateCommand
                    ' The creation date is stamped only on insert; Update sends the loaded value
                    ' back unchanged.
                    _CreatedDate = Today
                    cm.CommandText = "PRESUP_AddAnalysisProject"
                    DoInsertUpdate(cm)
                End Using
            End Using
            ' Generators are written after the project row, once the project connection has
            ' closed.
            _AnalysisGenerators.Update()
        End Sub

        Private Sub Update()
            Using DbConn As New OleDbConnection(_Controller.DatabaseConnectionString)
                DbConn.Open()
                Using cm = DbConn.CreateCommand
                    cm.CommandText = "PRESUP_UpdateAnalysisProject"
                    DoInsertUpdate(cm)
                End Using
            End Using
            _AnalysisGenerators.Update()
        End Sub

        ''' <summary>
        ''' Every save restamps the update date and user on the object before sending them. OLE DB
        ''' passes these parameters by position, so the order of the AddWithValue calls must match
        ''' the procedure's parameter order.
        ''' </summary>
        Private Sub DoInsertUpdate(ByVal cm As OleDbCommand)
            _UpdDate = Today
            _UpdUser = "appuser"
            Dim RetrievalID As Integer = 0
            With cm
                .CommandType = CommandType.StoredProcedure
                .Parameters.AddWithValue("ProjectID", _ProjectID)
                .Parameters.AddWithValue("TUNSize", _TUNFileSize)
                .Parameters.AddWithValue("TUNFileName", _TUNFileName)
                .Parameters.AddWithValue("REFFileName", _REFFileName)
                .Parameters.AddWithValue("CFIDataPathName", _CFIDataPath)
                .Parameters.AddWithValue("ProjectPathName", _ProjectPath)
                .Parameters.AddWithValue("CreatedDate", _CreatedDate)
                .Parameters.AddWithValue("UpdatedDate", _UpdDate)
                .Parameters.AddWithValue("UpdUser", _UpdUser)
                .Parameters.AddWithValue("RetrievalID", RetrievalID)
                .ExecuteNonQuery()
            End With
        End Sub
#End Region

#Region "Delete"

        Private Sub Delete()
            ' Removed generators are deleted, and remaining changed ones are written, before the
            ' project row itself is deleted.
            _AnalysisGenerators.Update()
            Using DbConn As New OleDbConnection(_Controller.DatabaseConnectionString)
                DbConn.Open()
                Using cm = DbConn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "PRESUP_DeleteAnalysisProject"
                    cm.Parameters.AddWithValue("ProjectID", _ProjectID)
                    cm.ExecuteNonQuery()
                End Using
            End Using

        End Sub

#End Region

#End Region

#Region "Event Handlers"

        ''' <summary>
        ''' Shared path for every setter and for list changes: it marks the project dirty, re-checks
        ''' the named field's rules, then notifies listeners.
        ''' </summary>
        Private Sub OnPropertyChanged(ByVal fieldname As String)
            _isDirty = True
            ErrorCheckRules.CheckRules(fieldname)
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(fieldname))
        End Sub

        ''' <summary>
        ''' BindingList raises ListChanged for adds and removes, and, because AnalysisGenerator
        ''' implements INotifyPropertyChanged, for property edits of its items. Each of these marks
        ''' the project dirty under the name Generators.
        ''' </summary>
        Private Sub OnAnalysisGeneratorsChanged(sender As Object, e As ComponentModel.ListChangedEventArgs) Handles _AnalysisGenerators.ListChanged
            OnPropertyChanged("Generators")
        End Sub

#End Region

#Region "Custom Validation"
        ''' <summary>
        ''' Opens its own connection, so it can be called before any project object exists. The
        ''' procedure's scalar result is converted to an integer, and any value above zero counts as
        ''' found.
        ''' </summary>
        Public Shared Function ProjectExists(controller As LibraryController, projectID As Guid) As Boolean
            Dim found As Boolean = False
            Using DbConn As New OleDbConnection(controller.DatabaseConnectionString)
                DbConn.Open()
                Using cm = DbConn.CreateCommand

                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "PRESUP_AnalysisProjectExists"
                    cm.Parameters.AddWithValue("ProjectID", projectID)
                    found = CInt(cm.ExecuteScalar) > 0
                End Using
            End Using
            Return found
        End Function

#End Region

    End Class

End Namespace
