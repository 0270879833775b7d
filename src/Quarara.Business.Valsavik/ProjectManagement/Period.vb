' Holds one measurement period of a project: its number, description, and planned and actual start
' and end dates. An instance is either created for a parent project with a fresh ID or loaded by
' ID over its own connection. Each setter acts only on a real change, marking the period dirty,
' rechecking that property's rules and raising PropertyChanged, in that order. Save picks delete,
' insert or update from the IsNew, IsDeleted and IsDirty flags and then clears the new and dirty
' flags. Remove only sets the deleted flag for a later Save.
Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik

Namespace ProjectManagement

    Friend Class Period
        Implements IPeriod
        Implements ComponentModel.INotifyPropertyChanged

#Region "Public Events"
        Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler _
            Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region

#Region "Public Properties"

        Public ReadOnly Property ProjectID As Guid _
            Implements IPeriod.ProjectID
            Get
                Return _ProjectID
            End Get
        End Property

        Public ReadOnly Property PeriodID As Guid _
            Implements IPeriod.PeriodID
            Get
                Return _PeriodID
            End Get
        End Property

        Public Property Number As Short _
            Implements IPeriod.Number
            Get
                Return _Number
            End Get
            Set(value As Short)
                ' Equal values are ignored, so assigning the same number again neither dirties the
                ' period nor raises an event.
                If Not _Number.Equals(value) Then
                    _Number = value
                    OnPropertyChanged("Number")
                End If
            End Set
        End Property

        Public Property Description As String _
            Implements IPeriod.Description
            Get
                Return _Description
            End Get
            Set(value As String)
                ' Nothing is stored as an empty string, which keeps _Description non-null so the
                ' Equals call below cannot fail.
                If value Is Nothing Then value = String.Empty
                If Not _Description.Equals(value) Then
                    _Description = value
                    OnPropertyChanged("Description")
                End If
            End Set
        End Property

        Public Property PlannedStartDate As Date _
            Implements IPeriod.PlannedStartDate
            Get
                Return _PlannedStartDate
            End Get
            Set(value As Date)
                If Not _PlannedStartDate.Equals(value) Then
                    _PlannedStartDate = value
                    OnPropertyChanged("PlannedStartDate")
                End If
            End Set
        End Property

        Public ReadOnly Property PeriodYear As Integer _
            Implements IPeriod.PeriodYear
            Get
                ' Derived from the planned start: a start of 15 March 2021 gives 2021, and an
                ' unset start gives 1000. No change event is raised for it when PlannedStartDate
                ' changes.
                Return Year(PlannedStartDate)
            End Get
        End Property

        Public Property PlannedEndDate As Date _
            Implements IPeriod.PlannedEndDate
            Get
                Return _PlannedEndDate
            End Get
            Set(value As Date)
                If Not _PlannedEndDate.Equals(value) Then
                    _PlannedEndDate = value
                    OnPropertyChanged("PlannedEndDate")
                End If
            End Set
        End Property

        Public Property ActualStartDate As Date _
            Implements IPeriod.ActualStartDate
            Get
                Return _ActualStartDate
            End Get
            Set(value As Date)
                If Not _ActualStartDate.Equals(value) Then
                    _ActualStartDate = value
                    OnPropertyChanged("ActualStartDate")
                End If
            End Set
        End Property

        Public Property ActualEndDate As Date _
            Implements IPeriod.ActualEndDate
            Get
                Return _ActualEndDate
            End Get
            Set(value As Date)
                If Not _ActualEndDate.Equals(value) Then
                    _ActualEndDate = value
                    OnPropertyChanged("ActualEndDate")
                End If
            End Set
        End Property

#End Region

#Region "Track Status"
        Public ReadOnly Property IsDeleted As Boolean _
            Implements IPeriod.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property

        Public ReadOnly Property IsDirty As Boolean _
            Implements IPeriod.IsDirty
            Get
                Return _isDirty
            End Get
        End Property

        Public ReadOnly Property IsNew As Boolean _
            Implements IPeriod.IsNew
            Get
                Return _isNew
            End Get
        End Property
#End Region

