' Holds one row of the central Projects table together with descriptive details read from that
' project's own data store. The collection builds items from a reader, which marks them as stored
' and clean. Setters of the stored fields mark the item dirty and raise PropertyChanged. Save
' picks Delete, Insert or Update from the IsNew, IsDeleted and IsDirty flags. Loading an item, or
' setting its DataStoreConnectionString, opens the project store to test it and, when it is
' reachable, calls stored procedures to fill in the project details. _originalID keeps the key the
' row is stored under, so Update and Delete still find the row after ID changes.
Imports System.ComponentModel

Public Class ProjectNavigatorItem
    Implements INotifyPropertyChanged

#Region "INotifyPropertyChanged Event Declaration"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "ProjectNavigatorItem Property Fields"

    ''' <summary>
    ''' Filled from the Projects row, or from GetProjectID as an upper-case GUID string; it has no
    ''' public setter.
    ''' </summary>
    Private _ID As String = String.Empty
    ''' <summary>
    ''' The ID under which the row is currently stored in the central Projects table.
    ''' </summary>
    Private _originalID As String = String.Empty
    ''' <summary>
    ''' Together with _ID, these four are the columns written to Projects; each setter turns Nothing
    ''' into an empty string.
    ''' </summary>
    Private _AppModule As String = String.Empty
    Private _NetProvider As String = String.Empty
    Private _DataStoreConnectionString As String = String.Empty
    Private _ErrorCheckingModule As String = String.Empty
    ''' <summary>
    ''' Region through project name are not stored in Projects; they are read from
    ''' GetProjectInformation, and their setters neither mark the item dirty nor raise
    ''' PropertyChanged.
    ''' </summary>
    Private _RegionName As String = String.Empty
    Private _AgencyName As String = String.Empty
    Private _ReservationName As String = String.Empty
    Private _ProjectTypeID As Integer
    Private _ProjectName As String = String.Empty

    ''' <summary>
    ''' Result of the most recent CheckConnection.
    ''' </summary>
    Private _canConnect As Boolean = False
    Private _isDeleted As Boolean = False
    Private _isDirty As Boolean = False
    ''' <summary>
    ''' True until Fetch, a successful Insert or Update, or Delete clears it.
    ''' </summary>
    Private _isNew As Boolean = True

#End Region

#Region "ProjectNavigatorItem Properties"

    Public ReadOnly Property ID() As String
        Get
            Return _ID
        End Get
    End Property

    Public Property AppModule() As String
        Get
            Return _AppModule
        End Get
        Set(ByVal value As String)
            ' A change counts only if the value differs, so assigning the same value leaves
            ' IsDirty as it was.
            If value Is Nothing Then value = String.Empty
            If Not _AppModule.Equals(value) Then
                _AppModule = value
                OnPropertyChanged("AppModule")
            End If
        End Set
    End Property

    Public Property NetProvider() As String
        Get
            Return _NetProvider
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = String.Empty
            If Not _NetProvider.Equals(value) Then
                _NetProvider = value
                OnPropertyChanged("NetProvider")
            End If
        End Set
    End Property

    Public Property DataStoreConnectionString() As String
        Get
            Return _DataStoreConnectionString
        End Get
        Set(ByVal value As String)
            ' The new string is tested with the current NetProvider, so NetProvider must be set
            ' first. Otherwise the test fails and no project details are fetched.
            If value Is Nothing Then value = String.Empty
            If Not _DataStoreConnectionString.Equals(value) Then
                _DataStoreConnectionString = value
                CheckConnection()
                ' A reachable store replaces ID and the project details with values from the new
                ' store; errors from that query propagate out of the setter, and then
                ' PropertyChanged is not raised.
                If CanConnect Then FetchProjectIDAndInfo()
                OnPropertyChanged("DataStoreConnectionString")
            End If
        End Set
    End Property

    Public Property ErrorCheckingModule() As String
        Get
            Return _ErrorCheckingModule
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = String.Empty
            If Not _ErrorCheckingModule.Equals(value) Then
                _ErrorCheckingModule = value
                OnPropertyChanged("ErrorCheckingModule")
            End If
        End Set
    End Property

    Public Property RegionName() As String
        Get
            Return _RegionName
        End Get
        Set(ByVal value As String)
            ' No change notification and no dirty mark: these values come from the project store
            ' and are not written to Projects.
            If value Is Nothing Then value = String.Empty
            If Not _RegionName.Equals(value) Then
                _RegionName = value
            End If
        End Set
    End Property

    Public Property AgencyName() As String
        Get
            Return _AgencyName
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = String.Empty
            If Not _AgencyName.Equals(value) Then
                _AgencyName = value
            End If
        End Set
    End Property

    Public Property ReservationName() As String
        Get
            Return _ReservationName
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = String.Empty
            If Not _ReservationName.Equals(value) Then
                _ReservationName = value
            End If
        End Set
    End Property

    Public Property ProjectTypeID() As Integer
        Get
            Return _ProjectTypeID
        End Get
        Set(ByVal value As Integer)
            If Not _ProjectTypeID.Equals(value) Then
                _ProjectTypeID = value
            End If
        End Set
    End Property

    Public Property ProjectName() As String
        Get
            Return _ProjectName
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = String.Empty
            If Not _ProjectName.Equals(value) Then
                _ProjectName = value
            End If
        End Set
    End Property

    Public ReadOnly Property CanConnect As Boolean
        Get
            ' Each read opens and closes a real connection, and it overwrites any MarkConnectable
            ' or MarkUnConnectable call made before it.
            CheckConnection()
            Return _canConnect
        End Get
    End Property

    Public ReadOnly Property IsDeleted As Boolean
        Get
            Return _isDeleted
        End Get
    End Property

    Public ReadOnly Property IsDirty As Boolean
        Get
            Return _isDirty
        End Get
    End Property

    Public ReadOnly Property IsNew As Boolean
        Get
            Return _isNew
        End Get
    End Property

    Public ReadOnly Property IsValid As Boolean
        Get
            ' ErrorCheckingModule is the only stored field allowed to be empty; the item also
            ' needs a reachable data store.
            Return CanConnect AndAlso
                Not String.IsNullOrEmpty(ID) AndAlso
                Not String.IsNullOrEmpty(AppModule) AndAlso
                Not String.IsNullOrEmpty(NetProvider) AndAlso
                Not String.IsNullOrEmpty(DataStoreConnectionString)
        End Get
    End Property

