' Builds the SQL text for the Regions table: each method returns a new string whose first line is
' a PARAMETERS clause declaring names and types, followed by the statement. Callers bind values by
' position, so the order of each PARAMETERS list fixes the order in which parameters must be
' added.
Option Explicit On
Option Strict On
Imports System.Text
Namespace ProjectManagement
    Public Class RegionQueryDefinition
        Implements IQueryDefinition

        Public Function CreateText() As String Implements IQueryDefinition.CreateText
            Dim cd As New StringBuilder
            ' Nine parameters; the eighth is named UpdatedDate while the column it fills is
            ' Updated, matched by position in the column list below.
            cd.AppendLine("PARAMETERS RegionID Guid, RegionCode Text ( 255 ), RegionName Text ( 255 ), AreaName Text ( 255 ), RegionIndex Short, Created DateTime, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Short; ")
            cd.AppendLine("INSERT INTO Regions ( RegionID, RegionCode, RegionName, AreaName, RegionIndex, Created, Updated, UpdUser, RetrievalID ) ")
            ' INSERT with a SELECT and no FROM yields exactly one row built from the parameter
            ' values; the ExprN aliases do not decide the target column, position does.
            cd.AppendLine("SELECT [RegionID] AS Expr1, [RegionCode] AS Expr2, [RegionName] AS Expr3, [AreaName] AS Expr4, [RegionIndex] AS Expr5, [Created] AS Expr6, [UpdatedDate] AS Expr7, [UpdUser] AS Expr8, [RetrievalID] AS Expr9; ")
            Return cd.ToString
        End Function

        Public Function RetrieveText() As String Implements IQueryDefinition.RetrieveText
            Dim cd As New StringBuilder
            cd.AppendLine("PARAMETERS RegionID Guid; ")
            cd.AppendLine("SELECT Regions.RegionID, Regions.RegionCode, Regions.RegionName, Regions.AreaName, Regions.RegionIndex, Regions.Created, Regions.Updated, Regions.UpdUser, Regions.RetrievalID ")
            cd.AppendLine("FROM Regions ")
            ' The bracketed [RegionID] is the declared parameter, compared with the column of the
            ' same name.
            cd.AppendLine("WHERE (((Regions.RegionID)=[RegionID])); ")
            Return cd.ToString
        End Function

        Public Function UpdateText() As String Implements IQueryDefinition.UpdateText
            Dim cd As New StringBuilder
            cd.AppendLine("PARAMETERS RegionID Guid, RegionCode Text ( 255 ), RegionName Text ( 255 ), AreaName Text ( 255 ), RegionIndex Short, Created DateTime, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Short; ")
            ' RegionID is absent from the SET list and only selects the row, so an update never
            ' changes a region's key.
            cd.AppendLine("UPDATE Regions SET Regions.RegionCode = [RegionCode], Regions.RegionName = [RegionName], Regions.AreaName = [AreaName], Regions.RegionIndex = [RegionIndex], Regions.Created = [Created], Regions.Updated = [UpdatedDate], Regions.UpdUser = [UpdUser], Regions.RetrievalID = [RetrievalID] ")
            cd.AppendLine("WHERE (((Regions.RegionID)=[RegionID])); ")
            Return cd.ToString
        End Function

        Public Function DeleteText() As String Implements IQueryDefinition.DeleteText
            Dim cd As New StringBuilder
            cd.AppendLine("PARAMETERS RegionID Guid; ")
            ' Naming a column after DELETE still removes the whole matching row.
            cd.AppendLine("DELETE Regions.RegionID ")
            cd.AppendLine("FROM Regions ")
            cd.AppendLine("WHERE (((Regions.RegionID)=[RegionID])); ")
            Return cd.ToString
        End Function

        Public Function PurgeText() As String Implements IQueryDefinition.PurgeText
            Throw New NotImplementedException
        End Function

        Public Function ListText() As String Implements IQueryDefinition.ListText
            Throw New NotImplementedException
        End Function


    End Class
End Namespace
