Imports System.Data.OleDb
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Core.Rules

Namespace Rules
''' <summary>
''' The enabled rules of one table (AppTables.TableName), in sequence order, each with its
''' enabled conditions as givens.
''' </summary>
Public Class CFIValidationRules
    Inherits ValidationRules

    ''' <summary>
    ''' The connection opened here serves the whole tree. Every nested list of conditions loads
    ''' during this call, through the private constructor, and the connection closes only when the
    ''' top level returns.
    ''' </summary>
    Public Sub New(ByVal connectionString As String, ByVal tableName As String, ByVal indent As Integer)
        Using cn As New OleDbConnection(connectionString)
            cn.Open()
            Load(cn, tableName, Guid.Empty, indent)
        End Using
    End Sub

    ''' <summary>
    ''' Used only for givens. It reads from the caller's connection, which is already open, and does
    ''' not close it.
    ''' </summary>
    Private Sub New(ByVal cn As OleDbConnection, ByVal tableName As String, ByVal parentRuleID As Guid, ByVal indent As Integer)
        Load(cn, tableName, parentRuleID, indent)
    End Sub

    Private Sub Load(ByVal cn As OleDbConnection, ByVal tableName As String, ByVal parentRuleID As Guid, ByVal indent As Integer)
        Me.Indent = indent
        Me.RuleList = New ValidationRulesData
        Dim ruleRows As New List(Of Object())
        Using cmd As OleDbCommand = cn.CreateCommand
            cmd.CommandType = CommandType.Text
            ' The INNER JOINs drop any rule whose column or table has no row, and rules with
            ' RuleEnabled false are left out. Only rules whose ParentRuleID equals the given
            ' parentRuleID are read.
            cmd.CommandText = "PARAMETERS TableName Text ( 255 ), ParentRuleID Guid; " &
                "SELECT ValidationRules.ID AS RuleID, ValidationRules.TypeID, AppColumns.ColumnName, ValidationRules.ApplicablePeriods, ValidationRules.CheckValue, ValidationRules.ValidationNumber, ValidationRules.CustomValidationMessage " &
                "FROM (ValidationRules INNER JOIN AppColumns ON ValidationRules.ColumnID = AppColumns.ID) INNER JOIN AppTables ON AppColumns.TableID = AppTables.ID " &
                "WHERE (((AppTables.TableName)=[TableName]) AND ((ValidationRules.ParentRuleID)=[ParentRuleID]) AND ((ValidationRules.RuleEnabled)=True)) " &
                "ORDER BY ValidationRules.ValidationSequenceNumber; "
            ' These are added in the order of the PARAMETERS clause, because OleDb binds by
            ' position.
            cmd.Parameters.AddWithValue("TableName", tableName)
            cmd.Parameters.AddWithValue("ParentRuleID", parentRuleID)
            Using dr As OleDbDataReader = cmd.ExecuteReader()
                While dr.Read
                    ' Each row holds RuleID at 0, TypeID at 1, ColumnName at 2, ApplicablePeriods
                    ' at 3, CheckValue at 4, ValidationNumber at 5 and CustomValidationMessage at
                    ' 6.
                    Dim row(dr.FieldCount - 1) As Object
                    dr.GetValues(row)
                    ruleRows.Add(row)
                End While
            End Using
        End Using

        ' The reader is closed before the conditions and code lists are read on the same
        ' connection.
        For Each row As Object() In ruleRows
            ' A TypeID that CreateStrategy cannot map gives Nothing, and that rule is skipped
            ' without an error.
            Dim strategy As IValidationStrategy = CreateStrategy(CType(CInt(row(1)), ValidationType))
            If strategy Is Nothing Then Continue For
            Dim ruleID As Guid = CType(row(0), Guid)
            ' The constructor args take the columns in the order field name, check value (4),
            ' validation number (5) and applicable periods (3); they are not in column order.
            Dim args As New ValidationRuleConstructorArgs(cn, ruleID, CStr(row(2)), TextOf(row(4)), TextOf(row(5)), TextOf(row(3)))
            Dim rule As New CFIValidationRule(args, TextOf(row(6)))
            rule.ValidationStrategy = strategy
            rule.Indent = indent
            If TypeOf strategy Is InCodeListStrategy Then CType(strategy, InCodeListStrategy).LoadCodes(cn, tableName)
            ' Recursion goes one level deeper for each rule. For example, a rule read at indent 0
            ' gets its conditions at indent 1, and their conditions at indent 2. It stops at a
            ' rule with no enabled children.
            rule.Givens = New CFIValidationRules(cn, tableName, ruleID, indent + 1)
            Me.RuleList.Add(rule)
        Next
    End Sub

    ''' <summary>
    ''' The module's own strategies for code lists and trends; the others come from the rule list.
    ''' Nothing for an unknown type.
    ''' </summary>
    Private Function CreateStrategy(ByVal checkType As ValidationType) As IValidationStrategy
        Select Case checkType
            Case ValidationType.CodeList
                Return New InCodeListStrategy
            Case ValidationType.IncreasingTrend
                Return New IncreasingTrendStrategy
            Case ValidationType.PastValueList
                Return New PastTrendStrategy
            Case Else
                ' RuleList is set in Load before any call to this method, so the fallback always
                ' has a list to ask.
                Return Me.RuleList.CreateStrategy(checkType)
        End Select
    End Function

    ''' <summary>
    ''' For example, DBNull gives "" and a stored value of 2010 gives "2010".
    ''' </summary>
    Private Shared Function TextOf(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
        Return value.ToString
    End Function

End Class
End Namespace
