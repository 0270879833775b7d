' Business object for one region row: it holds the code, name, area name, index and audit values,
' tracks new, dirty and deleted flags, and reads and writes itself through OleDb using SQL text
' supplied by the controller. Instances come only from the two shared factories: NewRegion builds
' an unsaved object with a fresh Guid, and GetRegion loads a stored row through Fetch. Each public
' setter goes through OnPropertyChanged, which marks the object dirty, rechecks that property's
' rules and raises PropertyChanged. Save then picks Delete, Insert or Update from the flags, and
' Remove only sets the deleted flag until Save runs.
Option Explicit On
Option Strict On
Imports System.Data.OleDb

Imports Quarara.Business.Validation.Valsavik.Region
Imports Quarara.Business.Validation.Core
Imports System.ComponentModel

Namespace ProjectManagement
    Public Class Region
        Implements INotifyPropertyChanged
        Implements IRegion

        ''' <summary>
        ''' Supplies the connection string, the query text and the validation service; every
        ''' data-access method and the lazily built rule set read it, so it must be assigned before
        ''' any of them runs.
        ''' </summary>
        Private RegionController As LibraryController = Nothing
#Region "enterprise"
        ''' <summary>
        ''' Has no setter. NewRegion gives a new Guid and Fetch replaces it with the stored one.
        ''' </summary>
        Private _RegionID As Guid = Guid.Empty
        Private _RegionCode As String = String.Empty
        Private _RegionName As String = String.Empty
        Private _AreaName As String = String.Empty
        Private _RegionIndex As Integer
        ''' <summary>
        ''' Both dates start as the day the object is built; Fetch overwrites them when the row has
        ''' values, and DoInsertUpdate resets _UpdDate to today on each write.
        ''' </summary>
        Private _CreatedDate As Date = Today
        Private _UpdDate As Date = Today
        Private _UpdUser As String = "N/A"
        Private _RetrievalID As Integer

#End Region
#Region "Flags"
        Private _isDeleted As Boolean = False
        Private _isDirty As Boolean = False
        ''' <summary>
        ''' False by default, so a fetched region counts as stored; only the new-object constructor
        ''' sets it True, and Save clears it.
        ''' </summary>
        Private _isNew As Boolean = False
#End Region
#Region "Events"
        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) _
     Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Properties"


        Public ReadOnly Property RegionID As Guid Implements IRegion.RegionID
            Get
                Return _RegionID
            End Get
        End Property

        Public Property RegionCode As String Implements IRegion.RegionCode
            Get
                Return _RegionCode
            End Get
            Set(ByVal value As String)
                _RegionCode = value
                OnPropertyChanged("RegionCode")
            End Set
        End Property

        Public Property RegionName As String Implements IRegion.RegionName
            Get
                Return _RegionName
            End Get
            Set(ByVal value As String)
                _RegionName = value
                OnPropertyChanged("RegionName")
            End Set
        End Property

        Public Property AreaName As String Implements IRegion.AreaName
            Get
                Return _AreaName
            End Get
            Set(ByVal value As String)
                _AreaName = value
                OnPropertyChanged("AreaName")
            End Set
        End Property


        Public Property RegionIndex As Integer Implements IRegion.RegionIndex
            Get
                Return _RegionIndex
            End Get
            Set(ByVal value As Integer)
                _RegionIndex = value
                OnPropertyChanged("RegionIndex")
            End Set
        End Property
#End Region
#Region "Logical/Audit Properties"

        Public ReadOnly Property CreatedDate As Date Implements IRegion.CreatedDate
            Get
                Return _CreatedDate
            End Get
        End Property

        Public ReadOnly Property UpdatedDate As Date Implements IRegion.UpdatedDate
            Get
                Return _UpdDate
            End Get
        End Property

        Public ReadOnly Property LastUpdateUser As String Implements IRegion.LastUpdateUser
            Get
                Return _UpdUser
            End Get
        End Property

        Public ReadOnly Property RetrievalID As Integer
            Get
                Return _RetrievalID
            End Get
        End Property

        Public ReadOnly Property IsDeleted As Boolean Implements IRegion.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property

        Public ReadOnly Property IsDirty As Boolean Implements IRegion.IsDirty
            Get
                Return _isDirty
            End Get
        End Property

        Public ReadOnly Property IsNew As Boolean Implements IRegion.IsNew
            Get
                Return _isNew
            End Get
        End Property
#End Region

