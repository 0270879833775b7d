' Supplies the SQL text for storing and reading tree rows and their measurement rows in an
' Access-style database, with one string per operation. Each method begins with a PARAMETERS
' clause that declares typed placeholders, followed by one statement that uses them. Nothing runs
' here: callers put the returned text on a command and bind values to it. OleDb binds parameters
' by position, so callers must add values in the order each PARAMETERS clause lists them.
Imports System.Linq
Imports Quarara.Business.Core
Imports System.Text


Namespace Inventory
    Partial Public Class TreeQueryDefinition
        Implements IQueryDefinition


        Public Function CreateText() As String Implements IQueryDefinition.CreateText
            Dim sqlBuilder As New StringBuilder
            Dim sqlStr As String

            ' CreatedDate and UpdatedDate are only parameter names; the INSERT below writes them
            ' into the Created and Updated columns.
            sqlBuilder.AppendLine("PARAMETERS TreeID Guid, " &
"PlotID Guid, " &
"PlotKey Text ( 255 ), " &
"PlotNumber Long, " &
"TreeKey Text ( 255 ), " &
"TreeNumber Short, " &
"SpeciesCode Short, " &
"CreatedDate DateTime, " &
"UpdatedDate DateTime, " &
"UpdUser Text ( 255 ), " &
"RetrievalID Long; ")
            sqlBuilder.AppendLine("INSERT INTO Trees ( TreeID, PlotID, PlotKey, PlotNumber, TreeKey, TreeNumber, SpeciesCode, Created, Updated, UpdUser, RetrievalID ) ")
            ' A SELECT with no FROM yields exactly one row built from the parameter values, so
            ' INSERT ... SELECT adds a single Trees row. The ExprN aliases only name the computed
            ' columns, which are matched to the target column list by position.
            sqlBuilder.AppendLine("SELECT [TreeID] AS Expr1, [PlotID] AS Expr2, [PlotKey] AS Expr3, [PlotNumber] AS Expr4, [TreeKey] AS Expr5, [TreeNumber] AS Expr6, [SpeciesCode] AS Expr7, [CreatedDate] AS Expr8, [UpdatedDate] AS Expr9, [UpdUser] AS Expr10, [RetrievalID] AS Expr11;")
            sqlStr = sqlBuilder.ToString

            Return sqlStr
        End Function

        Public Function RetrieveText() As String Implements IQueryDefinition.RetrieveText
            Dim sqlBuilder As New StringBuilder
            Dim sqlStr As String

            sqlBuilder.AppendLine("PARAMETERS TreeID Guid; ")
            sqlBuilder.AppendLine("SELECT Trees.TreeID, Trees.PlotID, Trees.PlotKey, Trees.PlotNumber, Trees.TreeKey, Trees.TreeNumber, Trees.SpeciesCode, Species.SpeciesName, Trees.Created, Trees.Updated, Trees.UpdUser, Trees.RetrievalID ")
            ' LEFT JOIN keeps a tree whose SpeciesCode has no Species row; SpeciesName then comes
            ' back null instead of the tree being dropped.
            sqlBuilder.AppendLine("FROM Trees LEFT JOIN Species ON Trees.SpeciesCode = Species.SpeciesCode ")
            sqlBuilder.AppendLine("WHERE (((Trees.TreeID)=[TreeID]));")
            sqlStr = sqlBuilder.ToString

            Return sqlStr
        End Function

        Public Function UpdateText() As String Implements IQueryDefinition.UpdateText
            Dim sqlBuilder As New StringBuilder
            Dim sqlStr As String

            sqlBuilder.AppendLine("PARAMETERS TreeID Guid, " &
"PlotID Guid, " &
"PlotKey Text ( 255 ), " &
"PlotNumber Long, " &
"TreeKey Text ( 255 ), " &
"TreeNumber Short, " &
"SpeciesCode Short, " &
"CreatedDate DateTime, " &
"UpdatedDate DateTime, " &
"UpdUser Text ( 255 ), " &
"RetrievalID Long; ")
            ' TreeID is not in the SET list, so it serves only as the key in WHERE. Every other
            ' column, including Created, is overwritten with the bound values.
            sqlBuilder.AppendLine("UPDATE Trees SET Trees.PlotID = [PlotID], Trees.PlotKey = [PlotKey], Trees.PlotNumber = [PlotNumber], Trees.TreeKey = [TreeKey], Trees.TreeNumber = [TreeNumber], Trees.SpeciesCode = [SpeciesCode], Trees.Created = [CreatedDate], Trees.Updated = [UpdatedDate], Trees.UpdUser = [UpdUser], Trees.RetrievalID = [RetrievalID] ")
            sqlBuilder.AppendLine("WHERE (((Trees.TreeID)=[TreeID]));")
            sqlStr = sqlBuilder.ToString

            Return sqlStr
        End Function

        Public Function DeleteText() As String Implements IQueryDefinition.DeleteText
            Dim sqlBuilder As New StringBuilder
            Dim sqlStr As String

            sqlBuilder.AppendLine("PARAMETERS TreeID Guid, [Delete] Bit; ")
            ' Marks the row through the IsDeleted flag rather than removing it; passing a false
            ' Delete value clears the mark again.
            sqlBuilder.AppendLine("UPDATE Trees SET Trees.IsDeleted = [Delete] ")
            sqlBuilder.AppendLine("WHERE (((Trees.TreeID)=[TreeID]));")
            sqlStr = sqlBuilder.ToString

            Return sqlStr
        End Function

        Public Function PurgeText() As String Implements IQueryDefinition.PurgeText
            Dim sqlBuilder As New StringBuilder
            Dim sqlStr As String

            sqlBuilder.AppendLine("PARAMETERS TreeID Guid; ")
            ' Returns only the TreeID of the matching row and changes nothing; an empty result
            ' means no tree has that ID.
            sqlBuilder.AppendLine("SELECT Trees.TreeID ")
            sqlBuilder.AppendLine("FROM Trees ")
            sqlBuilder.AppendLine("WHERE (((Trees.TreeID)=[TreeID]));")
            sqlStr = sqlBuilder.ToString

            Return sqlStr
        End Function

        Public Function ListText() As String Implements IQueryDefinition.ListText
            Throw New NotImplementedException
        End Function

        Public Function CreateTreeMeasurementText() As String
            Dim sqlBuilder As New StringBuilder
            Dim sqlStr As String

            sqlBuilder.AppendLine("PARAMETERS TreeMeasurementID Guid, " &
"TreeMeasKey Text ( 255 ), " &
"TreeID Guid, " &
"TreeKey Text ( 255 ), " &
"PeriodID Guid, " &
"PeriodNumber Short, " &
"CreatedDate DateTime, " &
"UpdatedDate DateTime, " &
"UpdUser Text ( 255 ); ")
            ' The measurement ID is bound as TreeMeasurementID, and PeriodID fills the
            ' ProjectPeriodID column. Apart from these and the Created/Updated pair, parameter
            ' names and column names line up.
            sqlBuilder.AppendLine("INSERT INTO TreeMeasurements ( MeasurementID, TreeMeasKey, TreeID, TreeKey, ProjectPeriodID, PeriodNumber, Created, Updated, UpdUser ) ")
            sqlBuilder.AppendLine("SELECT [TreeMeasurementID] AS Expr1, [TreeMeasKey] AS Expr2, [TreeID] AS Expr3, [TreeKey] AS Expr4, [PeriodID] AS Expr5, [PeriodNumber] AS Expr6, [CreatedDate] AS Expr7, [UpdatedDate] AS Expr8, [UpdUser] AS Expr9;")
            sqlStr = sqlBuilder.ToString

            Return sqlStr

        End Function

        Public Function CreateTreeCustomMeasurementText() As String
            Dim sqlBuilder As New StringBuilder
            Dim sqlStr As String

            sqlBuilder.AppendLine("PARAMETERS MeasurementID Guid, " &
"TreeMeasKey Text ( 255 ); ")
            ' Writes a TreeCustomMeasurements row holding just a MeasurementID and TreeMeasKey,
            ' using the same single-row INSERT ... SELECT form as the other create queries.
            sqlBuilder.AppendLine("INSERT INTO TreeCustomMeasurements ( MeasurementID, TreeMeasKey ) ")
            sqlBuilder.AppendLine("SELECT [MeasurementID] AS Expr1, [TreeMeasKey] AS Expr2; ")
            sqlStr = sqlBuilder.ToString

            Return sqlStr
        End Function

        Public Function TreeMeasurementExistsInPeriodText() As String
            Dim SqlBuilder As New StringBuilder
            Dim sqlStr As String

            SqlBuilder.AppendLine("PARAMETERS TreeID Guid, " &
"PeriodID Guid; ")
            ' Both conditions must match, so a returned row means this tree already has a
            ' measurement in the given period, and no row means it has none.
            SqlBuilder.AppendLine("SELECT TreeMeasurements.TreeID, TreeMeasurements.ProjectPeriodID ")
            SqlBuilder.AppendLine("FROM TreeMeasurements ")
            SqlBuilder.AppendLine("WHERE (((TreeMeasurements.TreeID)=[TreeID]) AND ((TreeMeasurements.ProjectPeriodID)=[PeriodID])); ")

            sqlStr = SqlBuilder.ToString

            Return sqlStr
        End Function

    End Class
End Namespace
