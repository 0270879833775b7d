' Represents one row of a central Projects table, where each row names a project's own data store
' by a provider name and a connection string. Loading copies the stored columns, then opens that
' data store to read region, agency, reservation, type and description. Edits to stored fields
' raise PropertyChanged and mark the item dirty, and Remove marks it deleted. Save then deletes,
' inserts or updates the row in the central table whose provider and connection string are passed
' in, not in the item's own store. _originalID keeps the key as stored, so an update can change
' ID.
Imports System.Data.Common
Imports System.ComponentModel

Public Class ProjectNavigatorItem
  Implements INotifyPropertyChanged
  ' Events
  ' =================================================================
  Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged


  ' Class member variables
  ' =================================================================
  Private _ID As String = String.Empty
  ''' <summary>
  ''' The ID under which the row is currently stored in the central Projects table.
  ''' </summary>
  Private _originalID As String = String.Empty
  ''' <summary>
  ''' These four, together with the ID, are the only columns read from and written to the central
  ''' Projects table.
  ''' </summary>
  Private _AppModule As String = String.Empty
  Private _NetProvider As String = String.Empty
  Private _DataStoreConnectionString As String = String.Empty
  Private _ErrorCheckingModule As String = String.Empty

  ''' <summary>
  ''' Read from the project's own store by FetchProjectInfo and never saved, so their setters raise
  ''' no event and don't touch the dirty flag.
  ''' </summary>
  Private _RegionName As String = String.Empty
  Private _AgencyName As String = String.Empty
  Private _ReservationName As String = String.Empty
  Private _ProjectTypeID As Integer
  Private _ProjectName As String = String.Empty


  ''' <summary>
  ''' The result of the most recent connection test. CheckConnection overwrites it, and reading
  ''' CanConnect runs that test.
  ''' </summary>
  Private _canConnect As Boolean = False

  Private _isDeleted As Boolean = False
  Private _isDirty As Boolean = False
  Private _isNew As Boolean = True


  ' Public properties
  ' =================================================================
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
      ' Nothing is stored as an empty string, so the field is never null and Equals can't fail.
      ' Assigning an equal value raises no event and leaves the dirty flag as it was.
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

  ''' <summary>
  ''' Set NetProvider first. With an empty provider, the connection test fails, so no ID or details
  ''' are fetched.
  ''' </summary>
  Public Property DataStoreConnectionString() As String
    Get
      Return _DataStoreConnectionString
    End Get
    Set(ByVal value As String)
      If value Is Nothing Then value = String.Empty
      If Not _DataStoreConnectionString.Equals(value) Then
        _DataStoreConnectionString = value
        ' A changed connection string is tested at once. If the store opens, the ID and details
        ' are reloaded before listeners are told. Open failures are absorbed, but errors in the
        ' follow-up queries leave this setter.
        CheckConnection()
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

  ''' <summary>
  ''' Each read opens a fresh connection, so it costs a round trip and can give a different answer
  ''' from one read to the next.
  ''' </summary>
  Public ReadOnly Property CanConnect() As Boolean
    Get
      CheckConnection()
      Return _canConnect
    End Get
  End Property

  Public ReadOnly Property IsDeleted() As Boolean
    Get
      Return _isDeleted
    End Get
  End Property

  Public ReadOnly Property IsDirty() As Boolean
    Get
      Return _isDirty
    End Get
  End Property

  Public ReadOnly Property IsNew() As Boolean
    Get
      Return _isNew
    End Get
  End Property

  ''' <summary>
  ''' Tests reachability first, then requires a non-empty ID, AppModule, NetProvider and connection
  ''' string. ErrorCheckingModule may be empty. Example: the store opens but GetProjectID returned
  ''' null, so ID stays empty and the item is invalid.
  ''' </summary>
  Public ReadOnly Property IsValid() As Boolean
    Get
      If Not CanConnect Then Return False
      If String.IsNullOrEmpty(ID) Then Return False
      If String.IsNullOrEmpty(AppModule) Then Return False
      If String.IsNullOrEmpty(NetProvider) Then Return False
      If String.IsNullOrEmpty(DataStoreConnectionString) Then Return False

      Return True
    End Get
  End Property

  ' Class constructors
  ' =================================================================
  Friend Sub New()

  End Sub

  ''' <summary>
  ''' Reads the reader's current row, so the caller must already have called Read.
  ''' </summary>
  Friend Sub New(ByVal dr As DbDataReader)
    Fetch(dr)

  End Sub


  ' Public methods
  ' =================================================================
  Public Sub MarkConnectable()
    ' Lasts only until the next CanConnect read or CheckConnection call replaces it with a real
    ' test.
    _canConnect = True
  End Sub

  Public Sub MarkUnConnectable()
    _canConnect = False
  End Sub

  ''' <summary>
  ''' Picks at most one action. A stored item marked deleted is deleted, a new valid item that isn't
  ''' deleted is inserted, and a stored dirty valid item is updated. Any other case, such as new and
  ''' deleted, or dirty but unreachable, is left alone and raises no error.
  ''' </summary>
  Public Sub Save(ByVal dbnetprovidertype As String, ByVal dbconnectionstring As String)
    If IsDeleted AndAlso Not IsNew Then
      Delete(dbnetprovidertype, dbconnectionstring)

    ElseIf IsNew AndAlso Not IsDeleted AndAlso IsValid Then
      Insert(dbnetprovidertype, dbconnectionstring)
    ElseIf Not IsNew AndAlso IsDirty AndAlso IsValid Then
      Update(dbnetprovidertype, dbconnectionstring)
    End If

  End Sub

  Public Sub Remove()
    ' Only sets the flag. The row stays in the table until Save runs.
    _isDeleted = True

  End Sub

  ' Private methods / functions
  ' =================================================================
  Private Sub CheckConnection()
    ' Assumes success and lets a failed Open clear the flag. The connection is disposed at once,
    ' since only reachability matters. An empty provider counts as unconnectable without any
    ' attempt. Errors from GetFactory or from assigning the connection string are not caught.
    Dim dbp As DbProviderFactory = Nothing
    Dim dbc As DbConnection = Nothing
    If Not String.IsNullOrEmpty(_NetProvider) Then
      dbp = DbProviderFactories.GetFactory(_NetProvider)
      dbc = dbp.CreateConnection()
      dbc.ConnectionString = _DataStoreConnectionString
      _canConnect = True
      Using dbc
        Try
          dbc.Open()
        Catch ex As Exception
          _canConnect = False
        End Try
      End Using
    Else
      _canConnect = False
    End If

  End Sub

  ''' <summary>
  ''' Runs the store's GetProjectID procedure and reads only the first row. A null ProjectID keeps
  ''' the current ID.
  ''' </summary>
  Private Sub FetchProjectIDAndInfo()
    Dim dbp As DbProviderFactory = Nothing
    Dim dbc As DbConnection = Nothing
    dbp = DbProviderFactories.GetFactory(_NetProvider)
    dbc = dbp.CreateConnection()
    dbc.ConnectionString = _DataStoreConnectionString

    Using dbc
      dbc.Open()
      Using cm As DbCommand = dbc.CreateCommand
        cm.CommandType = CommandType.StoredProcedure
        cm.CommandText = "GetProjectID"
        Using dr As DbDataReader = cm.ExecuteReader
          dr.Read()
          With dr
            If Not .IsDBNull(.GetOrdinal("ProjectID")) Then
              ' Guid.ToString gives the hyphenated form, which is then stored in upper case.
              _ID = .GetGuid(.GetOrdinal("ProjectID")).ToString.ToUpper
            End If
          End With
        End Using
      End Using
    End Using
    ' The details are read on a second connection, after the first has been closed.
    FetchProjectInfo()
  End Sub

  ''' <summary>
  ''' Fields are set directly, so no events fire. The item ends clean and not new even when its
  ''' store can't be reached and the details stay empty.
  ''' </summary>
  Private Sub Fetch(ByVal dr As DbDataReader)

    With dr
      If Not .IsDBNull(.GetOrdinal("ID")) Then _ID = .GetString(.GetOrdinal("ID"))
      If Not .IsDBNull(.GetOrdinal("AppModule")) Then _AppModule = .GetString(.GetOrdinal("AppModule"))
      If Not .IsDBNull(.GetOrdinal("NetProvider")) Then _NetProvider = .GetString(.GetOrdinal("NetProvider"))
      If Not .IsDBNull(.GetOrdinal("DataStoreConnectionString")) Then _DataStoreConnectionString = .GetString(.GetOrdinal("DataStoreConnectionString"))
      If Not .IsDBNull(.GetOrdinal("ErrorCheckingModule")) Then _ErrorCheckingModule = .GetString(.GetOrdinal("ErrorCheckingModule"))
    End With
    ' Taken before any store query, so it is the key exactly as it appears in Projects.
    _originalID = _ID

    CheckConnection()
    If CanConnect Then FetchProjectInfo()

    _isDirty = False
    _isNew = False

  End Sub

  ''' <summary>
  ''' Runs GetProjectInformation with no parameters and copies the non-null columns from each row.
  ''' With several rows, the last non-null value wins, and with none, the fields keep their old
  ''' values.
  ''' </summary>
  Private Sub FetchProjectInfo()

    Dim dbp As DbProviderFactory = Nothing
    Dim dbc As DbConnection = Nothing
    dbp = DbProviderFactories.GetFactory(_NetProvider)
    dbc = dbp.CreateConnection()
    dbc.ConnectionString = _DataStoreConnectionString


    Using dbc
      dbc.Open()
      Using cm As DbCommand = dbc.CreateCommand
        cm.CommandType = CommandType.StoredProcedure
        cm.CommandText = "GetProjectInformation"

        Using dr As DbDataReader = cm.ExecuteReader
          While dr.Read()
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
  ''' The command text is set here, while the parameters and the execution come from DoInsertUpdate.
  ''' </summary>
  Private Sub Insert(ByVal dbnetprovidertype As String, ByVal dbconnectionstring As String)
    Dim dbp As DbProviderFactory = DbProviderFactories.GetFactory(dbnetprovidertype)
    Dim dbc As DbConnection = dbp.CreateConnection
    dbc.ConnectionString = dbconnectionstring
    Using dbc
      dbc.Open()

      Using cm As DbCommand = dbc.CreateCommand
        cm.CommandType = CommandType.Text

        Dim s1 As String = "INSERT INTO Projects"
        Dim s2 As String = "(ID, AppModule, NetProvider, DataStoreConnectionString, ErrorCheckingModule)"
        Dim s3 As String = "VALUES (@ID,@AppModule,@NetProvider,@DataStoreConnectionString,@ErrorCheckingModule)"
        cm.CommandText = String.Format("{0} {1} {2}", s1, s2, s3)

        DoInsertUpdate(cm)

      End Using
    End Using
  End Sub

  ''' <summary>
  ''' The WHERE clause matches on _originalID. Example: an item loaded as "A" whose store now
  ''' reports "B" rewrites the "A" row with ID "B".
  ''' </summary>
  Private Sub Update(ByVal dbnetprovidertype As String, ByVal dbconnectionstring As String)
    Dim dbp As DbProviderFactory = DbProviderFactories.GetFactory(dbnetprovidertype)
    Dim dbc As DbConnection = dbp.CreateConnection
    dbc.ConnectionString = dbconnectionstring
    Using dbc
      dbc.Open()

      Using cm As DbCommand = dbc.CreateCommand
        cm.CommandType = CommandType.Text

        Dim s1 As String = "UPDATE Projects"
        Dim s2 As String = "SET ID = @ID, AppModule = @AppModule, NetProvider = @NetProvider, DataStoreConnectionString = @DataStoreConnectionString, ErrorCheckingModule = @ErrorCheckingModule"
        Dim s3 As String = "WHERE (Projects.ID = @OriginalID)"
        cm.CommandText = String.Format("{0} {1} {2}", s1, s2, s3)

        Dim p As DbParameter = cm.CreateParameter
        p.ParameterName = "@OriginalID"
        p.DbType = DbType.String
        p.Value = _originalID
        cm.Parameters.Add(p)

        DoInsertUpdate(cm)

      End Using
    End Using

  End Sub

  ''' <summary>
  ''' Binds the five stored fields by name on top of any parameters already on the command. The
  ''' flags and _originalID change only after ExecuteNonQuery returns, so a failed write leaves the
  ''' item new or dirty.
  ''' </summary>
  Private Sub DoInsertUpdate(ByVal cm As DbCommand)
    Dim p As DbParameter = Nothing
    With cm
      .CommandType = CommandType.Text
      p = .CreateParameter
      p.ParameterName = "@ID"
      p.DbType = DbType.String
      p.Value = _ID
      .Parameters.Add(p)

      p = .CreateParameter
      p.ParameterName = "@AppModule"
      p.DbType = DbType.String
      p.Value = _AppModule
      .Parameters.Add(p)

      p = .CreateParameter
      p.ParameterName = "@NetProvider"
      p.DbType = DbType.String
      p.Value = _NetProvider
      .Parameters.Add(p)

      p = .CreateParameter
      p.ParameterName = "@DataStoreConnectionString"
      p.DbType = DbType.String
      p.Value = _DataStoreConnectionString
      .Parameters.Add(p)

      p = .CreateParameter
      p.ParameterName = "@ErrorCheckingModule"
      p.DbType = DbType.String
      p.Value = _ErrorCheckingModule
      .Parameters.Add(p)

      .ExecuteNonQuery()
    End With

    _isDirty = False
    _isNew = False
    _originalID = _ID

  End Sub

  ''' <summary>
  ''' Matches the row on the current _ID. _isDeleted stays set afterwards, which the collection
  ''' relies on to drop the item.
  ''' </summary>
  Private Sub Delete(ByVal dbnetprovidertype As String, ByVal dbconnectionstring As String)
    Dim dbp As DbProviderFactory = DbProviderFactories.GetFactory(dbnetprovidertype)
    Dim dbc As DbConnection = dbp.CreateConnection()

    Dim p As DbParameter = Nothing

    dbc.ConnectionString = dbconnectionstring
    Using dbc
      dbc.Open()
      Using cm As DbCommand = dbc.CreateCommand
        cm.CommandType = CommandType.Text
        Dim s1 As String = "DELETE FROM Projects"
        Dim s2 As String = "WHERE (Projects.ID = @ID)"
        cm.CommandText = String.Format("{0} {1}", s1, s2)

        p = cm.CreateParameter
        p.ParameterName = "@ID"
        p.DbType = DbType.String
        p.Value = _ID
        cm.Parameters.Add(p)

        cm.ExecuteNonQuery()

      End Using
    End Using

    _isDirty = False
    _isNew = False

  End Sub

  Private Sub OnPropertyChanged(ByVal fieldname As String)
    ' Only AppModule, NetProvider, DataStoreConnectionString and ErrorCheckingModule come through
    ' here, so only those edits can lead to an update.
    _isDirty = True
    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(fieldname))

  End Sub

  ''' <summary>
  ''' Queries tblProjects in whatever store the arguments name. Returns True if any row matches,
  ''' without reading any values.
  ''' </summary>
  Public Shared Function Exists(ByVal dbnetprovidertype As String, ByVal dbconnectionstring As String, ByVal projectid As String) As Boolean

    Dim result As Boolean = False

    Dim dbp As DbProviderFactory = DbProviderFactories.GetFactory(dbnetprovidertype)
    Dim dbc As DbConnection = dbp.CreateConnection()

    dbc.ConnectionString = dbconnectionstring


    Using dbc
      dbc.Open()

      Using cmd As DbCommand = dbc.CreateCommand()
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT ProjectID FROM tblProjects WHERE ID=@ProjectID"
        Dim p As DbParameter = cmd.CreateParameter
        p.ParameterName = "@ProjectID"
        p.DbType = DbType.String
        p.Value = projectid
        cmd.Parameters.Add(p)

        Using dr As DbDataReader = cmd.ExecuteReader
          result = dr.HasRows
        End Using
      End Using

    End Using

    Return result

  End Function

  Private Function IsValidNetProvider() As Boolean

    Return True
  End Function

End Class
