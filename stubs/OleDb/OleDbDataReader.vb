' Stand-in for System.Data.OleDb / the Jet 4.0 engine, which Mono lacks: reads SQLite results
' through Mono.Data.Sqlite and gives each column the .NET type Jet gives its declared type
' (GUID -> Guid, BIT -> Boolean, SHORT -> Int16, LONG -> Int32, SINGLE -> Single, ...).
Imports System.Data.Common
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbDataReader
        Inherits DbDataReader

        ' Declared types Mono.Data.Sqlite reads as Int64 or Double; GUID, BIT, DATETIME, DOUBLE,
        ' CURRENCY and the text types it already reads as Jet does.
        Private Shared ReadOnly JetTypes As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase) From {
            {"SHORT", GetType(Short)}, {"SMALLINT", GetType(Short)},
            {"LONG", GetType(Integer)}, {"INTEGER", GetType(Integer)}, {"COUNTER", GetType(Integer)},
            {"BYTE", GetType(Byte)}, {"SINGLE", GetType(Single)}, {"REAL", GetType(Single)}}

        Private ReadOnly _Reader As SqliteDataReader
        Private ReadOnly _Command As SqliteCommand
        Private _Names As String()

        Friend Sub New(reader As SqliteDataReader, command As SqliteCommand)
            _Reader = reader
            _Command = command
        End Sub

        Private Function JetType(ordinal As Integer) As Type
            Dim declared = _Reader.GetDataTypeName(ordinal).Split("("c)(0).Trim()
            Dim result As Type = Nothing
            JetTypes.TryGetValue(declared, result)
            Return result
        End Function

        ''' <summary>
        ''' Jet names a column whose name occurs more than once in the result "Table.Column".
        ''' </summary>
        Private Function Names() As String()
            If _Names Is Nothing Then
                Dim count As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
                ReDim _Names(_Reader.FieldCount - 1)
                For i = 0 To _Names.Length - 1
                    _Names(i) = _Reader.GetName(i)
                    count(_Names(i)) = If(count.ContainsKey(_Names(i)), count(_Names(i)), 0) + 1
                Next
                Dim schema As DataTable = Nothing
                For i = 0 To _Names.Length - 1
                    If count(_Names(i)) > 1 Then
                        If schema Is Nothing Then schema = _Reader.GetSchemaTable()
                        Dim table = Convert.ToString(schema.Rows(i)("BaseTableName"))
                        If table <> String.Empty Then _Names(i) = table & "." & _Names(i)
                    End If
                Next
            End If
            Return _Names
        End Function

        Public Overrides Function GetName(ordinal As Integer) As String
            Return Names()(ordinal)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Dim ordinal = Array.FindIndex(Names(), Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
            If ordinal < 0 Then Throw New IndexOutOfRangeException(name)
            Return ordinal
        End Function

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Dim value = _Reader.GetValue(ordinal)
            Dim type = JetType(ordinal)
            If type Is Nothing OrElse TypeOf value Is DBNull Then Return value
            Return Convert.ChangeType(value, type, CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return If(JetType(ordinal), _Reader.GetFieldType(ordinal))
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Dim count = Math.Min(values.Length, FieldCount)
            For i = 0 To count - 1
                values(i) = GetValue(i)
            Next
            Return count
        End Function

        ''' <summary>
        ''' Text that holds a GUID is accepted too, whereas System.Data.OleDb throws
        ''' InvalidCastException for a value that is not a Guid.
        ''' </summary>
        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Dim value = GetValue(ordinal)
            If TypeOf value Is Guid Then Return CType(value, Guid)
            Return New Guid(CStr(value))
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Dim value = GetValue(ordinal)
            If TypeOf value Is String Then Return Date.Parse(CStr(value), CultureInfo.InvariantCulture)
            Return Convert.ToDateTime(value, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' This and the other typed getters convert whatever the column holds, so GetString gives
        ''' an empty string for DBNull; System.Data.OleDb throws InvalidCastException for null or
        ''' for a value not already of the requested type.
        ''' </summary>
        Public Overrides Function GetString(ordinal As Integer) As String
            Return Convert.ToString(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return GetString(ordinal)(0)
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return _Reader.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return _Reader.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            ' This gives the column type as declared in SQLite, rather than the OLE DB type name
            ' that System.Data.OleDb gives.
            Return _Reader.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return _Reader.IsDBNull(ordinal)
        End Function

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return _Reader.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return _Reader.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return _Reader.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return _Reader.RecordsAffected
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides Function Read() As Boolean
            Return _Reader.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            _Names = Nothing
            Return _Reader.NextResult()
        End Function

        Public Overrides Function GetEnumerator() As Collections.IEnumerator
            Return New DbEnumerator(Me)
        End Function

        Public Overrides Sub Close()
            _Reader.Close()
            _Command.Dispose()
        End Sub

    End Class

End Namespace