#Region "Private Variables"
        Private _Controller As LibraryController = Nothing
        Private _ProjectID As Guid = Guid.Empty
        Private _PeriodID As Guid = Guid.Empty
        Private _Number As Short = 0
        Private _Description As String = String.Empty
        ''' <summary>
        ''' Dates that are never set, or that come back null from the database, keep this year-1000
        ''' value.
        ''' </summary>
        Private _PlannedStartDate As Date = #1/1/1000#
        Private _PlannedEndDate As Date = #1/1/1000#
        Private _ActualStartDate As Date = #1/1/1000#
        Private _ActualEndDate As Date = #1/1/1000#
        Private _isDeleted As Boolean = False
        Private _isDirty As Boolean = False
        ''' <summary>
        ''' Stays True until Fetch or Save runs.
        ''' </summary>
        Private _isNew As Boolean = True
#End Region

#Region "Validation Rules"
        Private _ErrorChecks As IErrorCheckRules

        Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
            Get
                ' Built on first use from the controller's validation service, so _Controller must
                ' be set by then.
                If _ErrorChecks Is Nothing Then
                    _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
                End If

                Return _ErrorChecks
            End Get
        End Property

        Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection _
            Implements IPeriod.BrokenErrorChecks
            Get
                Return ErrorCheckRules.GetBrokenErrorCheckRules()
            End Get
        End Property

        Private Sub AddErrorChecks()

        End Sub
#End Region

#Region "Constructors"
        Private Sub New() 'Catch for Serializing class
            MyBase.New()
        End Sub

        Private Sub New(ByVal controller As LibraryController,
                        ByVal parentproject As Project)
            ' parentproject must not be Nothing, since its ProjectID is copied; the new period ID
            ' is generated here rather than by the database.
            _Controller = controller
            _PeriodID = Guid.NewGuid()
            _ProjectID = parentproject.ProjectID
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub

        Private Sub New(ByVal controller As LibraryController,
                        ByVal periodID As Guid)
            _Controller = controller
            ' Fetch runs before the rules so they check the loaded values.
            Fetch(periodID)
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub

        Public Shared Function NewPeriod(ByVal controller As LibraryController,
                                         ByVal parentproject As Project) As Period
            Return New Period(controller, parentproject)
        End Function

        Public Shared Function GetPeriod(ByVal controller As LibraryController,
                                         ByVal periodID As Guid) As Period
            Return New Period(controller, periodID)
        End Function
#End Region

#Region "Public CRUD Methods"
        Public Sub Save() _
            Implements IPeriod.Save
            ' Traced cases: loaded and removed deletes; new and not removed inserts; loaded and
            ' changed updates. New and removed, or loaded and unchanged, writes nothing.
            If IsDeleted AndAlso Not IsNew Then
                Delete() 'We don't carry the delete past the Parent class
            ElseIf IsNew AndAlso Not IsDeleted Then
                Insert()
            ElseIf Not IsNew AndAlso IsDirty Then
                Update()
            End If
            ' Both flags are cleared whichever branch ran, even when nothing was written;
            ' _isDeleted is left as it is.
            _isDirty = False
            _isNew = False
        End Sub

        Public Sub Remove() _
            Implements IPeriod.Remove
            ' Nothing is written here; the deletion happens on the next Save, and only for a
            ' period that is not new.
            _isDeleted = True
        End Sub
#End Region

#Region "Private Methods"
        ''' <summary>
        ''' Reads the first row of VALSAVIK_GetPeriod. The key comes from the ProjectPeriodID
        ''' column, PeriodNumber must be a 16-bit integer for GetInt16, and null columns keep their
        ''' defaults.
        ''' </summary>
        Private Sub Fetch(ByVal periodID As Guid)
            Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                Using cm As OleDbCommand = cn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "VALSAVIK_GetPeriod"
                    cm.Parameters.AddWithValue("PeriodID", periodID)
                    Using dr As OleDbDataReader = cm.ExecuteReader
                        dr.Read()
                        If Not dr.IsDBNull(dr.GetOrdinal("ProjectPeriodID")) Then _PeriodID = dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))
                        If Not dr.IsDBNull(dr.GetOrdinal("ProjectID")) Then _ProjectID = dr.GetGuid(dr.GetOrdinal("ProjectID"))
                        If Not dr.IsDBNull(dr.GetOrdinal("PeriodNumber")) Then _Number = dr.GetInt16(dr.GetOrdinal("PeriodNumber"))
                        If Not dr.IsDBNull(dr.GetOrdinal("PeriodDescription")) Then _Description = dr.GetString(dr.GetOrdinal("PeriodDescription"))
                        If Not dr.IsDBNull(dr.GetOrdinal("PlannedStartDate")) Then _PlannedStartDate = dr.GetDateTime(dr.GetOrdinal("PlannedStartDate"))
                        If Not dr.IsDBNull(dr.GetOrdinal("PlannedEndDate")) Then _PlannedEndDate = dr.GetDateTime(dr.GetOrdinal("PlannedEndDate"))
                        If Not dr.IsDBNull(dr.GetOrdinal("ActualStartDate")) Then _ActualStartDate = dr.GetDateTime(dr.GetOrdinal("ActualStartDate"))
                        If Not dr.IsDBNull(dr.GetOrdinal("ActualEndDate")) Then _ActualEndDate = dr.GetDateTime(dr.GetOrdinal("ActualEndDate"))
                    End Using
                End Using
            End Using

            ' Marks the loaded period clean and existing, so a later Save updates rather than
            ' inserts.
            _isDirty = False
            _isNew = False
        End Sub

        Private Sub Insert()

        End Sub

        Private Sub Update()

        End Sub

        Private Sub DoInsertUpdate(ByVal cm As OleDbCommand)

        End Sub

        Private Sub Delete()

        End Sub

        Private Sub OnPropertyChanged(fieldname As String)
            ' Sets dirty first, then runs the rules for just this property, then raises the event,
            ' so handlers reading BrokenErrorChecks see results already updated for the new value.
            _isDirty = True
            ErrorCheckRules.CheckRules(fieldname)
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(fieldname))
        End Sub

        ''' <summary>
        ''' Opens its own connection and treats the scalar from VALSAVIK_PeriodExists as a count: 1
        ''' or more gives True, 0 gives False.
        ''' </summary>
        Private Function PeriodExists(ByVal periodID As Guid) As Boolean
            Dim result As Boolean = False

            Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                Using cm As OleDbCommand = cn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "VALSAVIK_PeriodExists"
                    cm.Parameters.AddWithValue("PeriodID", periodID)
                    Dim _count As Integer = CInt(cm.ExecuteScalar)
                    result = _count > 0
                End Using
            End Using

            Return result
        End Function

#End Region


    End Class

End Namespace
