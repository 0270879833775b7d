' Business object for one reservation record: agency link, code, name, forest name, trust flag,
' program category and type, three state values and audit values, with new, dirty and deleted
' flags. NewReservation builds an unsaved object tied to an agency, and GetReservation loads a
' stored one through Fetch. Setters turn null strings into empty ones, and only a real change goes
' through OnPropertyChanged, which marks the object dirty, rechecks that property's rules and
' raises PropertyChanged. Save picks Delete, Insert or Update from the flags, and each opens its
' own OleDb connection with SQL text from the controller.
Option Explicit On
Option Strict On
Imports System.Data.OleDb

Imports Quarara.Business.Validation.Valsavik.Reservation
Imports Quarara.Business.Validation.Core
Imports System.ComponentModel

Namespace ProjectManagement
    Public Class Reservation
        Implements INotifyPropertyChanged
        Implements IReservation

        ''' <summary>
        ''' Holds the connection string, query definitions and validation service; both constructors
        ''' assign it before anything reads it.
        ''' </summary>
        Private ReservationController As LibraryController = Nothing
#Region "enterprise"
        ''' <summary>
        ''' A fresh Guid is set at construction, so a new reservation has its key before saving;
        ''' Fetch replaces it with the stored one.
        ''' </summary>
        Private _ReservationID As Guid = Guid.NewGuid
        Private ReservationAgencyID As Guid = Guid.Empty
        Private ReservationCode As String = String.Empty
        Private ReservationName As String = String.Empty
        Private ReservationForestName As String = String.Empty
        Private ReservationTrustResponsibility As Boolean = False
        Private ReservationProgramCategory As String = String.Empty
        Private ReservationProgramType As String = String.Empty
        Private ReservationState1 As String = String.Empty
        Private ReservationState2 As String = String.Empty
        Private ReservationState3 As String = String.Empty
        Private _CreatedDate As Date = Today ' the follwing are basic building block to easily implementing the ORM inpleentation.
        Private _UpdDate As Date = Today '  they realate to the Default Table

        Private _UpdUser As String = "N/A"

#End Region
#Region "Flags"
        Private _isDeleted As Boolean = False
        Private _isDirty As Boolean = False
        ''' <summary>
        ''' Starts True here, so the plain-controller constructor needs no flag code; only Fetch and
        ''' Save clear it.
        ''' </summary>
        Private _isNew As Boolean = True
#End Region
#Region "Events"
        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) _
     Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Properties"


        Public ReadOnly Property ID As Guid Implements IReservation.ID
            Get
                Return _ReservationID
            End Get
        End Property

        Public Property AgencyID As Guid Implements IReservation.AgencyID
            Get
                Return ReservationAgencyID
            End Get
            Set(value As Guid)
                ' Guid compares by value, so assigning the same agency leaves the dirty flag and
                ' events untouched; NewReservation with Guid.Empty therefore raises nothing.
                If Not ReservationAgencyID.Equals(value) Then
                    ReservationAgencyID = value
                    OnPropertyChanged("AgencyID")
                End If
            End Set
        End Property

        Public Property Code As String Implements IReservation.Code
            Get
                Return ReservationCode
            End Get
            Set(ByVal value As String)
                ' Null is stored as empty, so the Equals call below never runs on Nothing and the
                ' field never holds it; setting Nothing when Code is already empty counts as no
                ' change.
                If value Is Nothing Then value = String.Empty
                If Not ReservationCode.Equals(value) Then
                    ReservationCode = value
                    OnPropertyChanged("Code")
                End If
            End Set
        End Property

        Public Property Name As String Implements IReservation.Name
            Get
                Return ReservationName
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                If Not ReservationName.Equals(value) Then
                    ReservationName = value
                    OnPropertyChanged("Name")
                End If
            End Set
        End Property

        Public Property ForestName As String Implements IReservation.ForestName
            Get
                Return ReservationForestName
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                If Not ReservationForestName.Equals(value) Then
                    ReservationForestName = value
                    OnPropertyChanged("ForestName")
                End If
            End Set
        End Property

        Public Property TrustResponsibility As Boolean Implements IReservation.TrustResponsibility
            Get
                Return ReservationTrustResponsibility
            End Get
            Set(value As Boolean)
                ' Only a true/false flip counts as a change and marks the object dirty.
                If Not ReservationTrustResponsibility.Equals(value) Then
                    ReservationTrustResponsibility = value
                    OnPropertyChanged("TrustResponsibility")
                End If
            End Set
        End Property

        Public Property ProgramCategory As String Implements IReservation.ProgramCategory
            Get
                Return ReservationProgramCategory
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                If Not ReservationProgramCategory.Equals(value) Then
                    ReservationProgramCategory = value
                    OnPropertyChanged("ProgramCategory")
                End If
            End Set
        End Property

        Public Property ProgramType As String Implements IReservation.ProgramType
            Get
                Return ReservationProgramType
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                If Not ReservationProgramType.Equals(value) Then
                    ReservationProgramType = value
                    OnPropertyChanged("ProgramType")
                End If
            End Set
        End Property

        Public Property State1 As String Implements IReservation.State1
            Get
                Return ReservationState1
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                If Not ReservationState1.Equals(value) Then
                    ReservationState1 = value
                    OnPropertyChanged("State1")
                End If
            End Set
        End Property

        Public Property State2 As String Implements IReservation.State2
            Get
                Return ReservationState2
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                If Not ReservationState2.Equals(value) Then
                    ReservationState2 = value
                    OnPropertyChanged("State2")
                End If
            End Set
        End Property

        Public Property State3 As String Implements IReservation.State3
            Get
                Return ReservationState3
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                If Not ReservationState3.Equals(value) Then
                    ReservationState3 = value
                    OnPropertyChanged("State3")
                End If
            End Set
        End Property
