' Represents one agency record as an editable object that tracks whether it is new, changed or
' marked for removal, and writes itself to an OleDb database. Instances come only from the shared
' NewAgency and GetAgency factories, which store the LibraryController first. The connection
' string, every query text and the validation rules are then obtained from that controller.
' Property setters mark the object dirty, re-run validation for the changed field and raise
' PropertyChanged. Save reads the flags, chooses a delete, insert or update, and then clears the
' new and dirty flags.
Imports System.ComponentModel
Imports Quarara.Business.Core
Imports Quarara.Business.Validation
Imports Quarara.Business.Validation.Core


Namespace ProjectManagement
    Public Class Agency
        Implements INotifyPropertyChanged, IAgency

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Properties"

        ''' <summary>
        ''' Set by each public construction path before any other member runs; the lazy rule getter
        ''' and every database method dereference it.
        ''' </summary>
        Private AgencyController As LibraryController = Nothing

        Private _AgencyID As Guid = Guid.Empty
        Private _RegionID As Guid = Guid.Empty
        Private _AgencyCode As String = String.Empty
        Private _AgencyName As String = String.Empty

        ''' <summary>
        ''' Set when the object is built and reassigned only by Fetch, so an inserted agency records
        ''' the day it was constructed as its creation date.
        ''' </summary>
        Private _CreatedDate As Date = Today
        Private _UpdDate As Date = Today
        ''' <summary>
        ''' This value is shown until a Fetch or a save replaces it.
        ''' </summary>
        Private _UpdUser As String = "N/A"
        Private _RetrievalID As Integer

        Private _isDeleted As Boolean = False
        Private _isDirty As Boolean = False
        Private _isNew As Boolean = False

#End Region

#Region "Interface Properties"

        Public ReadOnly Property AgencyID As Guid Implements IAgency.AgencyID
            Get
                Return _AgencyID
            End Get
        End Property

        Public Property RegionID As Guid Implements IAgency.RegionID
            Get
                Return _RegionID
            End Get
            Set(value As Guid)
                _RegionID = value
                OnPropertyChanged("RegionID")
            End Set
        End Property

        Public Property AgencyCode As String Implements IAgency.AgencyCode
            Get
                Return _AgencyCode
            End Get
            Set(value As String)
                _AgencyCode = value
                OnPropertyChanged("AgencyCode")
            End Set
        End Property

        Public Property AgencyName As String Implements IAgency.AgencyName
            Get
                Return _AgencyName
            End Get
            Set(value As String)
                _AgencyName = value
                OnPropertyChanged("AgencyName")
            End Set
        End Property

        Public ReadOnly Property CreatedDate As Date Implements IAgency.CreatedDate
            Get
                Return _CreatedDate
            End Get
        End Property

        Public ReadOnly Property UpdatedDate As Date Implements IAgency.UpdatedDate
            Get
                Return _UpdDate
            End Get
        End Property

        Public ReadOnly Property LastUpdateUser As String Implements IAgency.LastUpdateUser
            Get
                Return _UpdUser
            End Get
        End Property

        Public ReadOnly Property RetrievalID As Integer
            Get
                Return _RetrievalID
            End Get
        End Property

        Public ReadOnly Property IsDeleted As Boolean Implements IAgency.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property

        Public ReadOnly Property IsDirty As Boolean Implements IAgency.IsDirty
            Get
                Return _isDirty
            End Get
        End Property

        Public ReadOnly Property IsNew As Boolean Implements IAgency.IsNew
            Get
                Return _isNew
            End Get
        End Property

#End Region

#Region "Validation"

        ''' <summary>
        ''' Created on first use through ErrorCheckRules and then reused for the life of the object.
        ''' </summary>
        Private _ErrorChecks As IErrorCheckRules

        Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
            Get
                If _ErrorChecks Is Nothing Then
                    ' Hands this object to the validation service so the rules can inspect its
                    ' property values. AgencyController must already be set, which is why both
                    ' constructors assign it before calling CheckRules.
                    _ErrorChecks = AgencyController.ValidationService.NewErrorCheckRules(Me)
                End If
                Return _ErrorChecks
            End Get
        End Property

        Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements IAgency.BrokenErrorChecks
            Get
                ' Delegates to the rule set on every read instead of caching a collection.
                Return ErrorCheckRules.GetBrokenErrorCheckRules
            End Get
        End Property

        Private Sub AddErrorChecks()
        End Sub

#End Region

