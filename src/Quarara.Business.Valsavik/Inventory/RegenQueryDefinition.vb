' Supplies Access-style parameter query texts for regeneration measurements, each beginning with a
' PARAMETERS clause that declares the names and types the statement uses. CreateText adds a
' calculation row, UpdateText rewrites a measurement's fields, and DeleteText removes a
' measurement. OleDb binds command parameters by position, so values have to be supplied in the
' order the PARAMETERS clause lists them.
Option Explicit On
Option Strict On
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Text

Namespace Inventory
    Public Class RegenQueryDefinition
        Implements IQueryDefinition

        Public Function CreateText() As String Implements IQueryDefinition.CreateText
            Dim sb As StringBuilder = New StringBuilder

            sb.AppendLine("PARAMETERS RegenMeasurementID Guid, RegenMeasKey Text ( 255 ), CreatedDate DateTime; ")
            ' The calculation row takes its CalculationID from the measurement ID. That ties it
            ' one to one to the measurement, and DeleteText joins on the same pair of columns.
            sb.AppendLine("INSERT INTO RegenCalculations ( CalculationID, RegenMeasKey, Created ) ")
            ' A SELECT with no FROM yields exactly one row built from the parameters, so exactly
            ' one calculation row is inserted per execution.
            sb.AppendLine("SELECT [RegenMeasurementID] AS Expr1, [RegenMeasKey] AS Expr2, [CreatedDate] AS Expr3; ")

            Return sb.ToString()
        End Function

        Public Function RetrieveText() As String Implements IQueryDefinition.RetrieveText
            Dim sb As StringBuilder = New StringBuilder

            Return sb.ToString()
        End Function

        Public Function UpdateText() As String Implements IQueryDefinition.UpdateText
            Dim sb As StringBuilder = New StringBuilder

            ' Fourteen parameters are declared here, so a caller must bind all fourteen in this
            ' order, with RegenMeasurementID first even though it is only used in the WHERE
            ' clause.
            sb.AppendLine(" PARAMETERS RegenMeasurementID Guid, PlotID Guid, PeriodID Guid, PlotKey Text ( 255 ), PlotNumber Long, MinorPlot Short, IDBH Short, SpeciesCode Short, StemCount Long, Remarks Text ( 255 ), CreatedDate DateTime, UPDATEdDate DateTime, UpdUser Text ( 255 ), RetrievalID Long;")
            ' Because of the inner join, a measurement with no RegenCustomMeasurements row is not
            ' updated, even when its MeasurementID matches.
            sb.AppendLine(" UPDATE RegenMeasurements INNER JOIN RegenCustomMeasurements ON RegenMeasurements.MeasurementID = RegenCustomMeasurements.MeasurementID")
            sb.AppendLine(" SET RegenMeasurements.PlotID = [PlotID], RegenMeasurements.ProjectPeriodID = [PeriodID], RegenMeasurements.PlotKey = [PlotKey], RegenMeasurements.PlotNumber = [PlotNumber], RegenMeasurements.MinorPlot = [MinorPlot], RegenMeasurements.IDBH = [IDBH], RegenMeasurements.SpeciesCode = [SpeciesCode], RegenMeasurements.StemCount = [StemCount], RegenMeasurements.Remarks = [Remarks], RegenMeasurements.Created = [CreatedDate], RegenMeasurements.UPDATEd = [UPDATEdDate], RegenMeasurements.UpdUser = [UpdUser], RegenMeasurements.RetrievalID = [RetrievalID] WHERE (((RegenMeasurements.MeasurementID)=[RegenMeasurementID]));")

            Return sb.ToString()
        End Function

        Public Function DeleteText() As String Implements IQueryDefinition.DeleteText
            Dim sb As StringBuilder = New StringBuilder

            ' The single parameter is named RegenID here, not RegenMeasurementID as in the other
            ' texts.
            sb.AppendLine("PARAMETERS RegenID Guid; ")
            ' Only RegenMeasurements rows are deleted. The left joins keep a measurement
            ' selectable when its custom or calculation row is missing, and DISTINCTROW lets
            ' Access delete through the joined query.
            sb.AppendLine("DELETE DISTINCTROW RegenMeasurements.* ")
            sb.AppendLine("FROM (RegenMeasurements LEFT JOIN RegenCustomMeasurements ON RegenMeasurements.MeasurementID = RegenCustomMeasurements.MeasurementID) LEFT JOIN RegenCalculations ON RegenMeasurements.MeasurementID = RegenCalculations.[CalculationID] ")
            sb.AppendLine("WHERE (((RegenMeasurements.MeasurementID)=[RegenID])); ")

            Return sb.ToString()
        End Function

        Public Function PurgeText() As String Implements IQueryDefinition.PurgeText
            Throw New NotImplementedException()
        End Function

        Public Function ListText() As String Implements IQueryDefinition.ListText
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
