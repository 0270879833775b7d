Imports Quarara.Business.Core
Imports System.Text

Namespace ProjectManagement
    Partial Public Class AgencyQueryDefinition
        Implements IQueryDefinition

#Region "Interface Methods"

        ''' <summary>
        ''' Inserts one Agencies row from parameters through a SELECT with no FROM. Values are bound
        ''' in this declared order, whatever names the caller gives them.
        ''' </summary>
        Public Function CreateText() As String Implements IQueryDefinition.CreateText
            Dim SqlBuilder As New StringBuilder
            Dim sqlStr As String

            ' Agency.DoInsertUpdate binds eight values in this order: AgencyID, RegionID,
            ' AgencyCode, AgencyName, Created, Updated, UpdUser, RetrievalID. Adding, removing or
            ' reordering a declaration here shifts every later value into the wrong column.
            SqlBuilder.AppendLine("PARAMETERS AgencyID Guid, " &
"RegionID Short, " &
"AgencyCode Text ( 255 ), " &
"AgencyName Text ( 255 ), " &
"Created DateTime, " &
"UpdatedDate DateTime, " &
"UpdUser Text ( 255 ), " &
"RetrievalID Short; ")
            SqlBuilder.AppendLine("INSERT INTO Agencies ( AgencyID, RegionID, AgencyCode, AgencyName, Created, Updated, UpdUser, RetrievalID ) ")
            ' The Expr aliases are only labels; values fill the INSERT columns by position, so
            ' [UpdatedDate] lands in Updated and [Created] in Created.
            SqlBuilder.AppendLine("SELECT [AgencyID] AS Expr1, [RegionID] AS Expr2, [AgencyCode] AS Expr3, [AgencyName] AS Expr4, [Created] AS Expr5, [UpdatedDate] AS Expr6, [UpdUser] AS Expr7, [RetrievalID] AS Expr8; ")

            sqlStr = SqlBuilder.ToString
            Return sqlStr
        End Function

        Public Function RetrieveText() As String Implements IQueryDefinition.RetrieveText
            Dim SqlBuilder As New StringBuilder
            Dim sqlStr As String

            SqlBuilder.AppendLine("PARAMETERS AgencyID Guid; ")
            ' Agency.Fetch looks these columns up by name with GetOrdinal, so renaming or aliasing
            ' any of them makes that lookup throw.
            SqlBuilder.AppendLine("SELECT Agencies.AgencyID, Agencies.RegionID, Agencies.AgencyCode, Agencies.AgencyName, Agencies.Created, Agencies.Updated, Agencies.UpdUser, Agencies.RetrievalID ")
            SqlBuilder.AppendLine("FROM Agencies ")
            ' Fetch binds one value for this single parameter and uses only the first row it
            ' reads.
            SqlBuilder.AppendLine("WHERE (((Agencies.AgencyID)=[AgencyID])); ")

            sqlStr = SqlBuilder.ToString
            Return sqlStr
        End Function

        ''' <summary>
        ''' AgencyID is declared first although the WHERE clause uses it last. Values are bound in
        ''' declaration order, so the key is added first.
        ''' </summary>
        Public Function UpdateText() As String Implements IQueryDefinition.UpdateText
            Dim SqlBuilder As New StringBuilder
            Dim sqlStr As String

            SqlBuilder.AppendLine("PARAMETERS AgencyID Guid, " &
"RegionID Short, " &
"AgencyCode Text ( 255 ), " &
"AgencyName Text ( 255 ), " &
"Created DateTime, " &
"UpdatedDate DateTime, " &
"UpdUser Text ( 255 ), " &
"RetrievalID Short; ")
            ' The key is never rewritten. Created is always overwritten with whatever value is
            ' bound, and a key that matches no row changes nothing.
            SqlBuilder.AppendLine("UPDATE Agencies SET Agencies.RegionID = [RegionID], Agencies.AgencyCode = [AgencyCode], Agencies.AgencyName = [AgencyName], Agencies.Created = [Created], Agencies.Updated = [UpdatedDate], Agencies.UpdUser = [UpdUser], Agencies.RetrievalID = [RetrievalID] ")
            SqlBuilder.AppendLine("WHERE (((Agencies.AgencyID)=[AgencyID])); ")

            sqlStr = SqlBuilder.ToString
            Return sqlStr
        End Function

        ''' <summary>
        ''' Removes the row outright, whereas the tree Delete query only sets a flag.
        ''' </summary>
        Public Function DeleteText() As String Implements IQueryDefinition.DeleteText
            Dim SqlBuilder As New StringBuilder
            Dim sqlStr As String

            SqlBuilder.AppendLine("PARAMETERS AgencyID Guid; ")
            ' In Access SQL, a field named after DELETE does not narrow the statement to that
            ' field; each matching record is removed whole.
            SqlBuilder.AppendLine("DELETE Agencies.AgencyID ")
            SqlBuilder.AppendLine("FROM Agencies ")
            SqlBuilder.AppendLine("WHERE (((Agencies.AgencyID)=[AgencyID])); ")

            sqlStr = SqlBuilder.ToString
            Return sqlStr
        End Function

        Public Function PurgeText() As String Implements IQueryDefinition.PurgeText
            Throw New NotImplementedException
        End Function

        Public Function ListText() As String Implements IQueryDefinition.ListText
            Throw New NotImplementedException
        End Function

#End Region

#Region "Other Methods"

        ''' <summary>
        ''' Returns the matching AgencyID row, or no rows when the agency is absent.
        ''' </summary>
        Public Function AgencyExists() As String
            Dim SqlBuilder As New StringBuilder
            Dim sqlStr As String

            ' A single key parameter, so a caller binds exactly one value, the AgencyID to look
            ' for.
            SqlBuilder.AppendLine("PARAMETERS AgencyID Guid; ")
            ' Only the key is selected, so a match yields one column holding the same AgencyID
            ' that was passed in.
            SqlBuilder.AppendLine("SELECT Agencies.AgencyID ")
            SqlBuilder.AppendLine("FROM Agencies ")
            SqlBuilder.AppendLine("WHERE (((Agencies.AgencyID)=[AgencyID])); ")

            sqlStr = SqlBuilder.ToString

            Return sqlStr
        End Function

#End Region

    End Class
End Namespace
