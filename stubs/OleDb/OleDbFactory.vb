' Stand-in for System.Data.OleDb / the Jet 4.0 engine, which Mono lacks (work handed to SQLite through
' Mono.Data.Sqlite): the provider factory, and a DbProviderFactories that takes the framework's place
' in the project because Mono's own answers "System.Data.OleDb" with an exception.
Imports System.Data.Common

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbFactory
        Inherits DbProviderFactory

        Public Shared ReadOnly Instance As New OleDbFactory

        Public Overrides Function CreateConnection() As DbConnection
            Return New OleDbConnection
        End Function

        Public Overrides Function CreateConnectionStringBuilder() As DbConnectionStringBuilder
            Return New DbConnectionStringBuilder
        End Function

    End Class

End Namespace

Namespace Global.System.Data.Common

    ''' <summary>
    ''' "System.Data.OleDb" gives the stand-in's factory; every other invariant name is answered by
    ''' the framework's DbProviderFactories.
    ''' </summary>
    Friend NotInheritable Class DbProviderFactories

        Public Shared Function GetFactory(providerInvariantName As String) As DbProviderFactory
            If providerInvariantName = "System.Data.OleDb" Then Return Global.System.Data.OleDb.OleDbFactory.Instance
            Dim framework = GetType(DbProviderFactory).Assembly.GetType("System.Data.Common.DbProviderFactories")
            Try
                Return CType(framework.GetMethod("GetFactory", {GetType(String)}).Invoke(Nothing, {providerInvariantName}), DbProviderFactory)
            Catch ex As Global.System.Reflection.TargetInvocationException
                Throw ex.InnerException
            End Try
        End Function

    End Class

End Namespace
