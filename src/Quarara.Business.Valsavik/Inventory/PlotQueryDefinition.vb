Imports System.Text


Namespace Inventory
    ''' <summary>
    ''' Builds Access/Jet SQL text. Each query begins with a PARAMETERS clause that declares
    ''' parameter names and types in the order the values are bound.
    ''' </summary>
    Public Class PlotQueryDefinition
        Implements IQueryDefinition

        ''' <summary>
        ''' INSERT query definition for the plot table
        ''' </summary>
        ''' <returns>Returns a string representing a INSERT command text.</returns>
        ''' <remarks></remarks>
        Public Function CreateText() As String Implements IQueryDefinition.CreateText
            Dim sql As New StringBuilder
            ' OLE DB binds values to this list by position, so callers must add their values in
            ' exactly this order. Several names differ from the column names, for example
            ' UTMNorthing is written to UTMNorthingCoordinate and CreatedDate to Created.
            sql.AppendLine("PARAMETERS PlotID Guid, ProjectID Guid, PlotNumber Long, PlotTypeID Short, " & _
            "PlotKey Text ( 255 ), StateCode Short, CountyCode Short, ManagementUnit Short, " & _
            "Compartment Short, QuadSheet Short, Elevation Short, Aspect Short, SlopePercent Short, " & _
            "SlopePosition Short, HabitatType Text ( 255 ), LandForm Short, SoilCode Short, " & _
            "UTMNorthing Long, UTMEasting Long, UTMZone Short, PerAcreExpansion Short, CreatedDate DateTime, " & _
            "UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Long; ")

            ' INSERT ... SELECT with no FROM clause inserts exactly one row built from the
            ' parameters. Each target column is matched to the SELECT list by position.
            sql.AppendLine("INSERT INTO Plots ( PlotID, ProjectID, PlotNumber, PlotTypeID, PlotKey, StateCode, " & _
            "CountyCode, ManagementUnit, Compartment, QuadSheet, Elevation, Aspect, SlopePercent, " & _
            "SlopePosition, HabitatType, Landform, SoilCode, UTMNorthingCoordinate, UTMEastingCoordinate, " & _
            "UTMZone, PerAcreExpansion, Created, Updated, UpdUser, RetrievalID ) ")

            ' The ExprN aliases are only labels. The position in this list decides which INSERT
            ' column gets each value.
            sql.AppendLine( _
            "SELECT [PlotID] AS Expr1, [ProjectID] AS Expr2, [PlotNumber] AS Expr3, [PlotTypeID] AS Expr4, " & _
            "[PlotKey] AS Expr5, [StateCode] AS Expr6, [CountyCode] AS Expr7, [ManagementUnit] AS Expr8, " & _
            "[Compartment] AS Expr9, [QuadSheet] AS Expr10, [Elevation] AS Expr11, [Aspect] AS Expr12, " & _
            "[SlopePercent] AS Expr13, [SlopePosition] AS Expr14, [HabitatType] AS Expr15, " & _
            "[LandForm] AS Expr16, [SoilCode] AS Expr17, [UTMNorthing] AS Expr18, [UTMEasting] AS Expr19, " & _
            "[UTMZone] AS Expr20, [PerAcreExpansion] AS Expr21, [CreatedDate] AS Expr22, [UpdatedDate] AS Expr23, " & _
            "[UpdUser] AS Expr24, [RetrievalID] AS Expr25;")
            Return sql.ToString
        End Function

        ''' <summary>
        ''' SELECT command definition for the plot table
        ''' </summary>
        ''' <returns>Returns a string representing a SELECT command text.</returns>
        ''' <remarks></remarks>
        Public Function RetrieveText() As String Implements IQueryDefinition.RetrieveText
            Dim sql As New StringBuilder
            sql.AppendLine( _
            "PARAMETERS PlotID Guid; ")
            sql.AppendLine( _
            "SELECT Plots.PlotID, Plots.ProjectID, Plots.PlotNumber, Plots.PlotTypeID, Plots.PlotKey, " & _
            "Plots.StateCode, Plots.CountyCode, Plots.ManagementUnit, Plots.Compartment, Plots.QuadSheet, " & _
            "Plots.Elevation, Plots.Aspect, Plots.SlopePercent, Plots.SlopePosition, Plots.HabitatType, " & _
            "Plots.Landform, Plots.SoilCode, Plots.UTMNorthingCoordinate, Plots.UTMEastingCoordinate, " & _
            "Plots.UTMZone, Plots.PerAcreExpansion, Plots.Created, Plots.Updated, Plots.UpdUser, " & _
            "Plots.RetrievalID ")

            sql.AppendLine( _
            "FROM Plots ")

            ' The triple parentheses are Access query-designer style and do not change the filter.
            sql.AppendLine( _
            "WHERE (((Plots.PlotID)=[PlotID]));")

            Return sql.ToString
        End Function

        ''' <summary>
        ''' UPDATE query definition for the plot table
        ''' </summary>
        ''' <returns>Returns a string representing an UPDATE command text.</returns>
        ''' <remarks></remarks>
        Public Function UpdateText() As String Implements IQueryDefinition.UpdateText
            Dim sql As New StringBuilder
            ' The names here are Created and Updated, where CreateText uses CreatedDate and
            ' UpdatedDate. The order of the declarations is the same in both.
            sql.AppendLine("PARAMETERS PlotID Guid, ProjectID Guid, PlotNumber Long, PlotTypeID Short, " & _
            "PlotKey Text ( 255 ), StateCode Short, CountyCode Short, ManagementUnit Short, " & _
            "Compartment Short, QuadSheet Short, Elevation Short, Aspect Short, SlopePercent Short, " & _
            "SlopePosition Short, HabitatType Text ( 255 ), LandForm Short, SoilCode Short, " & _
            "UTMNorthing Long, UTMEasting Long, UTMZone Short, PerAcreExpansion Short, Created DateTime, " & _
            "Updated DateTime, UpdUser Text ( 255 ), RetrievalID Long; ")
            ' PlotID is not in the SET list because it identifies the row in the WHERE clause. It
            ' is still declared first, so its value is bound first.
            sql.AppendLine("UPDATE Plots SET Plots.ProjectID = [ProjectID], Plots.PlotNumber = [PlotNumber], " & _
            "Plots.PlotTypeID = [PlotTypeID], Plots.PlotKey = [PlotKey], Plots.StateCode = [StateCode], " & _
            "Plots.CountyCode = [CountyCode], Plots.ManagementUnit = [ManagementUnit], " & _
            "Plots.Compartment = [Compartment], Plots.QuadSheet = [QuadSheet], Plots.Elevation = [Elevation], " & _
            "Plots.Aspect = [Aspect], Plots.SlopePercent = [SlopePercent], Plots.SlopePosition = [SlopePosition], " & _
            "Plots.HabitatType = [HabitatType], Plots.Landform = [LandForm], Plots.SoilCode = [SoilCode], " & _
            "Plots.UTMNorthingCoordinate = [UTMNorthing], Plots.UTMEastingCoordinate = [UTMEasting], " & _
            "Plots.UTMZone = [UTMZone], Plots.PerAcreExpansion = [PerAcreExpansion], " & _
            "Plots.Created = [Created], Plots.Updated = [Updated], Plots.UpdUser = [UpdUser], " & _
            "Plots.RetrievalID = [RetrievalID] ")
            sql.AppendLine("WHERE (((Plots.PlotID)=[PlotID]));")
            Return sql.ToString
        End Function

        ''' <summary>
        ''' DELETE query definition for the plot table
        ''' </summary>
        ''' <returns>Returns a string representing a DELETE command text.</returns>
        ''' <remarks></remarks>
        Public Function DeleteText() As String Implements IQueryDefinition.DeleteText
            Dim sql As New StringBuilder
            ' Delete is bracketed because DELETE is a reserved word. The row is only flagged
            ' through IsDeleted and is not removed, so passing False clears the flag.
            sql.AppendLine( _
            "PARAMETERS PlotID Guid, [Delete] Bit; ")
            sql.AppendLine( _
            "UPDATE Plots SET Plots.IsDeleted = [Delete] ")
            sql.AppendLine( _
            "WHERE (((Plots.PlotID)=[PlotID]));")
            Return sql.ToString
        End Function

        ''' <summary>
        ''' PURGE query definition for the plot table
        ''' </summary>
        ''' <returns>Returns a string representing a PURGE command text.</returns>
        ''' <remarks></remarks>
        Public Function PurgeText() As String Implements IQueryDefinition.PurgeText
            Dim sql As New StringBuilder
            sql.AppendLine( _
            "PARAMETERS PlotID Guid; ")
            ' Only selects the PlotID. The result has one row when the plot exists and none when
            ' it does not.
            sql.AppendLine(
            "SELECT Plots.PlotID ")
            sql.AppendLine( _
            "FROM Plots ")

            sql.AppendLine( _
            "WHERE (((Plots.PlotID)=[PlotID]));")
            Return sql.ToString
        End Function

        ''' <summary>
        ''' SELECT query definition for the plot table
        ''' </summary>
        ''' <returns>Returns a string representing a SELECT command text.</returns>
        ''' <remarks></remarks>
        Public Function ListText() As String Implements IQueryDefinition.ListText
            ' Always throws. No general list query is defined for plots; the named list queries
            ' below serve that role.
            Throw New NotSupportedException
        End Function

        ''' <summary>
        ''' SELECT query definition for the plot table
        ''' </summary>
        ''' <returns>Returns a string representing a SELECT command text.</returns>
        ''' <remarks></remarks>
        Public Function PlotTreesListText() As String
            Dim sql As New StringBuilder
            sql.AppendLine("PARAMETERS PlotID Guid; ")
            sql.AppendLine( _
            "SELECT Trees.TreeID, Trees.TreeNumber, Trees.SpeciesCode, Species.SpeciesName ")

            ' The RIGHT JOIN keeps every tree even when its SpeciesCode has no Species row.
            ' SpeciesName then comes back NULL.
            sql.AppendLine( _
            "FROM Species RIGHT JOIN Trees ON Species.SpeciesCode = Trees.SpeciesCode ")

            sql.AppendLine( _
            "WHERE (((Trees.PlotID)=[PlotID])) ")
            sql.AppendLine( _
            "ORDER BY Trees.TreeNumber;")
            Return sql.ToString
        End Function

        ''' <summary>
        ''' SELECT query definition for the plot table
        ''' </summary>
        ''' <returns>Returns a string representing a SELECT command text.</returns>
        ''' <remarks></remarks>
        Public Function PlotTreesProcessListText() As String
            Dim sql As New StringBuilder
            ' Filters by the text PlotKey instead of the PlotID Guid. PlotTrees uses this query
            ' when it is given a caller's connection.
            sql.AppendLine("PARAMETERS PlotKey Text ( 255 ); ")
            sql.AppendLine( _
            "SELECT Trees.TreeID, Trees.TreeNumber, Trees.SpeciesCode, Species.SpeciesName ")

            sql.AppendLine( _
            "FROM Species RIGHT JOIN Trees ON Species.SpeciesCode = Trees.SpeciesCode ")

            sql.AppendLine( _
            "WHERE (((Trees.PlotKey)=[PlotKey])) ")
            sql.AppendLine( _
            "ORDER BY Trees.TreeNumber;")
            Return sql.ToString
        End Function

        ''' <summary>
        ''' SELECT query definition for the plot table
        ''' </summary>
        ''' <returns>Returns a string representing a SELECT command text.</returns>
        ''' <remarks></remarks>
        Public Function PlotRegenListText() As String
            Dim sql As New StringBuilder
            sql.AppendLine("PARAMETERS PlotID Guid; ")
            ' CLng(Year(PlannedStartDate)) turns the period's planned start date into a whole
            ' year, for example any date in 2015 gives 2015.
            sql.AppendLine( _
            "SELECT RegenMeasurements.MeasurementID, RegenMeasurements.PlotNumber, " & _
            "RegenMeasurements.MinorPlot, Species.SpeciesCode, Species.SpeciesName, " & _
            "RegenMeasurements.IDBH, RegenMeasurements.StemCount, CLng(Year([PlannedStartDate])) AS PeriodYear ")

            ' The INNER JOIN drops regen rows whose ProjectPeriodID has no period row. The species
            ' RIGHT JOIN keeps rows with an unknown species.
            sql.AppendLine( _
            "FROM (Species RIGHT JOIN RegenMeasurements ON Species.SpeciesCode = RegenMeasurements.SpeciesCode) " & _
            "INNER JOIN ProjectMeasurementPeriods ON RegenMeasurements.ProjectPeriodID = ProjectMeasurementPeriods.ProjectPeriodID ")

            sql.AppendLine( _
            "WHERE (((RegenMeasurements.PlotID)=[PlotID])) ")
            ' Sorted by year only, so the order of rows within the same year is not fixed.
            sql.AppendLine( _
            "ORDER BY CLng(Year([PlannedStartDate]));")
            Return sql.ToString
        End Function

        ''' <summary>
        ''' SELECT query definition for the plot table
        ''' </summary>
        ''' <returns>Returns a string representing a SELECT command text.</returns>
        ''' <remarks></remarks>
        Public Function PlotNumberListText() As String
            Dim sql As New StringBuilder
            ' Takes no parameters and lists plots from every project. The INNER JOIN leaves out
            ' plots whose ProjectID has no Projects row.
            sql.AppendLine( _
            "SELECT Plots.PlotID, Plots.PlotNumber ")

            sql.AppendLine( _
            "FROM Plots INNER JOIN Projects ON Plots.ProjectID = Projects.ProjectID ")

            sql.AppendLine( _
            "ORDER BY Plots.PlotNumber;")
            Return sql.ToString
        End Function

        ''' <summary>
        ''' INSERT query definition for the plot measurement table
        ''' </summary>
        ''' <returns>Returns a string representing an INSERT command text.</returns>
        ''' <remarks></remarks>
        Public Function CreatePlotMeasurementText() As String
            Dim sql As New StringBuilder
            sql.AppendLine("PARAMETERS MeasurementID Guid, PlotMeasKey Text ( 255 ), PlotID Guid, PlotKey Text ( 255 ), PeriodID Guid, ")
            sql.AppendLine("PeriodNumber Short, Created DateTime, Updated DateTime, UpdUser Text ( 255 ); ")
            sql.AppendLine("INSERT INTO PlotMeasurements ( MeasurementID, PlotMeasKey, PlotID, PlotKey, " & _
            "ProjectPeriodID, PeriodNumber, Created, Updated, UpdUser ) ")
            ' Inserts one row in the same way as CreateText. The PeriodID parameter fills the
            ' ProjectPeriodID column.
            sql.AppendLine("SELECT [MeasurementID] AS Expr1, [PlotMeasKey] AS Expr2, [PlotID] AS Expr3, " & _
            "[PlotKey] AS Expr4, [PeriodID] AS Expr5, [PeriodNumber] AS Expr6, [Created] AS Expr7, " & _
            "[Updated] AS Expr8, [UpdUser] AS Expr9;")
            Return sql.ToString
        End Function

        ''' <summary>
        ''' INSERT query definition for the plot custom measurement table
        ''' </summary>
        ''' <returns>Returns a string representing an INSERT command text.</returns>
        ''' <remarks></remarks>
        Public Function CreatePlotCustomMeasurementText() As String
            Dim sql As New StringBuilder
            sql.AppendLine("PARAMETERS MeasurementID Guid, PlotMeasKey Text ( 255 ); ")
            sql.AppendLine("INSERT INTO PlotCustomMeasurements ( MeasurementID, PlotMeasKey ) ")
            sql.AppendLine("SELECT [MeasurementID] AS Expr1, [PlotMeasKey] AS Expr2;")
            Return sql.ToString
        End Function

        ''' <summary>
        ''' SELECT query definition for the plot table to determine if a plot measurement has 
        ''' already been defined for a particular period.
        ''' </summary>
        ''' <returns>Returns a string representing a SELECT command text.</returns>
        ''' <remarks></remarks>
        Public Function PlotMeasurementExistInPeriodText() As String
            Dim sql As New StringBuilder
            sql.AppendLine("PARAMETERS PlotID Guid, PeriodID Guid; ")
            sql.AppendLine("SELECT PlotMeasurements.PlotID, PlotMeasurements.ProjectPeriodID ")
            sql.AppendLine("FROM PlotMeasurements ")
            ' Any returned row means the plot already has a measurement for that period, so
            ' callers only need to test for rows.
            sql.AppendLine("WHERE (((PlotMeasurements.PlotID)=[PlotID]) AND ((PlotMeasurements.ProjectPeriodID)=[PeriodID]));")
            Return sql.ToString
        End Function

    End Class
End Namespace