#End Region
#Region "Logical/Audit Properties"

        Public ReadOnly Property CreatedDate As Date Implements IReservation.CreatedDate
            Get
                Return _CreatedDate
            End Get
        End Property

        Public ReadOnly Property UpdatedDate As Date Implements IReservation.UpdatedDate
            Get
                Return _UpdDate
            End Get
        End Property

        Public ReadOnly Property LastUpdateUser As String Implements IReservation.LastUpdateUser
            Get
                Return _UpdUser
            End Get
        End Property


        ReadOnly Property IsDeleted As Boolean Implements IReservation.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property

        ReadOnly Property IsDirty As Boolean Implements IReservation.IsDirty
            Get
                Return _isDirty
            End Get
        End Property

        Public ReadOnly Property IsNew As Boolean Implements IReservation.IsNew
            Get
                Return _isNew
            End Get
        End Property
#End Region

#Region "Error Check Handling"

        Private _ErrorChecks As IErrorCheckRules
        Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
            Get
                ' Created on first access and kept; that first access can come from the AgencyID
                ' setter inside Fetch or NewReservation, so the controller must already be
                ' assigned.
                If _ErrorChecks Is Nothing Then
                    _ErrorChecks = ReservationController.ValidationService.NewErrorCheckRules(Me)
                End If

                Return _ErrorChecks

            End Get
        End Property
        ''' <summary>
        ''' Reflects the latest checks: a full check ends each constructor, and each effective
        ''' setter rechecks its own property.
        ''' </summary>
        Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements IReservation.BrokenErrorChecks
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
            ' The Guid and the True IsNew flag come from the field initialisers, so only the
            ' controller and the first rule check are needed here.
            ReservationController = controller
            ' Add Error Checks
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub
        Private Sub New(ByVal controller As LibraryController, ByVal reservationID As Guid)
            ' Assigned before Fetch, which needs the connection string and query text and may
            ' build the rule set through the AgencyID setter.
            ReservationController = controller
            ' Add Error Checks
            Fetch(reservationID)
            AddErrorChecks()
            ' Full recheck against the loaded values; during the load only the AgencyID setter ran
            ' a check.
            ErrorCheckRules.CheckRules()
        End Sub
#End Region

#Region "Factory Methods"
        ''' <summary>
        ''' AgencyID is set through the property after construction, so a non-empty agency marks the
        ''' new reservation dirty and is checked by its rules; nothing is stored until Save inserts
        ''' it.
        ''' </summary>
        Public Shared Function NewReservation(controller As LibraryController, ByVal agencyID As Guid) As Reservation
            Dim ret As New Reservation(controller)
            ret.AgencyID = agencyID
            Return ret
        End Function

        ''' <summary>
        ''' The loaded reservation has IsNew and IsDirty False, since Fetch clears both.
        ''' </summary>
        Public Shared Function GetReservation(controller As LibraryController, ByVal reservationID As Guid) As Reservation
            Return New Reservation(controller, reservationID)
        End Function

