' Steps through tree rows for one plot key from a stored procedure and returns them as
' TreeCalculationListItem objects, one per NextItem call, until a call returns Nothing. The
' constructor opens a connection and reader that stay open until Dispose, and it moves onto the
' first row so NextItem starts with the reader on a row. Each item's Load consumes rows itself and
' reports through its return value whether any remain, and MoreRecords keeps that answer between
' calls.
Option Explicit On
Option Strict On
Imports System.Data.OleDb
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Valsavik

Namespace Inventory
    Public Class TreeCalculationList
        Implements IDisposable, IProcessList

        Dim ProcessConnection As OleDbConnection
        Dim ProcessList As OleDbDataReader
        ''' <summary>
        ''' True while the reader sits on a row not yet handed out. It is False from the start when
        ''' the result is empty, and it becomes False once Load or the filter loop runs out of rows.
        ''' </summary>
        Dim MoreRecords As Boolean

        Private _Controller As LibraryController = Nothing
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

        Public Sub New(ByVal controller As LibraryController, ByVal plotKey As String)
            _Controller = controller
            ProcessConnection = New OleDbConnection(controller.DatabaseConnectionString)
            ' The connection is opened before the Try, so only a failure while creating or running
            ' the command reaches the Catch that closes it.
            ProcessConnection.Open()
            Try
                Using dbCmd As OleDbCommand = ProcessConnection.CreateCommand()
                    dbCmd.CommandType = CommandType.StoredProcedure
                    dbCmd.CommandText = "_prjVALSAVIK_GetProcessTreeList"
                    dbCmd.Parameters.AddWithValue("PlotKey", plotKey)
                    ProcessList = dbCmd.ExecuteReader()
                End Using
            Catch
                ProcessConnection.Close()
                Throw
            End Try

            ' With no rows, MoreRecords keeps its default of False, so NextItem returns Nothing at
            ' once without touching the reader.
            If ProcessList.HasRows Then
                MoreRecords = ProcessList.Read()
            End If
        End Sub

        Function NextItem() As IProcessListItem Implements IProcessList.NextItem
            Dim iReturn As TreeCalculationListItem = Nothing

            If ProcessList.HasRows Then
                If MoreRecords Then
                    If Me.IDAcceptList IsNot Nothing Then
                        ' The current row is tested before Read is called, because the constructor
                        ' or the previous Load already left the reader on it. With rows A, B, C
                        ' and an accept list holding only B, A is tested, Read moves to B, and B
                        ' is loaded.
                        Do
                            If Me.IDAcceptList.Contains(ProcessList.GetGuid(ProcessList.GetOrdinal("TreeID"))) Then
                                iReturn = New TreeCalculationListItem(Controller, Me.UseErrorChecking)
                                MoreRecords = iReturn.Load(ProcessList)
                                Exit Do
                            End If
                        Loop While ProcessList.Read
                        ' The loop ended because Read returned false with no match. Clearing
                        ' MoreRecords stops later calls from testing the finished reader.
                        If iReturn Is Nothing Then MoreRecords = False
                    Else
                        iReturn = New TreeCalculationListItem(Controller, Me.UseErrorChecking)
                        ' Without a filter, the current row is handed straight to Load, which
                        ' decides how far the reader advances.
                        MoreRecords = iReturn.Load(ProcessList)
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
                    ' The reader is closed first, then its connection. The flag makes a repeated
                    ' Dispose do nothing.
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
