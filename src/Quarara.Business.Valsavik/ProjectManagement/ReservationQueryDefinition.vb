' Builds the parameterized Access SQL text that the data layer runs against the Reservations
' table, one string per operation. Each method returns a new string, and nothing is shared between
' calls. Every statement begins with a PARAMETERS clause declaring typed inputs, which the caller
' must supply by name. Retrieve, update, delete and the existence check all find the row by
' ReservationID alone.
Imports Quarara.Business.Core

Namespace ProjectManagement
    Public Class ReservationQueryDefinition
        Implements IQueryDefinition

        Public Function CreateText() As String Implements IQueryDefinition.CreateText
            Dim sql As New Text.StringBuilder
            ' The parameter is named UpdatedDate, but the column it fills is Updated. Callers bind
            ' UpdatedDate, while RetrieveText returns the value as Updated.
            sql.AppendLine("PARAMETERS ReservationID Guid, AgencyID Guid, ReservationCode Text ( 255 ), ReservationName Text ( 255 ), ForestName Text ( 255 ), TrustReservation Bit, ProgramCategory Text ( 255 ), ProgramType Text ( 255 ), State1 Text ( 255 ), State2 Text ( 255 ), State3 Text ( 255 ), Created DateTime, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Short; ")
            sql.AppendLine("INSERT INTO Reservations ( ReservationID, AgencyID, ReservationCode, ReservationName, ForestName, TrustReservation, ProgramCategory, ProgramType, State1, State2, State3, Created, Updated, UpdUser, RetrievalID ) ")
            ' Because this SELECT has no FROM, it yields a single row built from the parameter
            ' values. INSERT matches columns by position, so the Expr aliases are ignored, and
            ' this list must stay in the same order as the column list above. For example, the
            ' fifteenth value, RetrievalID, goes into the fifteenth column.
            sql.AppendLine("SELECT [ReservationID] AS Expr1, [AgencyID] AS Expr2, [ReservationCode] AS Expr3, [ReservationName] AS Expr4, [ForestName] AS Expr5, [TrustReservation] AS Expr6, [ProgramCategory] AS Expr7, [ProgramType] AS Expr8, [State1] AS Expr9, [State2] AS Expr10, [State3] AS Expr11, [Created] AS Expr12, [UpdatedDate] AS Expr13, [UpdUser] AS Expr14, [RetrievalID] AS Expr15; ")
            Return sql.ToString
        End Function

        Public Function RetrieveText() As String Implements IQueryDefinition.RetrieveText
            Dim sql As New Text.StringBuilder
            sql.AppendLine("PARAMETERS ReservationID Guid; ")
            ' The columns are listed in the same order as the insert, so a reader can map the
            ' fields the same way for both.
            sql.AppendLine("SELECT Reservations.ReservationID, Reservations.AgencyID, Reservations.ReservationCode, Reservations.ReservationName, Reservations.ForestName, Reservations.TrustReservation, Reservations.ProgramCategory, Reservations.ProgramType, Reservations.State1, Reservations.State2, Reservations.State3, Reservations.Created, Reservations.Updated, Reservations.UpdUser, Reservations.RetrievalID ")
            sql.AppendLine("FROM Reservations ")
            sql.AppendLine("WHERE (((Reservations.ReservationID)=[ReservationID])); ")
            Return sql.ToString
        End Function

        Public Function UpdateText() As String Implements IQueryDefinition.UpdateText
            Dim sql As New Text.StringBuilder
            sql.AppendLine("PARAMETERS ReservationID Guid, AgencyID Guid, ReservationCode Text ( 255 ), ReservationName Text ( 255 ), ForestName Text ( 255 ), TrustReservation Bit, ProgramCategory Text ( 255 ), ProgramType Text ( 255 ), State1 Text ( 255 ), State2 Text ( 255 ), State3 Text ( 255 ), Created DateTime, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Short; ")
            ' Every column except the key is overwritten, including Created. Callers must pass the
            ' stored Created value back, or the record's creation time is replaced.
            sql.AppendLine("UPDATE Reservations SET Reservations.AgencyID = [AgencyID], Reservations.ReservationCode = [ReservationCode], Reservations.ReservationName = [ReservationName], Reservations.ForestName = [ForestName], Reservations.TrustReservation = [TrustReservation], Reservations.ProgramCategory = [ProgramCategory], Reservations.ProgramType = [ProgramType], Reservations.State1 = [State1], Reservations.State2 = [State2], Reservations.State3 = [State3], Reservations.Created = [Created], Reservations.Updated = [UpdatedDate], Reservations.UpdUser = [UpdUser], Reservations.RetrievalID = [RetrievalID] ")
            ' With no row matching ReservationID, the statement succeeds but changes nothing.
            sql.AppendLine("WHERE (((Reservations.ReservationID)=[ReservationID])); ")
            Return sql.ToString
        End Function

        Public Function DeleteText() As String Implements IQueryDefinition.DeleteText
            Dim sql As New Text.StringBuilder
            sql.AppendLine("PARAMETERS ReservationID Guid; ")
            ' Only rows whose key equals the ReservationID parameter are removed.
            sql.AppendLine("DELETE Reservations.ReservationID ")
            sql.AppendLine("FROM Reservations ")
            sql.AppendLine("WHERE (((Reservations.ReservationID)=[ReservationID])); ")
            Return sql.ToString
        End Function

        Public Function PurgeText() As String Implements IQueryDefinition.PurgeText
            Throw New NotImplementedException()
        End Function

        Public Function ListText() As String Implements IQueryDefinition.ListText
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Returns only the key column, so the caller learns whether the record exists by whether
        ''' any row comes back, without loading the rest of the record.
        ''' </summary>
        Public Function ReservationExists() As String
            Dim sql As New Text.StringBuilder
            sql.AppendLine("PARAMETERS ReservationID Guid; ")
            sql.AppendLine("SELECT Reservations.ReservationID ")
            sql.AppendLine("FROM Reservations ")
            sql.AppendLine("WHERE (((Reservations.ReservationID)=[ReservationID])); ")
            Return sql.ToString
        End Function

    End Class
End Namespace