#End Region

#Region "Data Access"

        ''' <summary>
        ''' Stored and deleted gives Delete; unsaved and not deleted gives Insert; stored and dirty
        ''' gives Update. A new reservation removed before its first save writes nothing. Example:
        ''' NewReservation, set Code, Save gives IsNew True and IsDeleted False, so Insert runs and
        ''' both flags then clear.
        ''' </summary>
        Public Sub Save() Implements IReservation.Save
            If IsDeleted = True AndAlso IsNew = False Then
                Delete()
            ElseIf IsNew = True AndAlso IsDeleted = False Then
                Insert()
            ElseIf IsNew = False AndAlso IsDirty = True Then
                Update()
            End If
            ' Cleared whether or not a branch ran; _isDeleted stays set, so each later Save on a
            ' deleted reservation issues the delete again.
            _isDirty = False
            _isNew = False
        End Sub
        Public Sub Remove() Implements IReservation.Remove
            ' Deferred: nothing is removed until Save, and a reservation never saved is simply not
            ' inserted.
            _isDeleted = True
        End Sub

        Private Sub Fetch(ByVal reservationID As Guid)
            Using db As New OleDbConnection(ReservationController.DatabaseConnectionString)
                db.Open()
                Using cm As OleDbCommand = db.CreateCommand
                    cm.CommandType = CommandType.Text
                    cm.CommandText = ReservationController.QueryDefinitionFactory(Me).RetrieveText
                    ' Bound by position; for OleDb text commands the name is only a label.
                    cm.Parameters.AddWithValue("ReservationID", reservationID)
                    Using sdr As OleDbDataReader = cm.ExecuteReader
                        ' Fetch expects the row to exist, since the columns below are read
                        ' straight after this call.
                        sdr.Read()
                        ' populate the Properties with what's returned from the query
                        If Not sdr.IsDBNull(sdr.GetOrdinal("ReservationID")) Then _ReservationID = sdr.GetGuid(sdr.GetOrdinal("ReservationID"))
                        ' AgencyID goes through its setter, so it fires PropertyChanged and a rule
                        ' check; the fields on the following lines are assigned directly and raise
                        ' nothing.
                        If Not sdr.IsDBNull(sdr.GetOrdinal("AgencyID")) Then AgencyID = sdr.GetGuid(sdr.GetOrdinal("AgencyID"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("ReservationCode")) Then ReservationCode = sdr.GetString(sdr.GetOrdinal("ReservationCode"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("ReservationName")) Then ReservationName = sdr.GetString(sdr.GetOrdinal("ReservationName"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("ForestName")) Then ReservationForestName = sdr.GetString(sdr.GetOrdinal("ForestName"))

                        ' This column has no DBNull test, so it must hold a value for the load to
                        ' finish; it fills the TrustResponsibility property.
                        ReservationTrustResponsibility = sdr.GetBoolean(sdr.GetOrdinal("TrustReservation"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("ProgramCategory")) Then ReservationProgramCategory = sdr.GetString(sdr.GetOrdinal("ProgramCategory"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("ProgramType")) Then ReservationProgramType = sdr.GetString(sdr.GetOrdinal("ProgramType"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("State1")) Then ReservationState1 = sdr.GetString(sdr.GetOrdinal("State1"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("State2")) Then ReservationState2 = sdr.GetString(sdr.GetOrdinal("State2"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("State3")) Then ReservationState3 = sdr.GetString(sdr.GetOrdinal("State3"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("Created")) Then _CreatedDate = sdr.GetDateTime(sdr.GetOrdinal("Created"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("Updated")) Then _UpdDate = sdr.GetDateTime(sdr.GetOrdinal("Updated"))
                        If Not sdr.IsDBNull(sdr.GetOrdinal("UpdUser")) Then _UpdUser = sdr.GetString(sdr.GetOrdinal("UpdUser"))

                    End Using
                End Using
            End Using
            ' Cleared after the load so the AgencyID setter's dirty mark does not survive and the
            ' object counts as stored.
            _isDirty = False
            _isNew = False
        End Sub

        ''' <summary>
        ''' Insert and Update differ only in the command text; the values and audit stamping come
        ''' from DoInsertUpdate.
        ''' </summary>
        Private Sub Insert()
            Using db As New OleDbConnection(ReservationController.DatabaseConnectionString)
                db.Open()
                Using cm As OleDbCommand = db.CreateCommand
                    cm.CommandText = ReservationController.QueryDefinitionFactory(Me).CreateText
                    DoInsertUpdate(cm)
                End Using
            End Using
        End Sub
        Private Sub Update()
            Using db As New OleDbConnection(ReservationController.DatabaseConnectionString)
                db.Open()
                Using cm As OleDbCommand = db.CreateCommand
                    cm.CommandText = ReservationController.QueryDefinitionFactory(Me).UpdateText
                    DoInsertUpdate(cm)
                End Using
            End Using
        End Sub
        ''' <summary>
        ''' Stamps today and a fixed user into the audit fields before binding, so UpdatedDate and
        ''' LastUpdateUser show what was written.
        ''' </summary>
        Private Sub DoInsertUpdate(cm As OleDbCommand)
            _UpdDate = Today
            _UpdUser = "appuser"
            ' No field keeps this value; 0 is sent on every insert and update.
            Dim _retrievalID As Integer = 0
            With cm
                .CommandType = CommandType.Text
                ' OleDb binds these fifteen values by position, so their order must match the
                ' parameter order of the create and update text; the name strings serve only as
                ' labels.
                .Parameters.AddWithValue("ReservationID", _ReservationID)
                .Parameters.AddWithValue("AgencyID", AgencyID)
                .Parameters.AddWithValue("ReservationCode", ReservationCode)
                .Parameters.AddWithValue("ReservationName", ReservationName)
                .Parameters.AddWithValue("ForestName", ForestName)
                .Parameters.AddWithValue("TrustReservation", ReservationTrustResponsibility)
                .Parameters.AddWithValue("ProgramCategory", ProgramCategory)
                .Parameters.AddWithValue("ProgramType", ProgramType)
                .Parameters.AddWithValue("State1", State1)
                .Parameters.AddWithValue("State2", State2)
                .Parameters.AddWithValue("State3", State3)
                ' The construction day for a new reservation, the loaded value for a stored one.
                .Parameters.AddWithValue("Created", CreatedDate)
                ' Reads the property backed by _UpdDate, which was set to today above, so the
                ' stored Updated value is the save date.
                .Parameters.AddWithValue("Updated", UpdatedDate)
                .Parameters.AddWithValue("UpdUser", _UpdUser)
                .Parameters.AddWithValue("RetrievalID", _retrievalID)

                .ExecuteNonQuery()

            End With
        End Sub
        Private Sub Delete()
            Using db As New OleDbConnection(ReservationController.DatabaseConnectionString)
                db.Open()
                Using cm As OleDbCommand = db.CreateCommand
                    cm.CommandType = CommandType.Text
                    cm.CommandText = ReservationController.QueryDefinitionFactory(Me).DeleteText
                    ' The key alone identifies the record to delete.
                    cm.Parameters.AddWithValue("ReservationID", _ReservationID)
                    cm.ExecuteNonQuery()

                End Using
            End Using
        End Sub

#End Region

#Region "Functions and Subs"
        ''' <summary>
        ''' Reached only when a setter sees a real change. Dirty first, then the rule check, then
        ''' the event, so handlers see IsDirty True and current BrokenErrorChecks.
        ''' </summary>
        Private Sub OnPropertyChanged(ByVal fieldname As String)
            _isDirty = True
            ErrorCheckRules.CheckRules(fieldname)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(fieldname))
        End Sub
        ''' <summary>
        ''' The controller's query definition is cast to ReservationQueryDefinition, so the factory
        ''' must return that type for this object or the cast throws; a positive scalar count means
        ''' the reservation exists.
        ''' </summary>
        Private Function ReservationExists(ByVal reservationID As Guid) As Boolean
            Dim Exists As Boolean = False

            Using db As New OleDbConnection(ReservationController.DatabaseConnectionString)
                db.Open()
                Using cm As OleDbCommand = db.CreateCommand
                    cm.CommandType = CommandType.Text
                    cm.CommandText = CType(ReservationController.QueryDefinitionFactory(Me), ReservationQueryDefinition).ReservationExists()
                    cm.Parameters.AddWithValue("ReservationID", reservationID)
                    Dim i As Integer = CType(cm.ExecuteScalar, Integer)
                    Exists = (i > 0)
                End Using
            End Using
            Return Exists
        End Function
#End Region

    End Class
End Namespace
