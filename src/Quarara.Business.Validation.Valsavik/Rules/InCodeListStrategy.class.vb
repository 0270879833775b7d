' Passes a value only if it appears in a code list loaded from VALSAVIK_FieldCodes for the rule's
' field and a given table name. LoadCodes must run before Validate, because the list starts empty
' and every value fails until codes are loaded. Each outcome also writes a result description onto
' the owning rule.
Imports Quarara.Business.Validation.Core.Rules
Imports System.Data.Common

Namespace Rules
Public Class InCodeListStrategy
    Inherits ValidationStrategy

    Const THIS_NAME As String = "InCodeList"

    ''' <summary>
    ''' Maps each code to its label, sorted by code, with one entry per code.
    ''' </summary>
    Private CodeList As SortedDictionary(Of String, String)


    Public Sub New()
        MyBase.New(THIS_NAME)
        CodeList = New SortedDictionary(Of String, String)
    End Sub

    Private Shared Function QuoteSql(value As String) As String
        ' Doubles single quotes so values can sit inside the quoted SQL literals, and Nothing
        ' becomes an empty string.
        Return If(value, String.Empty).Replace("'", "''")
    End Function

    Public Sub LoadCodes(cn As DbConnection, dataTable As String)
        Dim rule As IValidationRule = Me.Context
        Using cmd As DbCommand = cn.CreateCommand
            cmd.CommandType = CommandType.Text
            cmd.CommandText = "SELECT ColumnName, Code, CodeLabel FROM VALSAVIK_FieldCodes WHERE TableName = '" & QuoteSql(dataTable) & "' AND ColumnName = '" & QuoteSql(rule.FieldName) & "'"
            Using rdr As DbDataReader = cmd.ExecuteReader()
                While rdr.Read()
                    If (Not rdr.IsDBNull(rdr.GetOrdinal("Code"))) Then
                        ' Duplicate codes keep the first label read, and rows with a null Code are
                        ' skipped.
                        If (Not CodeList.ContainsKey(rdr.GetString(rdr.GetOrdinal("Code")))) Then
                            CodeList.Add(rdr.GetString(rdr.GetOrdinal("Code")), rdr.GetString(rdr.GetOrdinal("CodeLabel")))
                        End If
                    End If
                End While
            End Using
        End Using
        rule = Nothing
    End Sub

    Public Overrides Function Validate(target As Object, ByVal value As String) As Boolean
        Dim rule As IValidationRule = Me.Context

        ' Values the rule deems uncheckable fail, with NullMessage shown in place of the value.
        If rule.Checkable(value) Then
            If CodeList.ContainsKey(value) Then
                rule.SetResultDescription(String.Format("{0} code {1}-{2} in code list. {3}", rule.FieldName, CodeList(value), value, rule.CustomValidationMessage))
                Return True
            Else
                rule.SetResultDescription(String.Format("{0} code {1} not in code list. {2}", rule.FieldName, value, rule.CustomValidationMessage))
                Return False
            End If
        Else
            rule.SetResultDescription(String.Format("{0} code {1} not in code list. {2}", rule.FieldName, Me.NullMessage, rule.CustomValidationMessage))
            Return False
        End If

    End Function

End Class
End Namespace
