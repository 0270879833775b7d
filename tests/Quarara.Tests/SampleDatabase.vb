Imports Mono.Data.Sqlite

''' <summary>
''' Makes project databases as tools/make-sample-db.sh does: the business layer's schema and the
''' sample data set in a new SQLite file (the Jet stand-in's project database).
''' </summary>
Public Module SampleDatabase

    Public ReadOnly SampleProjectID As New Guid("0F8FAD5B-D9CB-469F-A165-70867728950E")

    Public Function SchemaFolder() As String
        Dim root = New DirectoryInfo(TestContext.CurrentContext.TestDirectory)
        While Not Directory.Exists(Path.Combine(root.FullName, "src", "Quarara.Business.Valsavik"))
            root = root.Parent
        End While
        Return Path.Combine(root.FullName, "src", "Quarara.Business.Valsavik", "Schema")
    End Function

    ''' <summary>
    ''' A new sample project database in the temp folder; the caller deletes it.
    ''' </summary>
    Public Function Create(Optional scripts As String() = Nothing) As String
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".mdb")
        Using cn As New SqliteConnection("Data Source=" & file)
            cn.Open()
            For Each script In If(scripts, {"ProjectDatabase.sql", "SampleData.sql"})
                Using cm = cn.CreateCommand()
                    cm.CommandText = IO.File.ReadAllText(Path.Combine(SchemaFolder(), script))
                    cm.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return file
    End Function

    ''' <summary>
    ''' The first value a query gives on a project database the program may have open: in WAL mode, as
    ''' the program's connections keep it (another mode would wait for them).
    ''' </summary>
    Public Function Scalar(file As String, sql As String) As Object
        Using cn As New SqliteConnection("Data Source=" & file & ";Journal Mode=WAL")
            cn.Open()
            Using cm = cn.CreateCommand()
                cm.CommandText = sql
                Return cm.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Function JetConnectionString(file As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & file
    End Function

End Module
