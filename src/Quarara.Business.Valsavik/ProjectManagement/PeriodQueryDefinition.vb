' Supplies the Access SQL text for measurement periods. RetrieveText lists every period of one
' project, and CreateText returns an empty string. The update, delete, purge and list members
' throw NotImplementedException.
Option Explicit On
Option Strict On

Imports System.Text
Imports Quarara.Business.Core.QueryDefinition

Namespace ProjectManagement


    Public Class PeriodQueryDefinition
        Implements IQueryDefinition

#Region "Constructors"
        Public Sub New()
            'Nothing yet.
        End Sub
#End Region

#Region "Query Definitions"
        ''' <summary>
        ''' Nothing is appended, so the result is the empty string.
        ''' </summary>
        Public Function CreateText() As String _
                    Implements IQueryDefinition.CreateText
            Dim sb As New StringBuilder

            Return sb.ToString
        End Function

        ''' <summary>
        ''' The selected column names match those Period.Fetch and PeriodListItem.Fetch look up by
        ''' name, so renaming one here breaks those lookups.
        ''' </summary>
        Public Function RetrieveText() As String _
                Implements IQueryDefinition.RetrieveText
            Dim sb As New StringBuilder

            ' Declares ProjectID as a Guid; the bracketed [ProjectID] in the WHERE clause binds to
            ' it.
            sb.AppendLine("PARAMETERS ProjectID Guid; ")
            sb.AppendLine("SELECT ProjectMeasurementPeriods.ProjectPeriodID, " &
                                  "ProjectMeasurementPeriods.ProjectID, " &
                                  "ProjectMeasurementPeriods.PeriodNumber, " &
                                  "ProjectMeasurementPeriods.PeriodDescription, " &
                                  "ProjectMeasurementPeriods.PlannedStartDate, " &
                                  "ProjectMeasurementPeriods.PlannedEndDate, " &
                                  "ProjectMeasurementPeriods.ActualStartDate, " &
                                  "ProjectMeasurementPeriods.ActualEndDate ")
            sb.AppendLine("FROM ProjectMeasurementPeriods ")
            sb.AppendLine("WHERE (((ProjectMeasurementPeriods.ProjectID)=[ProjectID])) ")
            ' Number comes first, so period 1 starting in 2021 and period 2 starting in 2020 are
            ' listed as 1 then 2; the start date only orders periods that share a number.
            sb.AppendLine("ORDER BY ProjectMeasurementPeriods.PeriodNumber, ProjectMeasurementPeriods.PlannedStartDate; ")

            Return sb.ToString
        End Function

        Public Function UpdateText() As String _
                    Implements IQueryDefinition.UpdateText
            Throw New NotImplementedException
        End Function

        Public Function DeleteText() As String _
                    Implements IQueryDefinition.DeleteText
            Throw New NotImplementedException
        End Function

        Public Function PurgeText() As String _
                    Implements IQueryDefinition.PurgeText
            Throw New NotImplementedException
        End Function

        Public Function ListText() As String _
                    Implements IQueryDefinition.ListText
            Throw New NotImplementedException
        End Function
#End Region

    End Class

End Namespace
