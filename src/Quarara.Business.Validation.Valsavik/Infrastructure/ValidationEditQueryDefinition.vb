Imports System.Text
Imports Quarara.Business.Validation.Core.Infrastructure

Namespace Infrastructure
    ''' <summary>
    ''' Access SQL for the ValidationRules table. OleDb binds parameters by position, so each
    ''' PARAMETERS clause lists them in the order Validation and ValidationCollection add them.
    ''' The lists join AppColumns and AppTables for the column name and table ID; the two ID
    ''' columns come back as ValidationRules.ID and AppTables.ID.
    ''' </summary>
    Public Class ValidationEditQueryDefinition
        Implements IQueryDefinition

        ''' <summary>
        ''' The column order is fixed, and ListText and ChildListText both use it, so either query
        ''' gives a reader the same fifteen columns in the same places; adding or moving a column
        ''' here changes both lists.
        ''' </summary>
        Private Const SELECT_RULES As String = "SELECT ValidationRules.ID, ValidationRules.ProjectID, ValidationRules.TypeID, ValidationRules.ParentRuleID, ValidationRules.ColumnID, AppColumns.ColumnName, AppTables.ID, ValidationRules.ApplicablePeriods, ValidationRules.RuleEnabled, ValidationRules.Negate, ValidationRules.CheckValue, ValidationRules.ValidationNumber, ValidationRules.ValidationSequenceNumber, ValidationRules.ValidationDescription, ValidationRules.CustomValidationMessage "
        ''' <summary>
        ''' The LEFT JOINs keep a rule whose ColumnID has no AppColumns row, or whose column has no
        ''' AppTables row; that rule comes back with a null ColumnName and table ID. Access needs
        ''' the parentheses around the first join before it can chain a second one.
        ''' </summary>
        Private Const FROM_RULES As String = "FROM (ValidationRules LEFT JOIN AppColumns ON ValidationRules.ColumnID = AppColumns.ID) LEFT JOIN AppTables ON AppColumns.TableID = AppTables.ID "

        ''' <summary>
        ''' The INSERT takes its values from a SELECT with no FROM, so it adds exactly one row built
        ''' from the thirteen parameters.
        ''' </summary>
        Public Function CreateText() As String Implements IQueryDefinition.CreateText
            Dim sb As New StringBuilder
            ' The declared types are Guid, Long, Bit, Short and Text(255). Values must be added in
            ' this order, from ID through CustomValidationMessage.
            sb.AppendLine("PARAMETERS [ID] Guid, ProjectID Guid, TypeID Long, ParentRuleID Guid, ColumnID Guid, ApplicablePeriods Text ( 255 ), RuleEnabled Bit, Negate Bit, CheckValue Text ( 255 ), ValidationNumber Text ( 255 ), ValidationSequenceNumber Short, ValidationDescription Text ( 255 ), CustomValidationMessage Text ( 255 ); ")
            sb.AppendLine("INSERT INTO ValidationRules ( ID, ProjectID, TypeID, ParentRuleID, ColumnID, ApplicablePeriods, RuleEnabled, Negate, CheckValue, ValidationNumber, ValidationSequenceNumber, ValidationDescription, CustomValidationMessage ) ")
            ' The Expr aliases only name the computed columns. The INSERT column list takes them
            ' by position, so the thirteenth expression fills CustomValidationMessage.
            sb.AppendLine("SELECT [ID] AS Expr1, [ProjectID] AS Expr2, [TypeID] AS Expr3, [ParentRuleID] AS Expr4, [ColumnID] AS Expr5, [ApplicablePeriods] AS Expr6, [RuleEnabled] AS Expr7, [Negate] AS Expr8, [CheckValue] AS Expr9, [ValidationNumber] AS Expr10, [ValidationSequenceNumber] AS Expr11, [ValidationDescription] AS Expr12, [CustomValidationMessage] AS Expr13; ")
            Return sb.ToString
        End Function

        Public Function RetrieveText() As String Implements IQueryDefinition.RetrieveText
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' The PARAMETERS clause is the same as in CreateText, so one parameter list filled in the
        ''' same order serves both queries. ID is still bound first even though it is used only in
        ''' the WHERE clause.
        ''' </summary>
        Public Function UpdateText() As String Implements IQueryDefinition.UpdateText
            Dim sb As New StringBuilder
            sb.AppendLine("PARAMETERS [ID] Guid, ProjectID Guid, TypeID Long, ParentRuleID Guid, ColumnID Guid, ApplicablePeriods Text ( 255 ), RuleEnabled Bit, Negate Bit, CheckValue Text ( 255 ), ValidationNumber Text ( 255 ), ValidationSequenceNumber Short, ValidationDescription Text ( 255 ), CustomValidationMessage Text ( 255 ); ")
            sb.AppendLine("UPDATE ValidationRules SET ValidationRules.ProjectID = [ProjectID], ValidationRules.TypeID = [TypeID], ValidationRules.ParentRuleID = [ParentRuleID], ValidationRules.ColumnID = [ColumnID], ValidationRules.ApplicablePeriods = [ApplicablePeriods], ValidationRules.RuleEnabled = [RuleEnabled], ValidationRules.Negate = [Negate], ValidationRules.CheckValue = [CheckValue], ValidationRules.ValidationNumber = [ValidationNumber], ValidationRules.ValidationSequenceNumber = [ValidationSequenceNumber], ValidationRules.ValidationDescription = [ValidationDescription], ValidationRules.CustomValidationMessage = [CustomValidationMessage] ")
            ' An ID with no matching row updates nothing and raises no error, so a caller cannot
            ' tell an insert was needed from this query alone.
            sb.AppendLine("WHERE (((ValidationRules.ID)=[ID])); ")
            Return sb.ToString
        End Function

        ''' <summary>
        ''' The single parameter is declared as ValidationID rather than ID. Only its position
        ''' counts, so any one Guid value bound to it selects the row.
        ''' </summary>
        Public Function DeleteText() As String Implements IQueryDefinition.DeleteText
            Dim sb As New StringBuilder
            sb.AppendLine("PARAMETERS ValidationID Guid; ")
            ' In Access, naming a field after DELETE still removes whole rows; the field only
            ' marks which table the rows come from.
            sb.AppendLine("DELETE ValidationRules.ID ")
            sb.AppendLine("FROM ValidationRules ")
            sb.AppendLine("WHERE (((ValidationRules.ID)=[ValidationID])); ")
            Return sb.ToString
        End Function

        Public Function PurgeText() As String Implements IQueryDefinition.PurgeText
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Every rule of the project, conditions included.
        ''' </summary>
        Public Function ListText() As String Implements IQueryDefinition.ListText
            ' No ParentRuleID filter is applied. Rules with the same ValidationSequenceNumber come
            ' back in no set order.
            Dim sb As New StringBuilder
            sb.AppendLine("PARAMETERS ProjectID Guid; ")
            sb.AppendLine(SELECT_RULES)
            sb.AppendLine(FROM_RULES)
            sb.AppendLine("WHERE (((ValidationRules.ProjectID)=[ProjectID])) ")
            sb.AppendLine("ORDER BY ValidationRules.ValidationSequenceNumber; ")
            Return sb.ToString
        End Function

        ''' <summary>
        ''' The conditions of one rule.
        ''' </summary>
        Public Function ChildListText() As String
            ' This method is not part of IQueryDefinition, so a caller reaches it only through
            ' this class. It binds ProjectID first and ParentRuleID second.
            Dim sb As New StringBuilder
            sb.AppendLine("PARAMETERS ProjectID Guid, ParentRuleID Guid; ")
            sb.AppendLine(SELECT_RULES)
            sb.AppendLine(FROM_RULES)
            sb.AppendLine("WHERE (((ValidationRules.ProjectID)=[ProjectID]) AND ((ValidationRules.ParentRuleID)=[ParentRuleID])) ")
            sb.AppendLine("ORDER BY ValidationRules.ValidationSequenceNumber; ")
            Return sb.ToString
        End Function

    End Class
End Namespace
