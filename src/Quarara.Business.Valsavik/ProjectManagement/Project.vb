' Holds one project record read from the project database, keeps track of whether it has changed,
' and re-runs validation rules whenever a property value really changes. GetProject reaches Fetch
' through the private constructor. Fetch reads the project row, works out the tree-tracking method
' from a column list returned by a stored procedure, and loads the project's period and plot
' collections. NewProject skips Fetch, so that project starts from field defaults and a fresh
' Guid. Every setter that changes a value calls OnPropertyChanged, which marks the object dirty,
' re-checks that property's rules and raises PropertyChanged. The rule set is created lazily from
' the controller, so _Controller must be assigned before any setter or rule check runs.
Imports System.ComponentModel
Imports System.Text
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Validation.Core

Namespace ProjectManagement

    ''' <summary>
    '''   Project class.
    ''' </summary>
    Partial Public Class Project
        Implements IProject
        Implements INotifyPropertyChanged


        ''' <summary>
        '''   Internal Definitions
        ''' </summary>
        ''' <remarks></remarks>
        Private _Controller As LibraryController = Nothing


        ''' <summary>
        '''   Member Variables
        ''' </summary>
        ''' <remarks></remarks>
        Private _ProjectID As Guid = Guid.NewGuid
        ''' <summary>
        ''' Backing field for ReservationID, which is Guid.Empty until NewProject or Fetch assigns
        ''' it.
        ''' </summary>
        Private ProjectReservationID As Guid = Guid.Empty
        Private ProjectTypeID As Int32
        Private _ReservationCode As String = String.Empty
        Private _Type As String = String.Empty
        Private _CycleLength As Int16 = 0S
        Private _Description As String = String.Empty
        ''' <summary>
        ''' Defaults to the day the object was built, and keeps that value unless Fetch finds a
        ''' non-null InitialDate.
        ''' </summary>
        Private _InitialDate As Date = Today()
        ''' <summary>
        ''' Fetch always overwrites this from the column list or throws, so only a project made by
        ''' NewProject keeps History.
        ''' </summary>
        Private _projectTreeTracking As TreeTrackingType = TreeTrackingType.History
        ''' <summary>
        ''' Assigned only at the end of Fetch, so for a project made by NewProject both Periods and
        ''' Plots return Nothing.
        ''' </summary>
        Private _ProjectPeriods As IProjectPeriods = Nothing
        Private _ProjectPlots As IProjectPlots = Nothing

        Private _CreatedDate As Date = Today()
        Private _UpdDate As Date = Today()
        ''' <summary>
        ''' Placeholder user name that stays in place until Fetch reads a non-null UpdUser column.
        ''' </summary>
        Private _UpdUser As String = "N/A"

        Private _isDeleted As Boolean = False
        Private _isDirty As Boolean = False
        ''' <summary>
        ''' True from construction until Fetch or Save clears it, so only fetched or saved projects
        ''' count as existing.
        ''' </summary>
        Private _isNew As Boolean = True

        ''' <summary>
        ''' Built on first use by ErrorCheckRules, which passes this object to the controller's
        ''' validation service.
        ''' </summary>
        Private _ErrorChecks As Quarara.Business.Validation.Core.IErrorCheckRules = Nothing

        ''' <summary>
        '''   Base properties with change events.
        ''' </summary>
        ''' <remarks></remarks>
        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        '''   Retrieve the Project ID.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ProjectID As Guid Implements IProject.ProjectID
            Get
                ' A new object carries the Guid made at field initialisation, and Fetch replaces
                ' it with the stored key whenever that column is not null.
                Return _ProjectID
            End Get
        End Property

        Public Property ReservationID As Guid Implements IProject.ReservationID
            Get
                Return ProjectReservationID
            End Get
            Set
                ' Comparing first means assigning the current value again raises no event and
                ' leaves IsDirty untouched.
                If Not ProjectReservationID.Equals(Value) Then
                    ProjectReservationID = Value
                    OnPropertyChanged("ReservationID")
                End If
            End Set
        End Property

        Public Property TypeID As Integer Implements IProject.TypeID
            Get
                Return ProjectTypeID
            End Get
            Set
                If Not ProjectTypeID.Equals(Value) Then
                    ProjectTypeID = Value
                    OnPropertyChanged("TypeID")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read-only here; only Fetch sets it, so a project made by NewProject reports an empty
        ''' code.
        ''' </summary>
        Public ReadOnly Property ReservationCode As String Implements IProject.ReservationCode
            Get
                Return _ReservationCode
            End Get
        End Property

        Public Property Type As String Implements IProject.Type
            Get
                Return _Type
            End Get
            Set
                ' Nothing is turned into an empty string so the Equals call never runs on Nothing.
                ' For example, assigning Nothing while Type is already empty counts as no change
                ' and raises no event.
                If Value Is Nothing Then Value = String.Empty
                If Not _Type.Equals(Value) Then
                    _Type = Value
                    OnPropertyChanged("Type")
                End If
            End Set
        End Property

        Public Property CycleLength As Short Implements IProject.CycleLength
            Get
                Return _CycleLength
            End Get
            Set
                If Not _CycleLength.Equals(Value) Then
                    _CycleLength = Value
                    OnPropertyChanged("CycleLength")
                End If
            End Set
        End Property

        Public Property Description As String Implements IProject.Description
            Get
                Return _Description
            End Get
            Set
                ' Same normalisation as Type, so Description is never Nothing after a set.
                If Value Is Nothing Then Value = String.Empty
                If Not _Description.Equals(Value) Then
                    _Description = Value
                    OnPropertyChanged("Description")
                End If
            End Set
        End Property

        Public Property InitialDate As Date Implements IProject.InitialDate
            Get
                Return _InitialDate
            End Get
            Set
                If Not _InitialDate.Equals(Value) Then
                    _InitialDate = Value
                    OnPropertyChanged(NameOf(InitialDate))
                End If
            End Set
        End Property

        Public Property ProjectTreeTracking As TreeTrackingType Implements IProject.ProjectTreeTracking
            Get
                Return _projectTreeTracking
            End Get
            Set
                If Not _projectTreeTracking.Equals(Value) Then
                    _projectTreeTracking = Value
                    OnPropertyChanged("ProjectTreeTracking")
                End If
            End Set
        End Property

        Public ReadOnly Property Periods As IProjectPeriods Implements Quarara.Business.Valsavik.ProjectManagement.IProject.Periods
            Get
                Return _ProjectPeriods
            End Get
        End Property

        Public ReadOnly Property Plots As IProjectPlots Implements Quarara.Business.Valsavik.ProjectManagement.IProject.Plots
            Get
                Return _ProjectPlots
            End Get
        End Property

        Public ReadOnly Property CreatedDate As Date Implements IProject.CreatedDate
            Get
                Return _CreatedDate
            End Get
        End Property

        Public ReadOnly Property UpdatedDate As Date Implements IProject.UpdatedDate
            Get
                Return _UpdDate
            End Get
        End Property

        Public ReadOnly Property LastUpdateUser As String Implements IProject.LastUpdateUser
            Get
                Return _UpdUser
            End Get
        End Property

        Public ReadOnly Property IsDeleted As Boolean Implements IProject.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property

        ''' <summary>
        ''' Set by any effective property change through OnPropertyChanged, and cleared by Fetch and
        ''' Save.
        ''' </summary>
        Public ReadOnly Property IsDirty As Boolean Implements IProject.IsDirty
            Get
                Return _isDirty
            End Get
        End Property

        Public ReadOnly Property IsNew As Boolean Implements IProject.IsNew
            Get
                Return _isNew
            End Get
        End Property

        ''' <summary>
        '''   Business rules and validation.
        ''' </summary>
        Private ReadOnly Property ErrorCheckRules As Quarara.Business.Validation.Core.IErrorCheckRules
            Get
                ' Lazy creation needs _Controller to be set, so this must not be reached from the
                ' parameterless constructor.
                If _ErrorChecks Is Nothing Then _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
                Return _ErrorChecks
            End Get
        End Property

        Public ReadOnly Property BrokenErrorChecks As Quarara.Business.Validation.Core.IBrokenErrorCheckRulesCollection Implements IProject.BrokenErrorChecks
            Get
                ' Reports the rules broken by the most recent CheckRules calls, meaning the full
                ' check at construction plus any per-property re-checks since.
                Return ErrorCheckRules.GetBrokenErrorCheckRules
            End Get
        End Property

        Private Sub AddErrorChecks()

        End Sub


        ''' <summary>
        '''   Initialize a new project object.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub New()
            ' Used for serialization to initialize start values, don't remove.
        End Sub

        ''' <summary>
        ''' Runs every rule once, so a brand-new project already reports which defaults break
        ''' validation.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController)
            _Controller = controller
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub

        Private Sub New(ByVal controller As LibraryController, ByVal projectID As Guid)
            _Controller = controller
            ' Fetch comes before the rule check so the rules judge the loaded values, not the
            ' field defaults. Fetch writes fields directly, so loading raises no PropertyChanged
            ' events.
            Fetch(projectID)
            AddErrorChecks()
            ErrorCheckRules.CheckRules()
        End Sub


        ''' <summary>
        '''   Factory method.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function NewProject(ByVal controller As LibraryController, reservationID As Guid) As Project
            Dim project As New Project(controller)
            ' Going through the property rather than the field marks the new project dirty and
            ' re-checks that rule. The exception is Guid.Empty, which equals the default and so
            ' triggers nothing.
            project.ReservationID = reservationID
            Return project
        End Function

        Public Shared Function GetProject(ByVal controller As LibraryController, ByVal projectID As Guid) As Project
            ' Every call builds a fresh instance and reads the database again; nothing is cached
            ' between calls.
            Return New Project(controller, projectID)
        End Function

        Public Sub Save() Implements IProject.Save
            ' The order of tests decides the outcome. Removed and existing goes to Delete; new and
            ' not removed goes to Insert whether dirty or not; existing and dirty goes to Update.
            ' A new project that was also removed matches no branch, so nothing runs for it.
            If IsDeleted AndAlso Not IsNew Then
                Delete()
            ElseIf IsNew AndAlso Not IsDeleted Then
                Insert()
            ElseIf Not IsNew AndAlso IsDirty Then
                Update()
            End If
            ' Both flags are cleared after any branch, or none, so the object afterwards counts as
            ' existing and unchanged.
            _isDirty = False
            _isNew = False
        End Sub

        Public Sub Remove() Implements IProject.Remove
            ' Only sets the flag; nothing happens until the next Save, and Save acts on it only
            ' for a project that is not new.
            _isDeleted = True
        End Sub

        ''' <summary>
        ''' The project row is made with the project database, outside this library (CreateText
        ''' is empty), so saving a project writes nothing, as for periods.
        ''' </summary>
        Private Sub Insert()

        End Sub

        Private Sub Update()

        End Sub

        Private Sub Delete()

        End Sub

        Private Sub Fetch(ByVal projectID As Guid)
            ' One connection serves both the project query and the tree-tracking stored procedure,
            ' and it closes before the collections are loaded.
            Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)

                cn.Open()

                Using cm = cn.CreateCommand

                    cm.CommandType = CommandType.Text
                    ' The query text comes from the controller's factory for this object. OleDb
                    ' binds text-command parameters by position, so the name given here only
                    ' labels the value.
                    cm.CommandText = _Controller.QueryDefinitionFactory(Me).RetrieveText
                    cm.Parameters.AddWithValue("ProjectID", projectID)

                    Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
                        ' Only the first row returned is read.
                        dr.Read()
                        ' Each column is copied only when it is not DBNull, so a null column keeps
                        ' the field default; for example, a null Description stays an empty
                        ' string. Fields are written directly to bypass the setters and their
                        ' events.
                        If Not dr.IsDBNull(dr.GetOrdinal("ProjectID")) Then _ProjectID = dr.GetGuid(dr.GetOrdinal("ProjectID"))
                        If Not dr.IsDBNull(dr.GetOrdinal("ReservationID")) Then ProjectReservationID = dr.GetGuid(dr.GetOrdinal("ReservationID"))
                        If Not dr.IsDBNull(dr.GetOrdinal("TypeID")) Then ProjectTypeID = dr.GetInt32(dr.GetOrdinal("TypeID"))
                        If Not dr.IsDBNull(dr.GetOrdinal("ReservationCode")) Then _ReservationCode = dr.GetString(dr.GetOrdinal("ReservationCode"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Type")) Then _Type = dr.GetString(dr.GetOrdinal("Type"))
                        If Not dr.IsDBNull(dr.GetOrdinal("CycleLength")) Then _CycleLength = dr.GetInt16(dr.GetOrdinal("CycleLength"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Description")) Then _Description = dr.GetString(dr.GetOrdinal("Description"))
                        If Not dr.IsDBNull(dr.GetOrdinal("InitialDate")) Then _InitialDate = dr.GetDateTime(dr.GetOrdinal("InitialDate"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Created")) Then _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Updated")) Then _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))
                        If Not dr.IsDBNull(dr.GetOrdinal("UpdUser")) Then _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))

                    End Using

                End Using

                ' Runs only after the first reader's Using block has closed it, so the two readers
                ' are never open on the connection at once.
                Using trackingCm = cn.CreateCommand

                    trackingCm.CommandType = CommandType.StoredProcedure
                    trackingCm.CommandText = "VALSAVIK_TreeMeasurementsColumns"
                    ' Sets _projectTreeTracking, or throws, which makes Fetch and therefore
                    ' GetProject fail.
                    FetchTreeTrackingMethod(trackingCm)

                End Using

            End Using

            ' Uses the projectID argument rather than _ProjectID; each collection opens its own
            ' connection.
            _ProjectPeriods = ProjectPeriods.GetProjectPeriods(_Controller, projectID)
            _ProjectPlots = ProjectPlots.GetProjectPlots(_Controller, projectID)
            ' Cleared last so a freshly loaded project counts as existing and unchanged even
            ' though its fields were just written.
            _isDirty = False
            _isNew = False
        End Sub

        ''' <summary>
        ''' Builds a bit mask from the column names returned by the stored procedure and accepts
        ''' only a mask with exactly one tracking bit. For example, rows TreeClass and an unrelated
        ''' column give 2, which selects Class. Rows TreeHistory and TreeStatus give 1 Or 4 = 5,
        ''' which throws.
        ''' </summary>
        Private Sub FetchTreeTrackingMethod(trackingCm As OleDb.OleDbCommand)

            ' Distinct powers of two, so each name sets its own bit and OR-ing a name twice
            ' changes nothing.
            Dim TREETRACKED_HISTORY As Byte = 1
            Dim TREETRACKED_CLASS As Byte = 2
            Dim TREETRACKED_STATUS As Byte = 4

            Dim ColumnTrackingMethod As Byte = 0

            Using dr As OleDb.OleDbDataReader = trackingCm.ExecuteReader()

                While dr.Read()

                    ' The comparisons below use String.Equals, which is ordinal and
                    ' case-sensitive, so a name differing only in case sets no bit.
                    Dim columnName As String = dr.GetString(dr.GetOrdinal("ColumnName"))

                    ' Build byte value representing status of tree tracking method fields.
                    If columnName.Equals("TreeHistory") Then
                        ColumnTrackingMethod = (ColumnTrackingMethod Or TREETRACKED_HISTORY)
                    ElseIf columnName.Equals("TreeClass") Then
                        ColumnTrackingMethod = (ColumnTrackingMethod Or TREETRACKED_CLASS)
                    ElseIf columnName.Equals("TreeStatus") Then
                        ColumnTrackingMethod = (ColumnTrackingMethod Or TREETRACKED_STATUS)
                    End If

                End While

            End Using

            ' If a system implementation did not change data in the database, this next block of code SHOULD NOT generate an error.
            ' Otherwise, it is likely that an error in the data needs to be fixed.
            Select Case ColumnTrackingMethod
                ' The exception propagates out of Fetch and the constructor, so no Project object
                ' is returned.
                Case 0 ' There are no fields for tracking trees in projects. System implementation must change data in database.
                    Throw New Exception("No tree lifecycle tracking method fields found.")
                Case 1 ' When bit flip is for only 0000001 (or decimal 1), we are tracking tree history since the flag was "flipped" for only TREETRACKED_HISTORY.
                    _projectTreeTracking = TreeTrackingType.History
                Case 2 ' When bit flip is for only 0000010 (or decimal 2), we are tracking tree class since the flag was "flipped" for only TREETRACKED_CLASS.
                    _projectTreeTracking = TreeTrackingType.Class
                Case 3 ' When bit flip is for (exclusively) 0000011 (or decimal 3), we have both TREETRACKED_HISTORY and TREETRACKED_CLASS flags flipped.
                    Throw New Exception("Tree history and tree class tracking method fields found. Only one allowed.")
                Case 4 ' When bit flip is for only 0000100 (or decimal 4), we are tracking tree status since the flag was "flipped" for only TREETRACKED_STATUS.
                    _projectTreeTracking = TreeTrackingType.Status
                Case 5 ' When bit flip is for exclusively 0000101 (or decimal 5), we have both TREETRACKED_HISTORY and TREETRACKED_STATUS flags flipped.
                    Throw New Exception("Tree history and tree status tracking method fields found. Only one allowed.")
                Case 6 ' When bit flip is for exclusively 0000110 (or decimal 6), we have both TREETRACKED_CLASS and TREETRACKED_STATUS flags flipped.
                    Throw New Exception("Tree class and tree status tracking method fields found. Only one allowed.")
                Case 7 ' When bit flip is for exclusively 0000111 (or decimal 7), we have TREETRACKED_HISTORY, TREETRACKED_CLASS and TREETRACKED_STATUS flags flipped.
                    Throw New Exception("Tree history, class and status tracking method fields found. Only one allowed.")
                Case Else
                    Return
            End Select

        End Sub

        ''' <summary>
        ''' The dirty flag and the rule re-check happen before the event, so handlers already see
        ''' the updated IsDirty and BrokenErrorChecks.
        ''' </summary>
        Private Sub OnPropertyChanged(ByVal fieldname As String)
            _isDirty = True
            ErrorCheckRules.CheckRules(fieldname)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(fieldname))
        End Sub

        Private Function ProjectExists(projectID As Guid) As Boolean

            Dim exists As Boolean = False

            Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)

                cn.Open()

                Using cm As OleDb.OleDbCommand = cn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "VALSAVIK_ProjectExists"
                    cm.Parameters.AddWithValue("ProjectID", projectID)

                    Dim queryResult As Integer = CInt(cm.ExecuteScalar())
                    exists = queryResult > 0
                End Using

            End Using

            Return exists

        End Function

    End Class
End Namespace
