' Stand-in for System.Data.OleDb / the Jet 4.0 engine, which Mono lacks: turns the Jet SQL the
' program gives into SQL that SQLite (through Mono.Data.Sqlite) runs the same way, and stores
' parameter values as the project database keeps them (GUID as upper-case text, dates as
' 'yyyy-MM-dd HH:mm:ss', Yes/No as 1/0).
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSql

        Private Const GuidPattern As String = "[0-9A-Fa-f]{8}-[0-9A-Fa-f]{4}-[0-9A-Fa-f]{4}-[0-9A-Fa-f]{4}-[0-9A-Fa-f]{12}"
        Private Const Name As String = "(?:\[[^\]]+\]|\w+)"
        Private Const WholeNumberTypes As String = "Byte|TinyInt|Integer1|Short|SmallInt|Integer2|Integer|Int|Long|Integer4|Counter|AutoIncrement"
        Private Const Options As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

        ''' <summary>
        ''' Returns the SQLite text for a Jet statement. Parameters become @p0, @p1 ... numbered by
        ''' their position among the command's parameters (the order of the PARAMETERS clause, or of
        ''' the ? marks without one); used receives each number the text refers to, with the type the
        ''' PARAMETERS clause declares for it.
        ''' </summary>
        Friend Shared Function Translate(jet As String, used As Dictionary(Of Integer, String)) As String
            Dim literals As New List(Of String)
            Dim brackets As New List(Of String)
            Dim declared As New List(Of String)
            Dim types As New List(Of String)

            ' String literals and [names] are set aside so that nothing below reads their contents.
            Dim sql = Regex.Replace(jet, "'(?:[^']|'')*'", Function(m) Hold(literals, ChrW(1), Literal(m.Value.Substring(1, m.Length - 2).Replace("''", "'"))))
            sql = Regex.Replace(sql, "^\s*PARAMETERS\s+([^;]*);", Function(m)
                                                                       For Each declaration In m.Groups(1).Value.Split(","c)
                                                                           Dim parts = Regex.Match(declaration, "^\s*(\[[^\]]*\]|\S+)\s*(\w*)")
                                                                           declared.Add(Bare(parts.Groups(1).Value))
                                                                           types.Add(parts.Groups(2).Value)
                                                                       Next
                                                                       Return String.Empty
                                                                   End Function, Options)
            Dim unmasked = sql
            sql = Regex.Replace(unmasked, "\[([^\]]*)\]",
                                Function(m)
                                    Dim index = declared.FindIndex(Function(d) String.Equals(d, m.Groups(1).Value, StringComparison.OrdinalIgnoreCase))
                                    Dim qualified = Regex.IsMatch(unmasked.Substring(0, m.Index), "[.!]\s*$") OrElse Regex.IsMatch(unmasked.Substring(m.Index + m.Length), "^\s*[.!]")
                                    If index < 0 OrElse qualified Then Return Hold(brackets, ChrW(2), m.Value)
                                    Return Parameter(index, types(index), used)
                                End Function)
            Dim position = 0
            sql = Regex.Replace(sql, "\?", Function(m)
                                               position += 1
                                               Return Parameter(position - 1, String.Empty, used)
                                           End Function)

            ' [Table]![Column] is Table.Column; {guid {...}} and {...} are GUID literals; True/Yes
            ' and False/No are 1 and 0; a name that starts with a digit needs brackets.
            sql = Regex.Replace(sql, "(?<=[\w\u0002])!(?=[\w\u0002])", ".")
            sql = Regex.Replace(sql, "\{(?:guid\s*\{)?(" & GuidPattern & ")\}\}?", Function(m) Hold(literals, ChrW(1), Literal(m.Groups(1).Value)), Options)
            sql = Regex.Replace(sql, "(?<![\w.])(True|Yes|False|No)\b", Function(m) If(Regex.IsMatch(m.Value, "^(True|Yes)$", Options), "1", "0"), Options)
            sql = Regex.Replace(sql, "(?<![\w.])\d+[A-Za-z_]\w*", Function(m) If(Regex.IsMatch(m.Value, "^\d+e\d*$", Options), m.Value, "[" & m.Value & "]"))
            sql = Restore(sql, ChrW(2), brackets)

            sql = Regex.Replace(sql, "^\s*DELETE\s+(?!FROM\b).*?\bFROM\b", "DELETE FROM", Options)
            ' Jet index names belong to their table; SQLite's to the database: index X on T is T_X.
            sql = Regex.Replace(sql, "^\s*DROP\s+INDEX\s+(" & Name & ")\s+ON\s+(" & Name & ")", Function(m) "DROP INDEX [" & Bare(m.Groups(2).Value) & "_" & Bare(m.Groups(1).Value) & "]", Options)
            sql = Regex.Replace(sql, "^\s*CREATE\s+(UNIQUE\s+)?INDEX\s+(" & Name & ")\s+ON\s+(" & Name & ")", Function(m) "CREATE " & m.Groups(1).Value & "INDEX [" & Bare(m.Groups(3).Value) & "_" & Bare(m.Groups(2).Value) & "] ON " & m.Groups(3).Value, Options)
            ' Jet compares text without regard to case.
            If Regex.IsMatch(sql, "^\s*CREATE\s+TABLE\b", Options) Then
                sql = Regex.Replace(sql, "\b(TEXT|MEMO|CHAR|VARCHAR)\b(\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE", Options)
            End If
            sql = Update(sql)
            Return Restore(sql, ChrW(1), literals)
        End Function

        ''' <summary>
        ''' SQLite takes the columns of SET items without their table. Jet's update through a join,
        ''' UPDATE a INNER JOIN b ON c SET b.x = ... WHERE w, becomes UPDATE b SET x = ... FROM a
        ''' WHERE (c) AND (w): the table the SET items name is updated from the others. SET items
        ''' of several tables give one such statement per table, in the order the tables first
        ''' appear among the SET items; a later one sees the values the earlier ones wrote.
        ''' </summary>
        Private Shared Function Update(sql As String) As String
            Dim m = Regex.Match(sql, "^\s*UPDATE\s+(?<tables>.+?)\s+SET\s+(?<set>.+?)(?:\s+WHERE\s+(?<where>.+?))?\s*;?\s*$", Options)
            If Not m.Success Then Return sql
            Dim assignmentsOf As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
            Dim target As String = Nothing
            For Each item In SplitTopLevel(m.Groups("set").Value)
                Dim assignment = Regex.Match(item, "^\s*(?:(?<table>" & Name & ")\s*\.\s*)?(?<rest>.+)$", Options)
                Dim table = Bare(assignment.Groups("table").Value)
                If target Is Nothing OrElse table <> String.Empty Then target = table
                If Not assignmentsOf.ContainsKey(target) Then assignmentsOf.Add(target, New List(Of String))
                assignmentsOf(target).Add(assignment.Groups("rest").Value.Trim())
            Next
            Dim statements As New List(Of String)
            For Each table In assignmentsOf
                statements.Add(Update(sql, m, table.Key, table.Value))
            Next
            Return String.Join("; ", statements)
        End Function

        Private Shared Function Update(sql As String, m As Match, target As String, assignments As List(Of String)) As String
            Dim where = If(m.Groups("where").Success, " WHERE " & m.Groups("where").Value, String.Empty)
            If Not Regex.IsMatch(m.Groups("tables").Value, "\bINNER\s+JOIN\b", Options) Then
                Return "UPDATE " & m.Groups("tables").Value & " SET " & String.Join(", ", assignments) & where
            End If
            Dim tables As New List(Of String)
            Dim conditions As New List(Of String)
            Dim isCondition = False
            For Each part In Regex.Split(m.Groups("tables").Value, "\b(INNER\s+JOIN|ON)\b", Options)
                If Regex.IsMatch(part, "^(INNER\s+JOIN|ON)$", Options) Then
                    isCondition = part.Equals("ON", StringComparison.OrdinalIgnoreCase)
                ElseIf isCondition Then
                    conditions.Add(Balanced(part.Trim()))
                Else
                    tables.Add(part.Trim(" "c, "("c, ")"c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf))
                End If
            Next
            If m.Groups("where").Success Then conditions.Add(m.Groups("where").Value)
            Dim targetTable = tables.Find(Function(t) Bare(Regex.Match(t, Name & "$").Value).Equals(target, StringComparison.OrdinalIgnoreCase))
            If targetTable Is Nothing Then Return sql
            tables.Remove(targetTable)
            Return "UPDATE " & targetTable & " SET " & String.Join(", ", assignments) & " FROM " & String.Join(", ", tables) &
                " WHERE (" & String.Join(") AND (", conditions) & ")"
        End Function

        ''' <summary>
        ''' Drops the parentheses of an enclosing join that cling to an ON condition.
        ''' </summary>
        Private Shared Function Balanced(text As String) As String
            While text.EndsWith(")") AndAlso text.Split(")"c).Length > text.Split("("c).Length
                text = text.Substring(0, text.Length - 1).TrimEnd()
            End While
            While text.StartsWith("(") AndAlso text.Split("("c).Length > text.Split(")"c).Length
                text = text.Substring(1).TrimStart()
            End While
            Return text
        End Function

        Private Shared Function SplitTopLevel(text As String) As List(Of String)
            Dim items As New List(Of String)
            Dim depth = 0
            Dim start = 0
            For i = 0 To text.Length - 1
                Select Case text(i)
                    Case "("c : depth += 1
                    Case ")"c : depth -= 1
                    Case ","c
                        If depth = 0 Then
                            items.Add(text.Substring(start, i - start))
                            start = i + 1
                        End If
                End Select
            Next
            items.Add(text.Substring(start))
            Return items
        End Function

        Private Shared Function Parameter(index As Integer, type As String, used As Dictionary(Of Integer, String)) As String
            used(index) = type
            Return "@p" & index
        End Function

        Private Shared Function Bare(name As String) As String
            Return name.Trim("["c, "]"c)
        End Function

        Private Shared Function Hold(store As List(Of String), mark As Char, text As String) As String
            store.Add(text)
            Return mark & (store.Count - 1) & mark
        End Function

        Private Shared Function Restore(sql As String, mark As Char, store As List(Of String)) As String
            Return Regex.Replace(sql, mark & "(\d+)" & mark, Function(m) store(CInt(m.Groups(1).Value)))
        End Function

        ''' <summary>
        ''' A value as the project database stores it. Text that is a GUID (with or without braces)
        ''' is kept as the GUID, so it matches the stored GUIDs as Jet's GUID comparison does; text
        ''' given for a parameter declared DateTime or a number type, and any value for one declared Bit,
        ''' is converted to that type first, as Jet does (text that is a number is a date serial: -1 is
        ''' 1899-12-29); text that is no number, '' included, is refused for a number type, as Jet refuses it.
        ''' </summary>
        Friend Shared Function Stored(value As Object, Optional declaredType As String = "") As Object
            Dim parsed As Date
            Dim serial As Double
            If TypeOf value Is String AndAlso Regex.IsMatch(declaredType, "^(DateTime|Date)$", Options) Then
                If Double.TryParse(CStr(value), NumberStyles.Float, CultureInfo.InvariantCulture, serial) Then
                    value = Date.FromOADate(serial)
                ElseIf Date.TryParse(CStr(value), parsed) Then
                    value = parsed
                End If
            End If
            If TypeOf value Is String AndAlso Regex.IsMatch(declaredType, "^(" & WholeNumberTypes & "|Single|Real|Float4|IEEESingle|Double|Float|Float8|IEEEDouble|Number|Currency|Money|Decimal|Numeric|Dec)$", Options) Then
                If Not Double.TryParse(CStr(value), NumberStyles.Float, CultureInfo.InvariantCulture, serial) Then Throw New OleDbException("Data type mismatch in criteria expression.")
                value = If(Regex.IsMatch(declaredType, "^(" & WholeNumberTypes & ")$", Options), CObj(CLng(serial)), serial)
            End If
            If value IsNot Nothing AndAlso Not TypeOf value Is DBNull AndAlso Regex.IsMatch(declaredType, "^(Bit|YesNo)$", Options) Then value = CBool(value)
            If value Is Nothing Then Return DBNull.Value
            If TypeOf value Is Guid Then Return CType(value, Guid).ToString("D").ToUpperInvariant()
            If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            If TypeOf value Is Boolean Then Return If(CBool(value), 1, 0)
            If TypeOf value Is Single OrElse TypeOf value Is Decimal Then Return Convert.ToDouble(value, CultureInfo.InvariantCulture)
            If TypeOf value Is [Enum] Then Return Convert.ToInt64(value, CultureInfo.InvariantCulture)
            If TypeOf value Is String Then
                Dim guid = Regex.Match(CStr(value), "^\{?(" & GuidPattern & ")\}?$")
                If guid.Success Then Return guid.Groups(1).Value.ToUpperInvariant()
            End If
            Return value
        End Function

        Private Shared Function Literal(text As String) As String
            Return "'" & CStr(Stored(text)).Replace("'", "''") & "'"
        End Function

    End Class

    ''' <summary>
    ''' Jet's CInt and CLng: a number (or numeric text) rounded half to even.
    ''' </summary>
    <SqliteFunction(Name:="CINT", Arguments:=1, FuncType:=FunctionType.Scalar)>
    <SqliteFunction(Name:="CLNG", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetConversion
        Inherits SqliteFunction

        Public Overrides Function Invoke(args() As Object) As Object
            If TypeOf args(0) Is DBNull Then Return args(0)
            Return CLng(Math.Round(Convert.ToDouble(args(0), CultureInfo.InvariantCulture)))
        End Function

    End Class

    ''' <summary>
    ''' Jet's Year of a stored date.
    ''' </summary>
    <SqliteFunction(Name:="YEAR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetYear
        Inherits SqliteFunction

        Public Overrides Function Invoke(args() As Object) As Object
            If TypeOf args(0) Is DBNull Then Return args(0)
            Return CLng(Date.Parse(CStr(args(0)), CultureInfo.InvariantCulture).Year)
        End Function

    End Class

End Namespace
