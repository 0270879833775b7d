' Stand-in for System.Data.OleDb / the Jet 4.0 engine, which Mono lacks: the connection opens the
' SQLite file named by Data Source in "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=<file>.mdb" and
' hands the work to SQLite through Mono.Data.Sqlite.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Inherits DbConnection

        Private _ConnectionString As String = String.Empty
        Friend Sqlite As SqliteConnection

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(JetConversion))
            SqliteFunction.RegisterFunction(GetType(JetYear))
        End Sub

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            _ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _ConnectionString
            End Get
            Set(value As String)
                _ConnectionString = value
            End Set
        End Property

        Private Function Setting(key As String) As String
            Dim builder As New DbConnectionStringBuilder With {.ConnectionString = _ConnectionString}
            Dim value As Object = Nothing
            If builder.TryGetValue(key, value) Then Return CStr(value)
            Return String.Empty
        End Function

        Public ReadOnly Property Provider As String
            Get
                Return Setting("Provider")
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return Setting("Data Source")
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' This gives SQLite's version, and on a closed connection it fails on the null SQLite
        ''' connection, where System.Data.OleDb throws InvalidOperationException.
        ''' </summary>
        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Sqlite.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If Sqlite Is Nothing Then Return ConnectionState.Closed
                Return Sqlite.State
            End Get
        End Property

        ''' <summary>
        ''' Like Jet, refuses a file that does not exist or is not a database (here: an SQLite 3 file).
        ''' </summary>
        Public Overrides Sub Open()
            Dim path = DataSource
            If Not File.Exists(path) Then Throw New OleDbException(String.Format("Could not find file '{0}'.", path))
            Dim header(15) As Byte
            Using stream = File.OpenRead(path)
                stream.Read(header, 0, header.Length)
            End Using
            If Global.System.Text.Encoding.ASCII.GetString(header) <> "SQLite format 3" & ChrW(0) Then
                Throw New OleDbException(String.Format("Unrecognized database format '{0}'.", path))
            End If
            ' Jet lets one connection write while another still reads (a process list saves its
            ' items as it goes); SQLite does so in write-ahead-log mode.
            Sqlite = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = path}.ConnectionString & ";Journal Mode=WAL")
            ' Opening a connection that is already open opens another SQLite connection here,
            ' instead of throwing InvalidOperationException as System.Data.OleDb does.
            Sqlite.Open()
        End Sub

        Public Overrides Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Dispose()
            Sqlite = Nothing
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand(String.Empty, Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            ' The isolation level is ignored, and the transaction returned is SQLite's rather than
            ' an OleDbTransaction.
            Return Sqlite.BeginTransaction()
        End Function

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

    End Class

    Public Class OleDbException
        Inherits DbException

        Friend Sub New(message As String, Optional inner As Exception = Nothing)
            MyBase.New(message, inner)
        End Sub

    End Class

End Namespace