#End Region

#Region "ProjectNavigatorItem Constructors"

    ''' <summary>
    ''' A new item starts empty with IsNew True, so its first Save tries an Insert.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The reader must be on a row that has the five Projects columns read in Fetch.
    ''' </summary>
    Friend Sub New(ByVal dr As Common.DbDataReader)
        MyBase.New()
        Fetch(dr)
    End Sub

#End Region

#Region "ProjecNavigatorItem Public Methods"

    Public Sub MarkConnectable()
        _canConnect = True
    End Sub

    Public Sub MarkUnConnectable()
        _canConnect = False
    End Sub

    Public Sub Save(ByVal dbnetprovidertype As String, ByVal dbconnectionstring As String)
        ' Flag cases: stored and deleted deletes the row; new and not deleted inserts if valid;
        ' stored and dirty updates if valid. A new item that is also deleted, a clean stored item,
        ' or an invalid item writes nothing, and an invalid new item stays IsNew.
        If IsDeleted AndAlso Not IsNew Then
            Delete(dbnetprovidertype, dbconnectionstring)
            Exit Sub
        End If

        If IsNew AndAlso Not IsDeleted Then
            If IsValid() Then Insert(dbnetprovidertype, dbconnectionstring)
            Exit Sub
        End If

        If Not IsNew Then
            If IsDirty Then
                If IsValid() Then Update(dbnetprovidertype, dbconnectionstring)
                Exit Sub
            End If
        End If
    End Sub

    Public Sub Remove()
        ' No database work happens here; the row is deleted on the next Save.
        _isDeleted = True
    End Sub

#End Region

#Region "ProjectNavigatorItem Private Methods"

    ''' <summary>
    ''' _canConnect is set to True before Open and back to False on any exception from either.
    ''' Using closes the connection either way. Setting the connection string and Open are
    ''' guarded; errors from GetFactory reach the caller.
    ''' </summary>
    Private Sub CheckConnection()
        Dim cn As Common.DbConnection = Nothing
        ' An empty provider sets the flag to False without trying to connect.
        If Not String.IsNullOrEmpty(_NetProvider) Then
            cn = Common.DbProviderFactories.GetFactory(_NetProvider).CreateConnection
            _canConnect = True
            Using (cn)
                Try
                    cn.ConnectionString = _DataStoreConnectionString
                    cn.Open()
                Catch ex As Exception
                    _canConnect = False
                End Try
            End Using
        Else
            _canConnect = False
        End If
    End Sub

    ''' <summary>
    ''' Runs GetProjectID on the project's own store and reads only the first row. A non-null
    ''' ProjectID becomes _ID as an upper-case string, so lower-case hex letters become capitals.
    ''' _ID changes here without marking the item dirty; the setter that calls this raises
    ''' OnPropertyChanged afterward.
    ''' </summary>
    Private Sub FetchProjectIDAndInfo()
        Dim cn As Common.DbConnection = Nothing
        ' FETCH PROJECT ID
        cn = Common.DbProviderFactories.GetFactory(_NetProvider).CreateConnection
        cn.ConnectionString = _DataStoreConnectionString
        Using (cn)
            cn.Open()
            Using cm = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "GetProjectID"
                Using dr = cm.ExecuteReader
                    dr.Read()
                    If Not dr.IsDBNull(dr.GetOrdinal("ProjectID")) Then
                        _ID = dr.GetGuid(dr.GetOrdinal("ProjectID")).ToString.ToUpper
                    End If
                End Using
            End Using
        End Using

        ' FETCH PROJECT INFO
        FetchProjectInfo()
    End Sub

    ''' <summary>
    ''' Fields are written directly rather than through the setters, so no PropertyChanged is
    ''' raised, and null columns keep their empty defaults.
    ''' </summary>
    Private Sub Fetch(ByVal dr As Common.DbDataReader)
        With dr
            If Not .IsDBNull(.GetOrdinal("ID")) Then _ID = .GetString(.GetOrdinal("ID"))
            If Not .IsDBNull(.GetOrdinal("AppModule")) Then _AppModule = .GetString(.GetOrdinal("AppModule"))
            If Not .IsDBNull(.GetOrdinal("NetProvider")) Then _NetProvider = .GetString(.GetOrdinal("NetProvider"))
            If Not .IsDBNull(.GetOrdinal("DataStoreConnectionString")) Then _DataStoreConnectionString = .GetString(.GetOrdinal("DataStoreConnectionString"))
            If Not .IsDBNull(.GetOrdinal("ErrorCheckingModule")) Then _ErrorCheckingModule = .GetString(.GetOrdinal("ErrorCheckingModule"))
        End With
        ' Records the key the row is stored under, before anything can change _ID.
        _originalID = _ID
        CheckConnection()
        If CanConnect Then FetchProjectInfo()
        ' The flags are cleared last, so an item loaded from the catalog starts out clean and
        ' stored even after its details are fetched.
        _isDirty = False
        _isNew = False
    End Sub

    Private Sub FetchProjectInfo()
        Dim cn As Common.DbConnection = Nothing
        cn = Common.DbProviderFactories.GetFactory(_NetProvider).CreateConnection
        cn.ConnectionString = _DataStoreConnectionString
        Using (cn)
            cn.Open()
            Using cm = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "GetProjectInformation"
                Using dr = cm.ExecuteReader()
                    ' Every returned row overwrites the fields, so the last row's non-null values
                    ' win, and null columns keep earlier values.
                    While dr.Read
                        With dr
                            If Not .IsDBNull(.GetOrdinal("RegionName")) Then _RegionName = .GetString(.GetOrdinal("RegionName"))
                            If Not .IsDBNull(.GetOrdinal("AgencyName")) Then _AgencyName = .GetString(.GetOrdinal("AgencyName"))
                            If Not .IsDBNull(.GetOrdinal("ReservationName")) Then _ReservationName = .GetString(.GetOrdinal("ReservationName"))
                            If Not .IsDBNull(.GetOrdinal("TypeID")) Then _ProjectTypeID = .GetInt32(.GetOrdinal("TypeID"))
                            If Not .IsDBNull(.GetOrdinal("Description")) Then _ProjectName = .GetString(.GetOrdinal("Description"))
                        End With
                    End While
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The parameters name the catalog database, not this item's own data store; DoInsertUpdate
    ''' adds the five values and runs the command.
    ''' </summary>
    Private Sub Insert(ByVal dbnetprovidertype As String, ByVal dbconnectionstring As String)
        Dim cn As Common.DbConnection = Common.DbProviderFactories.GetFactory(dbnetprovidertype).CreateConnection
        cn.ConnectionString = dbconnectionstring
        Using (cn)
            cn.Open()
            Using cm = cn.CreateCommand
                cm.CommandType = CommandType.Text
                Dim cmtxt1 As String = "INSERT INTO Projects"
                Dim cmtxt2 As String = "(ID, AppModule, NetProvider, DataStoreConnectionString, ErrorCheckingModule)"
                Dim cmtxt3 As String = "VALUES (@ID,@AppModule,@NetProvider,@DataStoreConnectionString,@ErrorCheckingModule)"
                cm.CommandText = String.Format("{0} {1} {2}", cmtxt1, cmtxt2, cmtxt3)
                DoInsertUpdate(cm)
            End Using
        End Using
    End Sub

    Private Sub Update(ByVal dbnetprovidertype As String, ByVal dbconnectionstring As String)
        Dim cn As Common.DbConnection = Common.DbProviderFactories.GetFactory(dbnetprovidertype).CreateConnection
        cn.ConnectionString = dbconnectionstring
        Using (cn)
            cn.Open()
            Using cm = cn.CreateCommand
                cm.CommandType = CommandType.Text
                Dim cmtxt1 As String = "UPDATE Projects"
                Dim cmtxt2 As String = "SET ID = @ID, AppModule = @AppModule, NetProvider = @NetProvider, DataStoreConnectionString = @DataStoreConnectionString, ErrorCheckingModule = @ErrorCheckingModule"
                ' The row is matched by _originalID, so a changed ID renames the stored row
                ' instead of missing it.
                Dim cmtxt3 As String = "WHERE (Projects.ID = @OriginalID)"
                cm.CommandText = String.Format("{0} {1} {2}", cmtxt1, cmtxt2, cmtxt3)
                Dim param As Common.DbParameter = cm.CreateParameter
                param.ParameterName = "@OriginalID"
                param.DbType = DbType.String
                param.Value = _originalID
                cm.Parameters.Add(param)
                DoInsertUpdate(cm)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The flags and _originalID are updated only after ExecuteNonQuery succeeds. If it throws, the
    ''' item stays new or dirty and a later Save tries again.
    ''' </summary>
    Private Sub DoInsertUpdate(ByVal cm As Common.DbCommand)
        Dim param As Common.DbParameter = Nothing
        cm.CommandType = CommandType.Text

        With cm
            param = .CreateParameter
            param.ParameterName = "@ID"
            param.DbType = DbType.String
            param.Value = _ID
            .Parameters.Add(param)

            param = .CreateParameter
            param.ParameterName = "@AppModule"
            param.DbType = DbType.String
            param.Value = _AppModule
            .Parameters.Add(param)

            param = .CreateParameter
            param.ParameterName = "@NetProvider"
            param.DbType = DbType.String
            param.Value = _NetProvider
            .Parameters.Add(param)

            param = .CreateParameter
            param.ParameterName = "@DataStoreConnectionString"
            param.DbType = DbType.String
            param.Value = _DataStoreConnectionString
            .Parameters.Add(param)

            param = .CreateParameter
            param.ParameterName = "@ErrorCheckingModule"
            param.DbType = DbType.String
            param.Value = _ErrorCheckingModule
            .Parameters.Add(param)

            .ExecuteNonQuery()

            _isDirty = False
            _isNew = False
            _originalID = _ID

        End With
    End Sub

    Private Sub Delete(ByVal dbnetprovidertype As String, ByVal dbconnectionstring As String)
        Dim cn As Common.DbConnection = Common.DbProviderFactories.GetFactory(dbnetprovidertype).CreateConnection
        Dim param As Common.DbParameter = Nothing
        cn.ConnectionString = dbconnectionstring
        Using (cn)
            cn.Open()
            Using cm = cn.CreateCommand
                cm.CommandType = CommandType.Text
                Dim cmtxt1 As String = "DELETE FROM Projects"
                Dim cmtxt2 As String = "WHERE (Projects.ID = @ID)"
                cm.CommandText = String.Format("{0} {1}", cmtxt1, cmtxt2)
                param = cm.CreateParameter
                param.ParameterName = "@ID"
                param.DbType = DbType.String
                ' Deletes by the key the row is stored under. _isDeleted stays True so the
                ' collection drops the item after this Save.
                param.Value = _originalID
                cm.Parameters.Add(param)
                cm.ExecuteNonQuery()
            End Using
        End Using
        _isDirty = False
        _isNew = False
    End Sub

    Private Sub OnPropertyChanged(ByVal fieldname As String)
        ' Any setter change marks the item dirty, whether or not anything listens for the event.
        _isDirty = True
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(fieldname))
    End Sub

