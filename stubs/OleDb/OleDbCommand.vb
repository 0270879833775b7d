' Stand-in for System.Data.OleDb / the Jet 4.0 engine, which Mono lacks: commands translate their
' Jet SQL (JetSql.vb) and hand it to SQLite through Mono.Data.Sqlite. Parameters are bound by
' position, as OleDb does; a stored procedure is the saved query of that name, read from the
' SavedQueries table of the database file.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' The transaction set here is kept but never handed to the SQLite command, whereas
    ''' System.Data.OleDb refuses to run a command without it while its connection has a pending
    ''' local transaction.
    ''' </summary>
    Public Class OleDbCommand
        Inherits DbCommand

        Private ReadOnly _Parameters As New OleDbParameterCollection
        Private _Running As SqliteCommand

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Overrides Property CommandText As String
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource
        Public Shadows Property Connection As OleDbConnection
        Protected Overrides Property DbTransaction As DbTransaction

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return Connection
            End Get
            Set(value As DbConnection)
                Connection = CType(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return _Parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _Parameters
            End Get
        End Property

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter
        End Function

        ''' <summary>
        ''' Prepare does nothing here, whereas in System.Data.OleDb it needs an open connection and
        ''' prepares the statement on the provider.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Public Overrides Sub Cancel()
            If _Running IsNot Nothing Then _Running.Cancel()
        End Sub

        Public Overrides Function ExecuteNonQuery() As Integer
            Using cm = Translated()
                Return Run(Function() cm.ExecuteNonQuery())
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using dr = ExecuteReader()
                If dr.Read() Then Return dr.GetValue(0)
            End Using
            Return Nothing
        End Function

        Public Shadows Function ExecuteReader(Optional behavior As CommandBehavior = CommandBehavior.Default) As OleDbDataReader
            Dim cm = Translated()
            Try
                Return New OleDbDataReader(Run(Function() cm.ExecuteReader(behavior)), cm)
            Catch
                cm.Dispose()
                Throw
            End Try
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        ''' <summary>
        ''' The SQLite command for this command's text (or saved query), with the parameters that
        ''' text refers to bound by position.
        ''' </summary>
        Private Function Translated() As SqliteCommand
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("The command needs an open connection.")
            End If
            Dim jet = CommandText
            If CommandType = CommandType.StoredProcedure Then jet = SavedQuery(CommandText)
            Dim used As New Dictionary(Of Integer, String)
            Dim cm = Connection.Sqlite.CreateCommand()
            cm.CommandText = JetSql.Translate(jet, used)
            For Each parameter In used
                If parameter.Key >= _Parameters.Count Then
                    cm.Dispose()
                    Throw New OleDbException("No value given for one or more required parameters.")
                End If
                cm.Parameters.AddWithValue("@p" & parameter.Key, JetSql.Stored(_Parameters(parameter.Key).Value, parameter.Value))
            Next
            _Running = cm
            Return cm
        End Function

        Private Function SavedQuery(name As String) As String
            Using cm = Connection.Sqlite.CreateCommand()
                cm.CommandText = "SELECT SQL FROM SavedQueries WHERE Name = @name COLLATE NOCASE"
                cm.Parameters.AddWithValue("@name", name)
                Dim sql = Run(Function() cm.ExecuteScalar())
                If sql Is Nothing OrElse TypeOf sql Is DBNull Then
                    Throw New OleDbException(String.Format("Cannot find the input table or query '{0}'.", name))
                End If
                Return CStr(sql)
            End Using
        End Function

        ''' <summary>
        ''' SQLite's errors reach callers as OleDbException, as Jet's do.
        ''' </summary>
        Private Shared Function Run(Of T)(work As Func(Of T)) As T
            Try
                Return work()
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

    End Class

    Public Class OleDbParameter
        Inherits DbParameter

        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        ''' <summary>
        ''' OleDbType, DbType and Value are unlinked in this stub, and no type is inferred from the
        ''' value; in System.Data.OleDb, setting one type sets the other, and an unset type follows
        ''' the value's type.
        ''' </summary>
        Public Property OleDbType As OleDbType
        Public Overrides Property DbType As DbType = DbType.Object
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
            DbType = DbType.Object
        End Sub

    End Class

    Public Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly _Items As New List(Of OleDbParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Dim parameter As New OleDbParameter(parameterName, value)
            _Items.Add(parameter)
            Return parameter
        End Function

        Public Overloads Function Add(parameterName As String, oleDbType As OleDbType) As OleDbParameter
            Dim parameter As New OleDbParameter(parameterName, Nothing) With {.OleDbType = oleDbType}
            _Items.Add(parameter)
            Return parameter
        End Function

        ''' <summary>
        ''' This accepts a null item, or one that another collection already holds;
        ''' System.Data.OleDb throws ArgumentNullException or ArgumentException for those.
        ''' </summary>
        Public Overrides Function Add(value As Object) As Integer
            _Items.Add(CType(value, OleDbParameter))
            Return _Items.Count - 1
        End Function

        Public Overrides Sub AddRange(values As Array)
            For Each value In values
                Add(value)
            Next
        End Sub

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return _Items
            End Get
        End Property

        Public Overrides Sub Clear()
            _Items.Clear()
        End Sub

        Public Overrides Function Contains(value As Object) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(_Items, Collections.ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As Collections.IEnumerator
            Return _Items.GetEnumerator()
        End Function

        Public Overrides Function IndexOf(value As Object) As Integer
            Return _Items.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return _Items.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            _Items.Insert(index, CType(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(value As Object)
            _Items.Remove(CType(value, OleDbParameter))
        End Sub

        Public Overrides Sub RemoveAt(index As Integer)
            _Items.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(parameterName As String)
            _Items.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return _Items(index)
        End Function

        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            ' A name not in the collection gives ArgumentOutOfRangeException from the list here
            ' and in the other by-name members, where System.Data.OleDb throws
            ' IndexOutOfRangeException.
            Return _Items(IndexOf(parameterName))
        End Function

        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            _Items(index) = CType(value, OleDbParameter)
        End Sub

        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            _Items(IndexOf(parameterName)) = CType(value, OleDbParameter)
        End Sub

    End Class

    ''' <summary>
    ''' Only four of the library's members are defined, with the library's values.
    ''' </summary>
    Public Enum OleDbType
        [Single] = 4
        [Date] = 7
        Guid = 72
        VarWChar = 202
    End Enum

End Namespace
