Imports System.Data.Common

''' <summary>
''' What a library controller needs to run: the connection to the project database and, when not
''' empty, the type name of the error checking (validation) service to use.
''' </summary>
Public Class LibraryInitializeArgs

    Private _ConnectionStringBuilder As DbConnectionStringBuilder
    Private _ErrorCheckingServiceName As String = String.Empty

    Public Sub New(ByVal connectionStringBuilder As DbConnectionStringBuilder)
        _ConnectionStringBuilder = connectionStringBuilder
    End Sub

    Public ReadOnly Property ConnectionStringBuilder As DbConnectionStringBuilder
        Get
            Return _ConnectionStringBuilder
        End Get
    End Property

    Public Property ErrorCheckingServiceName As String
        Get
            Return _ErrorCheckingServiceName
        End Get
        Set(ByVal value As String)
            _ErrorCheckingServiceName = value
        End Set
    End Property

End Class
