Imports System.Text

Namespace ProjectManagement
    Partial Public Class ProjectQueryDefinition
        Implements IQueryDefinition

        ''' <summary>
        ''' Nothing is appended to the builder, so this returns an empty string, and Project's
        ''' Insert runs no command with it.
        ''' </summary>
        Public Function CreateText() As String Implements IQueryDefinition.CreateText
            Dim sb As New StringBuilder()
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Project.Fetch runs this text as a plain command with one ProjectID value and reads the
        ''' first returned row by column name.
        ''' </summary>
        Public Function RetrieveText() As String Implements IQueryDefinition.RetrieveText
            Dim sb As New StringBuilder()

            ' The PARAMETERS clause types [ProjectID] as a Guid. OleDb fills it from the one
            ' positional parameter the caller adds.
            sb.AppendLine("PARAMETERS ProjectID Guid; ")
            ' Each column here must keep the name Project.Fetch looks up with GetOrdinal, because
            ' a missing name throws there rather than leaving the field's default.
            sb.AppendLine("SELECT Projects.ProjectID, Projects.ReservationID, Projects.ReservationCode, Projects.TypeID, Projects.Type, Projects.CycleLength, Projects.Description, Projects.InitialDate, Projects.Created, Projects.Updated, Projects.UpdUser ")
            sb.AppendLine("FROM Projects ")
            ' Fetch reads only the first row, so any further rows matching the same ProjectID are
            ' ignored.
            sb.AppendLine("WHERE (((Projects.ProjectID)=[ProjectID])); ")

            Return sb.ToString()
        End Function

        Public Function UpdateText() As String Implements IQueryDefinition.UpdateText
            Throw New NotImplementedException
        End Function

        Public Function DeleteText() As String Implements IQueryDefinition.DeleteText
            Throw New NotImplementedException
        End Function

        Public Function PurgeText() As String Implements IQueryDefinition.PurgeText
            Throw New NotImplementedException
        End Function

        Public Function ListText() As String Implements IQueryDefinition.ListText
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' This is not part of IQueryDefinition, so it is reached through a ProjectQueryDefinition
        ''' reference; like RetrieveText it expects exactly one positional ProjectID value.
        ''' </summary>
        Public Function ProjectPeriodsListText() As String
            Dim sb As New StringBuilder()
            sb.AppendLine("PARAMETERS ProjectID Guid; ")
            sb.AppendLine("SELECT ProjectMeasurementPeriods.ProjectPeriodID, ProjectMeasurementPeriods.ProjectID, ProjectMeasurementPeriods.PeriodNumber, ProjectMeasurementPeriods.PeriodDescription, ProjectMeasurementPeriods.PlannedStartDate, ProjectMeasurementPeriods.PlannedEndDate, ProjectMeasurementPeriods.ActualStartDate, ProjectMeasurementPeriods.ActualEndDate ")
            sb.AppendLine("FROM ProjectMeasurementPeriods ")
            sb.AppendLine("WHERE (((ProjectMeasurementPeriods.ProjectID)=[ProjectID])) ")
            ' This order fixes list positions, which ProjectPeriods uses for its current, last and
            ' tertiary periods. Ties on PeriodNumber fall back to PlannedStartDate.
            sb.AppendLine("ORDER BY ProjectMeasurementPeriods.PeriodNumber, ProjectMeasurementPeriods.PlannedStartDate; ")
            Return sb.ToString
        End Function

        ''' <summary>
        ''' The plot type's description comes from the code table under the alias
        ''' PlotTypeDescription, so readers must ask for that alias rather than Description.
        ''' </summary>
        Public Function ProjectPlotsListText() As String
            Dim sb As New StringBuilder()
            sb.AppendLine("PARAMETERS ProjectID Guid; ")
            sb.AppendLine("SELECT Plots.PlotID, Plots.PlotNumber, Plots.PlotTypeID, PlotTypeCodes.Description AS PlotTypeDescription ")
            ' This is an inner join, so a plot whose PlotTypeID has no row in PlotTypeCodes is
            ' left out of the list.
            sb.AppendLine("FROM PlotTypeCodes INNER JOIN Plots ON PlotTypeCodes.PlotTypeID=Plots.PlotTypeID ")
            sb.AppendLine("WHERE (((Plots.ProjectID)=[ProjectID])) ")
            ' No second sort key is given, so plots that share a PlotNumber come back in no
            ' defined order.
            sb.AppendLine("ORDER BY Plots.PlotNumber; ")
            Return sb.ToString
        End Function

    End Class
End Namespace