#Region "Error Check Handling"

        Private _ErrorChecks As IErrorCheckRules
        Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
            Get
                ' Built on first access and then reused; the first setter call inside Fetch can
                ' trigger it, which is why the constructors assign the controller first.
                If _ErrorChecks Is Nothing Then
                    _ErrorChecks = RegionController.ValidationService.NewErrorCheckRules(Me)
                End If

                Return _ErrorChecks

            End Get
        End Property
        Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements IRegion.BrokenErrorChecks
            Get
                Return ErrorCheckRules.GetBrokenErrorCheckRules
            End Get
        End Property
        Private Sub AddErrorChecks()

        End Sub


#End Region

#Region "Constructor"

        Private Sub New()
            ' require use of factory methods
        End Sub
        ' it should never be possible to call this constructor with a null Controller
        Private Sub New(controller As LibraryController)
            RegionController = controller
            ' A new region has its key before the first Save, and Insert writes this Guid as
            ' RegionID.
            _RegionID = Guid.NewGuid()
            _isNew = True
            ' Add Error Checks
            AddErrorChecks()
            ' A full check against the default values, so BrokenErrorChecks is meaningful before
            ' any property is set.
            ErrorCheckRules.CheckRules()
        End Sub
        Private Sub New(ByVal controller As LibraryController, ByVal regID As Guid)
            ' Must come before Fetch, which needs the connection string and query text, and whose
            ' setters build the rule set through the controller.
            RegionController = controller
            ' Add Error Checks
            Fetch(regID)
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub
#End Region

#Region "Factory Methods"
        Public Shared Function NewRegion(controller As LibraryController) As Region
            Return New Region(controller)
        End Function

        ''' <summary>
        ''' If no row matches, RegionID stays Guid.Empty and IsNew is False, so a Save after edits
        ''' takes the Update path, not Insert.
        ''' </summary>
        Public Shared Function GetRegion(controller As LibraryController, ByVal regID As Guid) As Region
            Return New Region(controller, regID)
        End Function


#End Region

