' Streams regeneration measurement rows for one plot key out of a stored procedure and hands them
' out one at a time as RegenProcessListItem objects through NextItem. The constructor opens a
' connection and a data reader, and both stay open for the object's whole life. Callers pull items
' until NextItem returns Nothing and then call Dispose to close both. When IDAcceptList is set,
' rows whose MeasurementID is not in it are read past and dropped.
Option Explicit On
Option Strict On
Imports System.Data.OleDb
Imports Quarara.Business.Core

Namespace Inventory
    Public Class RegenProcessList
        Implements IDisposable, IProcessList

        ''' <summary>
        ''' Owned by this object from the constructor until Dispose, and the reader below needs it
        ''' to stay open.
        ''' </summary>
        Dim ProcessConnection As OleDbConnection
        Dim ProcessList As OleDbDataReader

        Private _Controller As LibraryController = Nothing
        ''' <summary>
        ''' When this is Nothing every row yields an item. Otherwise only rows whose MeasurementID
        ''' is in the list yield one.
        ''' </summary>
        Private ProcessIDFilterList As List(Of Guid)
        Private IncludeErrorChecking As Boolean = False

        Protected ReadOnly Property Controller As LibraryController
            Get
                Return _Controller
            End Get
        End Property

        Public Property IDAcceptList As List(Of Guid) Implements IProcessList.IDAcceptList
            Get
                Return ProcessIDFilterList
            End Get
            Set(value As List(Of Guid))
                ProcessIDFilterList = value
            End Set
        End Property

        Property UseErrorChecking As Boolean Implements IProcessList.UseErrorChecking
            Get
                Return IncludeErrorChecking
            End Get
            Set(value As Boolean)
                IncludeErrorChecking = value
            End Set
        End Property

        Private Sub New()
        End Sub

        Public Sub New(ByVal controller As LibraryController, ByVal PlotKey As String)
            _Controller = controller
            ProcessConnection = New OleDbConnection(controller.DatabaseConnectionString)
            ' If opening or running the procedure fails, the connection is disposed before the
            ' exception is rethrown, so a failed construction leaves no connection open.
            Try
                ProcessConnection.Open()
                Using dbCmd As OleDbCommand = ProcessConnection.CreateCommand()
                    dbCmd.CommandType = CommandType.StoredProcedure
                    dbCmd.CommandText = "_prjVALSAVIK_GetProcessRegenList"
                    dbCmd.Parameters.AddWithValue("PlotKey", PlotKey)
                    ' The reader stays open after the command's Using block ends and is closed
                    ' only in Dispose.
                    ProcessList = dbCmd.ExecuteReader()
                End Using
            Catch
                ProcessConnection.Dispose()
                Throw
            End Try
        End Sub

        Function NextItem() As IProcessListItem Implements IProcessList.NextItem
            Dim iReturn As RegenProcessListItem = Nothing

            ' Each call resumes where the previous one stopped, because the reader is shared
            ' across calls. With rows A, B, C and an accept list holding only C, the first call
            ' reads and skips A and B and returns C. The next call finds Read false and returns
            ' Nothing.
            If ProcessList.HasRows Then
                If Me.IDAcceptList IsNot Nothing Then
                    While ProcessList.Read
                        If Me.IDAcceptList.Contains(ProcessList.GetGuid(ProcessList.GetOrdinal("MeasurementID"))) Then
                            iReturn = New RegenProcessListItem(Controller, Me.UseErrorChecking)
                            ' Load receives the reader while it is positioned on the matching row.
                            iReturn.Load(ProcessList)
                            Exit While
                        End If
                    End While
                Else
                    If ProcessList.Read() Then
                        iReturn = New RegenProcessListItem(Controller, Me.UseErrorChecking)
                        iReturn.Load(ProcessList)
                    End If
                End If
            End If

            Return iReturn
        End Function

#Region " IDisposable Dispose "
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' The reader is closed before the connection it runs on. disposedValue keeps a
                    ' second Dispose from closing them again.
                    ProcessList.Close()
                    ProcessConnection.Close()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