#End Region

#Region "ProjectNavigatorItem Public Shared Methods"

    ''' <summary>
    ''' Opens the given catalog database and returns True when at least one Projects row has this
    ''' ID.
    ''' </summary>
    Public Shared Function Exists(ByVal dbnetprovidertype As String, ByVal dbconnectionstring As String, ByVal projectid As String) As Boolean
        Dim cn As Common.DbConnection = Common.DbProviderFactories.GetFactory(dbnetprovidertype).CreateConnection
        Dim retval As Boolean = False
        cn.ConnectionString = dbconnectionstring
        Using (cn)
            cn.Open()
            Using cm = cn.CreateCommand
                cm.CommandType = CommandType.Text
                cm.CommandText = "SELECT ID FROM Projects WHERE (Projects.ID = @ID)"
                Dim param As Common.DbParameter = cm.CreateParameter
                param.ParameterName = "@ID"
                param.DbType = DbType.String
                param.Value = projectid
                cm.Parameters.Add(param)
                Using dr As Common.DbDataReader = cm.ExecuteReader()
                    retval = dr.HasRows
                End Using
            End Using
        End Using
        Return retval
    End Function

#End Region

#Region "ProjectNavigatorItem Private Shared Methods"

    Private Function IsValidNetProvider() As Boolean
        Return True
    End Function

#End Region

End Class
