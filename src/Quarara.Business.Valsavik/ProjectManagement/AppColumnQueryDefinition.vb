' Supplies the Access SQL text that reads the code/label pairs of one application column; only
' RetrieveText returns text, and every other member throws NotImplementedException when called.
Option Explicit On
Option Strict On

Imports System.Text
Imports Quarara.Business.Core.QueryDefinition

Namespace ProjectManagement

    Public Class AppColumnQueryDefinition
        Implements IQueryDefinition

#Region "Constructor"
        Public Sub New()
            'Nothing yet
        End Sub
#End Region

#Region "Query Definitions"
        Public Function CreateText() As String _
            Implements IQueryDefinition.CreateText
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' The Code and CodeLabel columns it selects are the names FetchCodeList in AppColumn looks
        ''' up with GetOrdinal.
        ''' </summary>
        Public Function RetrieveText() As String _
                Implements IQueryDefinition.RetrieveText
            Dim sb As New StringBuilder

            ' The PARAMETERS clause types ColumnID as a Guid, and the bracketed [ColumnID] in the
            ' WHERE clause refers to that declared parameter.
            sb.AppendLine("PARAMETERS ColumnID Guid; ")
            sb.AppendLine("SELECT AppColumnCodes.Code, AppColumnCodes.CodeLabel ")
            sb.AppendLine("FROM AppColumnCodes ")
            sb.AppendLine("WHERE (((AppColumnCodes.ColumnID)=[ColumnID])); ")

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