#Region "Data Access"

        ''' <summary>
        ''' A stored region marked deleted is deleted, an unsaved one not marked deleted is
        ''' inserted, and a stored dirty one is updated. A region created and removed before its
        ''' first save matches no branch, so nothing is written. Example: GetRegion, set RegionName,
        ''' Save gives IsNew False and IsDirty True, so Update runs.
        ''' </summary>
        Public Sub Save() Implements IRegion.Save
            If IsDeleted = True AndAlso IsNew = False Then
                Delete()
            ElseIf IsNew = True AndAlso IsDeleted = False Then
                Insert()
            ElseIf IsNew = False AndAlso IsDirty = True Then
                Update()
            End If
            ' Cleared even when no branch ran; _isDeleted stays set, so each later Save after a
            ' delete issues the delete again.
            _isDirty = False
            _isNew = False
        End Sub
        ''' <summary>
        ''' Deferred: the row is removed only at the next Save, and only if the region was already
        ''' stored.
        ''' </summary>
        Public Sub Remove() Implements IRegion.Remove
            _isDeleted = True
        End Sub

        Private Sub Fetch(ByVal regID As Guid)
            Using db As New OleDbConnection(RegionController.DatabaseConnectionString)
                db.Open()
                Using cm As OleDbCommand = db.CreateCommand
                    cm.CommandType = CommandType.Text
                    cm.CommandText = RegionController.QueryDefinitionFactory(Me).RetrieveText
                    ' OleDb text commands bind parameters by position; the retrieve text declares
                    ' only this one.
                    cm.Parameters.AddWithValue("RegionID", regID)
                    Using sdr As OleDbDataReader = cm.ExecuteReader
                        ' When no row matches, the fields keep their defaults. Columns holding
                        ' DBNull are skipped, and the field keeps its default: empty string, the
                        ' construction date, "N/A" or 0.
                        If Not sdr.Read() Then Return
                        ' populate the Properties with what's returned from the query
                        If Not sdr.IsDBNull(sdr.GetOrdinal("RegionID")) Then _RegionID = sdr.GetGuid(sdr.GetOrdinal("RegionID"))
                        ' The editable fields load through their public setters, so each fires
                        ' PropertyChanged and a rule check during the load; the ID and audit
                        ' values are written straight to their fields.
                        If Not sdr.IsDBNull(sdr.GetOrdinal("RegionCode")) Then RegionCode = sdr.GetString(sdr.GetOrdinal("RegionCode"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("RegionName")) Then RegionName = sdr.GetString(sdr.GetOrdinal("RegionName"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("AreaName")) Then AreaName = sdr.GetString(sdr.GetOrdinal("AreaName"))

                        If Not sdr.IsDBNull(sdr.GetOrdinal("RegionIndex")) Then RegionIndex = sdr.GetInt32(sdr.GetOrdinal("RegionIndex"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("Created")) Then _CreatedDate = sdr.GetDateTime(sdr.GetOrdinal("Created"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("Updated")) Then _UpdDate = sdr.GetDateTime(sdr.GetOrdinal("Updated"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("UpdUser")) Then _UpdUser = sdr.GetString(sdr.GetOrdinal("UpdUser"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("RetrievalID")) Then _RetrievalID = sdr.GetInt32(sdr.GetOrdinal("RetrievalID"))
                    End Using
                    ' The setters above mark the region dirty; a loaded region is clean.
                    _isDirty = False
                End Using
            End Using
        End Sub

        Private Sub Insert()
            Using db As New OleDbConnection(RegionController.DatabaseConnectionString)
                db.Open()
                Using cm As OleDbCommand = db.CreateCommand
                    cm.CommandText = RegionController.QueryDefinitionFactory(Me).CreateText
                    DoInsertUpdate(cm)
                End Using
            End Using
        End Sub
        Private Sub Update()
            Using db As New OleDbConnection(RegionController.DatabaseConnectionString)
                db.Open()
                Using cm As OleDbCommand = db.CreateCommand
                    cm.CommandText = RegionController.QueryDefinitionFactory(Me).UpdateText
                    DoInsertUpdate(cm)
                End Using
            End Using
        End Sub
        ''' <summary>
        ''' Used by both Insert and Update on an open command. The audit fields are stamped before
        ''' binding, so the object's audit properties match what was written.
        ''' </summary>
        Private Sub DoInsertUpdate(cm As OleDbCommand)
            _UpdDate = Today
            _UpdUser = "appuser"
            _RetrievalID = 0
            With cm
                .CommandType = CommandType.Text
                ' OleDb binds these by position, not name, so the order must match the PARAMETERS
                ' list of the create and update text; this is how the value labelled "Updated"
                ' fills the query's UpdatedDate parameter.
                .Parameters.AddWithValue("RegionID", _RegionID)
                .Parameters.AddWithValue("RegionCode", _RegionCode)
                .Parameters.AddWithValue("RegionName", _RegionName)
                .Parameters.AddWithValue("AreaName", _AreaName)
                .Parameters.AddWithValue("RegionIndex", _RegionIndex)
                ' For an insert this is the construction day; for an update it is the value Fetch
                ' loaded, written back unchanged.
                .Parameters.AddWithValue("Created", _CreatedDate)
                .Parameters.AddWithValue("Updated", _UpdDate)
                .Parameters.AddWithValue("UpdUser", _UpdUser)
                .Parameters.AddWithValue("RetrievalID", _RetrievalID)

                .ExecuteNonQuery()

            End With
        End Sub
        Private Sub Delete()
            Using db As New OleDbConnection(RegionController.DatabaseConnectionString)
                db.Open()
                Using cm As OleDbCommand = db.CreateCommand
                    cm.CommandType = CommandType.Text
                    cm.CommandText = RegionController.QueryDefinitionFactory(Me).DeleteText
                    cm.Parameters.AddWithValue("RegionID", _RegionID)

                    cm.ExecuteNonQuery()

                End Using
            End Using
        End Sub

#End Region

#Region "Functions and Subs"
        ''' <summary>
        ''' Every setter calls this: dirty first, then the rule check, then the event, so
        ''' PropertyChanged handlers see IsDirty True and current BrokenErrorChecks.
        ''' </summary>
        Private Sub OnPropertyChanged(ByVal fieldname As String)
            _isDirty = True
            ErrorCheckRules.CheckRules(fieldname)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(fieldname))
        End Sub
        ''' <summary>
        ''' Asks the RegionExists stored procedure for a count; any positive result gives True, 0
        ''' gives False.
        ''' </summary>
        Private Function RegionExists(ByVal regID As Guid) As Boolean
            Dim Exists As Boolean = False

            Using db As New OleDbConnection(RegionController.DatabaseConnectionString)
                db.Open()
                Using cm As OleDbCommand = db.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "RegionExists"
                    cm.Parameters.AddWithValue("RegionID", regID)
                    Dim i As Integer = CType(cm.ExecuteScalar, Integer)
                    Exists = (i > 0)
                End Using
            End Using
            Return Exists
        End Function
#End Region

    End Class
End Namespace
