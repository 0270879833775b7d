Option Explicit On
Option Strict On
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Text

Namespace Inventory
    ''' <summary>
    ''' Only RetrieveText returns SQL. Every other member throws NotImplementedException.
    ''' </summary>
    Public Class SpeciesQueryDefinition
        Implements IQueryDefinition

        Public Function CreateText() As String Implements IQueryDefinition.CreateText
            Throw New NotImplementedException()
        End Function

        Public Function RetrieveText() As String Implements IQueryDefinition.RetrieveText
            ' AppendLine ends each piece with Environment.NewLine. The result is several lines
            ' with a trailing line break, but the clauses still form one statement closed by the
            ' final semicolon.
            Dim sb As StringBuilder = New StringBuilder

            ' Short is a 16-bit integer, so codes outside -32768 to 32767 cannot be passed.
            sb.AppendLine("PARAMETERS SpeciesCode Short; ")
            ' Returns every column name that Species.Fetch looks up, plus SpeciesName.
            sb.AppendLine("SELECT Species.SpeciesID, Species.SpeciesCode, Species.SpeciesName, Species.CoopSpeciesCode, Species.NickName, Species.Family, Species.Genus, Species.Species ")
            sb.AppendLine("FROM Species ")
            ' This is an equality test. A code with no Species row yields an empty result, and a
            ' code with several matching rows yields all of them.
            sb.AppendLine("WHERE (((Species.SpeciesCode)=[SpeciesCode])); ")

            ' Only the text is returned, and this class opens no connection and runs nothing. The
            ' caller supplies the SpeciesCode value when it executes the statement.
            Return sb.ToString()
        End Function

        Public Function UpdateText() As String Implements IQueryDefinition.UpdateText
            Throw New NotImplementedException()
        End Function

        Public Function DeleteText() As String Implements IQueryDefinition.DeleteText
            Throw New NotImplementedException()
        End Function

        Public Function PurgeText() As String Implements IQueryDefinition.PurgeText
            Throw New NotImplementedException()
        End Function

        Public Function ListText() As String Implements IQueryDefinition.ListText
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