#Region "Constructors & Factory Methods"

        Private Sub New()
            ' Forces all constructors to be controller.
        End Sub

        Private Sub New(controller As LibraryController)
            AgencyController = controller
            ' A fresh Guid gives the new agency its identity before it is ever stored; Insert
            ' binds this value as AgencyID.
            _AgencyID = Guid.NewGuid()
            _isNew = True

            AddErrorChecks()

            ' Runs every rule once up front, so BrokenErrorChecks is populated even before any
            ' property is set.
            ErrorCheckRules.CheckRules()
            ' Controls who can create (new) or get (fetch)
        End Sub

        Private Sub New(controller As LibraryController, agenID As Guid)
            AgencyController = controller

            ' Fields are assigned directly rather than through the setters, so loading leaves
            ' IsDirty False and raises no PropertyChanged. If no row matches, every field keeps
            ' its default: AgencyID stays Guid.Empty and IsNew stays False.
            Fetch(agenID)

            AddErrorChecks()

            ErrorCheckRules.CheckRules()
        End Sub

        ''' <summary>
        ''' Creates a new Agency
        ''' </summary>
        ''' <param name="controller"></param>
        ''' <returns></returns>
        Public Shared Function NewAgency(controller As LibraryController) As Agency
            Return New Agency(controller)
        End Function

        ''' <summary>
        ''' Gets an Agency
        ''' </summary>
        ''' <param name="controller"></param>
        ''' <param name="agenID"></param>
        ''' <returns></returns>
        Public Shared Function GetAgency(controller As LibraryController, agenID As Guid) As Agency
            Return New Agency(controller, agenID)
        End Function

#End Region

#Region "Calls"

        Public Sub Save() Implements IAgency.Save
            ' The flags decide the command: deleted and already stored gives Delete, new and not
            ' deleted gives Insert, and stored and dirty gives Update. A new agency that was
            ' removed, or a stored one that is clean, reaches no branch and touches no database.
            If IsDeleted AndAlso Not IsNew Then
                Delete()

            ElseIf IsNew AndAlso Not IsDeleted Then
                Insert()

            ElseIf Not IsNew AndAlso IsDirty Then
                Update()

            End If

            ' Reached only if the chosen command did not throw; an exception leaves IsNew and
            ' IsDirty unchanged, so a later Save tries again. IsDeleted is not reset here.
            _isDirty = False
            _isNew = False

        End Sub

        Public Sub Remove() Implements IAgency.Remove
            ' Only sets the flag; the database does not change until Save runs.
            _isDeleted = True
        End Sub

#End Region

#Region "Commands"

        Private Sub Fetch(agenID As Guid)
            Using cn As New OleDb.OleDbConnection(AgencyController.DatabaseConnectionString)
                cn.Open()
                Using cm As OleDb.OleDbCommand = cn.CreateCommand

                    cm.CommandType = CommandType.Text
                    ' The factory is given this object, and the RetrieveText of whatever it
                    ' returns becomes the command text.
                    cm.CommandText = AgencyController.QueryDefinitionFactory(Me).RetrieveText

                    ' OleDb ignores the name and binds by position, so this single value fills the
                    ' first parameter declared in the retrieve text.
                    cm.Parameters.AddWithValue("AgencyID", agenID)

                    Using rd As OleDb.OleDbDataReader = cm.ExecuteReader

                        ' When no row matches, returning here still disposes the reader, command
                        ' and connection through the Using blocks.
                        If Not rd.Read() Then Return

                        ' Each column is looked up by name and read only when it is not null, so a
                        ' null column keeps the field's default from the declarations above.
                        If Not rd.IsDBNull(rd.GetOrdinal("AgencyID")) Then
                            _AgencyID = rd.GetGuid(rd.GetOrdinal("AgencyID"))
                        End If

                        If Not rd.IsDBNull(rd.GetOrdinal("RegionID")) Then
                            _RegionID = rd.GetGuid(rd.GetOrdinal("RegionID"))
                        End If

                        If Not rd.IsDBNull(rd.GetOrdinal("AgencyCode")) Then
                            _AgencyCode = rd.GetString(rd.GetOrdinal("AgencyCode"))
                        End If

                        If Not rd.IsDBNull(rd.GetOrdinal("AgencyName")) Then
                            _AgencyName = rd.GetString(rd.GetOrdinal("AgencyName"))
                        End If

                        If Not rd.IsDBNull(rd.GetOrdinal("Created")) Then
                            _CreatedDate = rd.GetDateTime(rd.GetOrdinal("Created"))
                        End If

                        If Not rd.IsDBNull(rd.GetOrdinal("Updated")) Then
                            _UpdDate = rd.GetDateTime(rd.GetOrdinal("Updated"))
                        End If

                        If Not rd.IsDBNull(rd.GetOrdinal("UpdUser")) Then
                            _UpdUser = rd.GetString(rd.GetOrdinal("UpdUser"))
                        End If

                        If Not rd.IsDBNull(rd.GetOrdinal("RetrievalID")) Then
                            _RetrievalID = rd.GetInt32(rd.GetOrdinal("RetrievalID"))
                        End If

                    End Using

                End Using

            End Using

        End Sub

        Private Sub Insert()
            Using cn As New OleDb.OleDbConnection(AgencyController.DatabaseConnectionString)

                cn.Open()
                Using cm As OleDb.OleDbCommand = cn.CreateCommand

                    'Set query to a query definition
                    cm.CommandText = AgencyController.QueryDefinitionFactory(Me).CreateText

                    ' Insert and Update differ only in their query text; binding and execution are
                    ' shared in DoInsertUpdate.
                    DoInsertUpdate(cm)

                End Using

            End Using

        End Sub

        Private Sub Update()
            Using cn As New OleDb.OleDbConnection(AgencyController.DatabaseConnectionString)

                cn.Open()
                Using cm As OleDb.OleDbCommand = cn.CreateCommand

                    'Set query to a query definition
                    cm.CommandText = AgencyController.QueryDefinitionFactory(Me).UpdateText

                    DoInsertUpdate(cm)

                End Using

            End Using

        End Sub

        Private Sub DoInsertUpdate(cm As OleDb.OleDbCommand)
            ' The audit fields are overwritten in memory before the command runs, so they keep
            ' these values even if ExecuteNonQuery fails.
            _UpdDate = Today
            _UpdUser = "appuser"
            _RetrievalID = 0

            With cm
                .CommandType = CommandType.Text
                ' Values are bound in a fixed order: ID, region, code, name, created, updated,
                ' user, retrieval ID. OleDb matches by position, so the create and update texts
                ' must declare their parameters in this same order.
                .Parameters.AddWithValue("AgencyID", AgencyID)
                .Parameters.AddWithValue("RegionID", Me.RegionID)
                .Parameters.AddWithValue("AgencyCode", AgencyCode)
                .Parameters.AddWithValue("AgencyName", AgencyName)
                .Parameters.AddWithValue("Created", _CreatedDate)
                .Parameters.AddWithValue("Updated", _UpdDate)
                .Parameters.AddWithValue("UpdUser", _UpdUser)
                .Parameters.AddWithValue("RetrievalID", _RetrievalID)

                .ExecuteNonQuery()
            End With

        End Sub

        Private Sub Delete()

            Using cn As New OleDb.OleDbConnection(AgencyController.DatabaseConnectionString)

                cn.Open()

                Using cm As OleDb.OleDbCommand = cn.CreateCommand

                    cm.CommandType = CommandType.Text
                    cm.CommandText = AgencyController.QueryDefinitionFactory(Me).DeleteText

                    ' Only the ID is bound; what happens to the row is decided entirely by the
                    ' delete text.
                    cm.Parameters.AddWithValue("AgencyID", _AgencyID)

                    cm.ExecuteNonQuery()

                End Using

            End Using


        End Sub

#End Region

#Region "Events"

        Private Sub OnPropertyChanged(fieldname As String)
            ' Every setter call marks the object dirty, even when the new value equals the old
            ' one, so the next Save of a stored agency issues an update.
            _isDirty = True
            ' Rules are re-checked before the event is raised, so handlers that read
            ' BrokenErrorChecks see the result for the new value.
            ErrorCheckRules.CheckRules(fieldname)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(fieldname))
        End Sub

#End Region

#Region "Validation Checks"

        Private Function AgencyExists(AgenID As Guid) As Boolean
            Dim found As Boolean = False

            Using cn As New Data.OleDb.OleDbConnection(AgencyController.DatabaseConnectionString)

                cn.Open()

                Using cm As Data.OleDb.OleDbCommand = cn.CreateCommand

                    cm.CommandType = CommandType.Text
                    ' The factory result is cast to AgencyQueryDefinition to reach its
                    ' AgencyExists text; if the factory returns any other type, CType throws
                    ' InvalidCastException.
                    cm.CommandText = CType(AgencyController.QueryDefinitionFactory(Me), AgencyQueryDefinition).AgencyExists

                    cm.Parameters.AddWithValue("AgencyID", AgenID)

                    ' The first column of the first row is read as a count, so a result of 1 gives
                    ' True and a result of 0 gives False.
                    Dim res As Integer = CInt(cm.ExecuteScalar)

                    found = res > 0

                End Using

            End Using

            Return found

        End Function

#End Region


    End Class
End Namespace
