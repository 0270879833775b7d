Imports System.Data
Imports System.Data.OleDb

''' <summary>
''' Jet rules kept by the OleDb stand-in (stubs/OleDb), run on a fresh copy of the sample project
''' database (the business layer's Schema/ProjectDatabase.sql and SampleData.sql).
''' </summary>
<TestFixture>
Public Class JetStandInTests

    ''' <summary>
    ''' Each test gets a fresh copy of the sample database; the open connection is disposed before
    ''' the file is deleted, so nothing holds the file open.
    ''' </summary>
    Private _File As String
    Private _Connection As OleDbConnection

    <SetUp>
    Public Sub CreateSampleDatabase()
        _File = SampleDatabase.Create()
        _Connection = New OleDbConnection(SampleDatabase.JetConnectionString(_File))
        _Connection.Open()
    End Sub

    <TearDown>
    Public Sub DeleteDatabase()
        _Connection.Dispose()
        File.Delete(_File)
    End Sub

    ''' <summary>
    ''' Parameters bind by position, not by name, so each value is added in order under the same
    ''' dummy name.
    ''' </summary>
    Private Function Command(sql As String, ParamArray values() As Object) As OleDbCommand
        Dim cm = _Connection.CreateCommand()
        cm.CommandText = sql
        For Each value In values
            cm.Parameters.AddWithValue("unused", value)
        Next
        Return cm
    End Function

    <Test>
    Public Sub OpenRefusesAMissingOrForeignFile()
        Dim foreign = Path.GetTempFileName()
        ' This temporary file holds text rather than a database, so Open has to fail on it, just
        ' as it does for a path that does not exist.
        File.WriteAllText(foreign, "Standard Jet DB")
        For Each source In {_File & ".missing", foreign}
            Using cn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & source)
                Assert.Throws(Of OleDbException)(Sub() cn.Open())
            End Using
        Next
        ' A failed Open must not create the missing file.
        Assert.That(File.Exists(_File & ".missing"), [Is].False)
        File.Delete(foreign)
    End Sub

    <Test>
    Public Sub ParametersClauseBindsInDeclaredOrder()
        ' The body names PeriodNumber first and ProjectID twice; the values come in declared order.
        Dim cm = Command("PARAMETERS ProjectID Guid, PeriodNumber Short; SELECT PeriodDescription FROM ProjectMeasurementPeriods " &
                         "WHERE (((ProjectMeasurementPeriods.PeriodNumber)=[PeriodNumber]) AND ((ProjectMeasurementPeriods.ProjectID)=[ProjectID])) AND [ProjectID] Is Not Null;",
                         SampleProjectID, CShort(2))
        ' Because values follow the declared order, SampleProjectID goes to ProjectID and 2 goes
        ' to PeriodNumber, and every [ProjectID] in the body gets the same value.
        Assert.That(cm.ExecuteScalar(), [Is].EqualTo("Second measurement"))
    End Sub

    <Test>
    Public Sub TextForADeclaredDateTimeIsStoredAsADate()
        ' The date is passed as text, and the declared DateTime type turns it into a date before
        ' it is stored.
        Command("PARAMETERS Updated DateTime, ProjectID Guid; UPDATE Projects SET Projects.Updated = [Updated] WHERE (((Projects.ProjectID)=[ProjectID]));",
                New Date(2015, 6, 1).ToShortDateString(), SampleProjectID).ExecuteNonQuery()
        Assert.That(Command("SELECT Updated FROM Projects").ExecuteScalar(), [Is].EqualTo(New Date(2015, 6, 1)))
    End Sub

    <Test>
    Public Sub GuidsRoundTripAndMatchGuidLiterals()
        Dim id = Guid.NewGuid()
        ' INSERT from a SELECT with no FROM stores the two parameter values as one new row.
        Command("PARAMETERS ProjectID Guid, Description Text ( 255 ); INSERT INTO Projects ( ProjectID, Description ) SELECT [ProjectID] AS Expr1, [Description] AS Expr2;",
                id, "New").ExecuteNonQuery()
        ' The {guid {...}} literal matches the stored ID, and the reader returns it as a Guid
        ' equal to the original.
        Using dr = Command("SELECT ProjectID FROM Projects WHERE ProjectID={guid {" & id.ToString() & "}}").ExecuteReader()
            Assert.That(dr.Read(), [Is].True)
            Assert.That(dr.GetValue(0), [Is].EqualTo(id))
        End Using
        ' A braced text value bound to a Guid column still finds the row.
        Assert.That(Command("SELECT Description FROM Projects WHERE ProjectID=?", "{" & id.ToString() & "}").ExecuteScalar(), [Is].EqualTo("New"))
    End Sub

    <Test>
    Public Sub YesNoColumnsReadAsBooleanAndMatchNo()
        ' Exactly one reservation has this code, so one row is updated; False is stored as No.
        Assert.That(Command("UPDATE Reservations SET Reservations.TrustReservation = ? WHERE Reservations.ReservationCode = '0pcr'", False).ExecuteNonQuery(), [Is].EqualTo(1))
        Using dr = Command("SELECT TrustReservation FROM Reservations WHERE TrustReservation = No").ExecuteReader()
            Assert.That(dr.Read(), [Is].True)
            Assert.That(dr.GetValue(0), [Is].TypeOf(Of Boolean))
            Assert.That(dr.GetBoolean(0), [Is].False)
        End Using
    End Sub

    <Test>
    Public Sub SavedQueriesRunAsStoredProceduresWithTheCommandsParameters()
        ' SavedQueries maps a name to SQL, so the command text can just be that name when
        ' CommandType is StoredProcedure.
        Command("INSERT INTO SavedQueries (Name, SQL) VALUES ('PeriodNumberOf', 'PARAMETERS PeriodID Guid; SELECT PeriodNumber FROM ProjectMeasurementPeriods WHERE ProjectPeriodID=[PeriodID];')").ExecuteNonQuery()
        ' The command's parameter binds to the saved query's PARAMETERS clause; the test expects
        ' this ID to give period number 2, returned as a Short.
        Dim cm = Command("PeriodNumberOf", New Guid("2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C"))
        cm.CommandType = CommandType.StoredProcedure
        Assert.That(cm.ExecuteScalar(), [Is].EqualTo(CShort(2)).And.TypeOf(Of Short))
        ' GetProjectInformation takes no parameters; its TypeID is expected back as an Integer.
        cm = Command("GetProjectInformation")
        cm.CommandType = CommandType.StoredProcedure
        Using dr = cm.ExecuteReader()
            Assert.That(dr.Read(), [Is].True)
            Assert.That(dr.GetValue(dr.GetOrdinal("TypeID")), [Is].EqualTo(1).And.TypeOf(Of Integer))
            Assert.That(dr.GetString(dr.GetOrdinal("ReservationName")), [Is].EqualTo("Cedar River Reservation"))
        End Using
    End Sub

    <Test>
    Public Sub UpdateThroughInnerJoinChangesTheTableOfTheSetItems()
        ' These tables exist only in this test's copy and go away with the file in TearDown.
        Command("CREATE TABLE Measured (MeasurementID GUID, MeasKey Text(255))").ExecuteNonQuery()
        Command("CREATE TABLE Calculated (CalculationID GUID, MeasKey Text(255), CalcDBH SINGLE)").ExecuteNonQuery()
        Dim id = Guid.NewGuid()
        Command("INSERT INTO Measured VALUES (?, 'P000001-01')", id).ExecuteNonQuery()
        Command("INSERT INTO Calculated VALUES (?, Null, Null)", id).ExecuteNonQuery()
        ' In Jet's UPDATE ... INNER JOIN form, only the table named in SET changes.
        ' [Measured]![MeasKey] copies the joined row's key, and the two ? values bind in order:
        ' 2.5F, then the braced ID text.
        Command("UPDATE Measured INNER JOIN Calculated ON Measured.MeasurementID = Calculated.CalculationID " &
                "SET Calculated.MeasKey = [Measured]![MeasKey], Calculated.CalcDBH = ? WHERE Calculated.CalculationID= ?",
                2.5F, "{" & id.ToString() & "}").ExecuteNonQuery()
        Using dr = Command("SELECT MeasKey, CalcDBH FROM Calculated").ExecuteReader()
            dr.Read()
            Assert.That(dr.GetString(0), [Is].EqualTo("P000001-01"))
            ' A SINGLE column reads back as Single, not Double.
            Assert.That(dr.GetValue(1), [Is].EqualTo(2.5F).And.TypeOf(Of Single))
        End Using
    End Sub

    <Test>
    Public Sub RepeatedColumnNamesAreQualifiedByTable()
        Using dr = Command("SELECT Projects.ProjectID, ProjectMeasurementPeriods.ProjectID, PeriodNumber FROM Projects INNER JOIN ProjectMeasurementPeriods ON Projects.ProjectID = ProjectMeasurementPeriods.ProjectID").ExecuteReader()
            ' A column name that appears in both tables is returned as "Table.Column", while a
            ' name that appears only once keeps its bare form.
            Assert.That(dr.GetName(0), [Is].EqualTo("Projects.ProjectID"))
            Assert.That(dr.GetOrdinal("ProjectMeasurementPeriods.ProjectID"), [Is].EqualTo(1))
            Assert.That(dr.GetOrdinal("PeriodNumber"), [Is].EqualTo(2))
        End Using
    End Sub

End Class
