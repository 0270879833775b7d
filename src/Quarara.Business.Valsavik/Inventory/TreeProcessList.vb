' Produces TreeProcessListItem objects one at a time from the tree rows of a single plot key, and
' hands back Nothing once the rows or the accepted IDs run out. Every NextItem call shares the
' connection and data reader opened in the constructor, and both stay open until Dispose. The
' constructor steps onto the first row. From then on each item's Load reads its own rows and
' reports, through MoreRecords, whether another row is waiting.
Option Explicit On
Option Strict On
Imports System.Data.OleDb
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Valsavik

Namespace Inventory
    ''' <summary>
    ''' Walk over the same _prjVALSAVIK_GetProcessTreeList rows as TreeCalculationList, yielding
    ''' TreeProcessListItem objects instead.
    ''' </summary>
    Public Class TreeProcessList
        Implements IDisposable, IProcessList

        Dim ProcessConnection As OleDbConnection
        Dim ProcessList As OleDbDataReader
        ''' <summary>
        ''' Carries the reader's position across NextItem calls. When it is False, later calls
        ''' return Nothing without reading.
        ''' </summary>
        Dim MoreRecords As Boolean

        Private _Controller As LibraryController = Nothing
        ''' <summary>
        ''' When this is set, only rows whose TreeID appears in it produce items. When it is
        ''' Nothing, filtering is off.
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

        Public Sub New(ByVal controller As LibraryController, ByVal plotKey As String)
            _Controller = controller

            ProcessConnection = New OleDbConnection(controller.DatabaseConnectionString)
            ProcessConnection.Open()
            ' Only a failure while creating or executing the command closes the connection, and
            ' the exception is then rethrown to the caller.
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

            ' The priming read puts the reader on its first row. An empty result leaves
            ' MoreRecords False, so the first NextItem returns Nothing.
            If ProcessList.HasRows Then
                MoreRecords = ProcessList.Read()
            End If
        End Sub

        Function NextItem() As IProcessListItem Implements IProcessList.NextItem
            Dim iReturn As TreeProcessListItem = Nothing

            ' Both checks guard the row getters below, which throw when the reader has no current
            ' row.
            If ProcessList.HasRows Then
                If MoreRecords Then
                    If Me.IDAcceptList IsNot Nothing Then
                        ' Do...Loop While tests the row the reader is already on before advancing.
                        ' A plain While Read loop here would skip the row left there by the
                        ' constructor or by the previous Load.
                        Do
                            If Me.IDAcceptList.Contains(ProcessList.GetGuid(ProcessList.GetOrdinal("TreeID"))) Then
                                iReturn = New TreeProcessListItem(Controller, Me.UseErrorChecking)
                                ' Whatever Load returns decides whether the next call continues,
                                ' so Load must leave the reader on the next unconsumed row when it
                                ' returns True.
                                MoreRecords = iReturn.Load(ProcessList)
                                Exit Do
                            End If
                        Loop While ProcessList.Read
                        ' No accepted TreeID remained before Read returned false. Marking the list
                        ' finished keeps later calls away from the exhausted reader.
                        If iReturn Is Nothing Then
                            MoreRecords = False
                        End If
                    Else
                        iReturn = New TreeProcessListItem(Controller, Me.UseErrorChecking)
                        ' Every position is handed to Load when no accept list is set, so each
                        ' item covers the rows Load chooses to consume.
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
                    ' The reader is closed before the connection it depends on. disposedValue
                    ' turns any later Dispose call into a no-op.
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
