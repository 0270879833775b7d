Imports System.Data.OleDb
Imports Quarara.Business.Valsavik.Inventory

Namespace Inventory
    ''' <summary>
    ''' A specialized process list for the Plot Manager
    ''' </summary>
    Public Class PlotProcessList
        Implements IDisposable, Core.IProcessList


#Region " Private Variables "

        ''' <summary>
        ''' Stays open from construction until Dispose, because the reader and every item loaded in
        ''' NextItem use this one connection.
        ''' </summary>
        Private ProcessConnection As OleDbConnection
        Private ProcessList As OleDbDataReader
        ''' <summary>
        ''' True while the reader sits on a row that has not yet been turned into an item. It starts
        ''' False, so an empty result gives no items.
        ''' </summary>
        Private MoreRecords As Boolean

        Private _Controller As LibraryController = Nothing

#End Region

#Region " Controllers "

        Protected ReadOnly Property Controller() As LibraryController
            Get
                Return _Controller
            End Get
        End Property

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' A list of IDs that are used to filter the process list.
        ''' Only objects in the database with one of these IDs 
        ''' will be returned as process items
        ''' </summary>
        Private ProcessIDFilterList As List(Of Guid)

        Public Overridable Property IDAcceptList() As List(Of Guid) Implements Core.IProcessList.IDAcceptList
            Get
                Return ProcessIDFilterList
            End Get
            Set(ByVal value As List(Of Guid))
                ProcessIDFilterList = value
            End Set
        End Property

        ''' <summary>
        ''' Determines if processd items will be tested for 
        ''' structural errors
        ''' </summary>
        Private IncludeErrorChecking As Boolean = False
        Public Overridable Property UseErrorChecking() As Boolean Implements Core.IProcessList.UseErrorChecking
            Get
                Return IncludeErrorChecking
            End Get
            Set(ByVal value As Boolean)
                IncludeErrorChecking = value
            End Set
        End Property

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Create a new Plot Processing list
        ''' </summary>
        ''' <remarks>Do not use, The standard constructor requires a controller</remarks>
        Private Sub New()
            'do not allow use of this constructor.
        End Sub


        ''' <summary>
        ''' Creates an instance of a PlotProcessList object
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal controller As LibraryController)
            MyBase.New
            _Controller = controller
            ' Opened here and closed only in Dispose, so every instance must be disposed to
            ' release the connection.
            Me.ProcessConnection = New OleDbConnection(controller.DatabaseConnectionString)
            Me.ProcessConnection.Open()

            Try
                'Start the Process List for the Manager
                Using cmd As OleDbCommand = Me.ProcessConnection.CreateCommand
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = "_prjVALSAVIK_GetProcessPlotList"
                    ' The reader outlives the Using block for the command and stays open on
                    ' ProcessConnection until Dispose closes it.
                    Me.ProcessList = cmd.ExecuteReader
                End Using
            Catch
                Me.ProcessConnection.Close()
                Throw
            End Try

            ' Moves onto the first row now, so that NextItem always finds the reader already
            ' positioned on a row. With no rows, MoreRecords stays False.
            If Me.ProcessList.HasRows Then
                Me.MoreRecords = Me.ProcessList.Read
            End If
        End Sub

        ''' <summary>
        ''' Works like the unfiltered constructor, except that the stored procedure is also given a
        ''' PlotKey.
        ''' </summary>
        Public Sub New(ByVal controller As LibraryController, ByVal plotKey As String)
            MyBase.New
            _Controller = controller
            Me.ProcessConnection = New OleDbConnection(controller.DatabaseConnectionString)
            Me.ProcessConnection.Open()

            Try
                'Start the Process List for the Manager
                Using cmd As OleDbCommand = Me.ProcessConnection.CreateCommand
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = "_prjVALSAVIK_GetProcessPlotListKeyed"
                    ' OLE DB binds parameters by position, not by name, so the name here only labels
                    ' the single value.
                    cmd.Parameters.AddWithValue("PlotKey", plotKey)
                    Me.ProcessList = cmd.ExecuteReader
                End Using
            Catch
                Me.ProcessConnection.Close()
                Throw
            End Try

            If Me.ProcessList.HasRows Then
                Me.MoreRecords = Me.ProcessList.Read
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Plot Process List Factory for the next item in the 
        ''' List
        ''' </summary>
        ''' <returns>Returns a PlotProcessListItem object</returns>
        ''' <remarks></remarks>
        Public Overridable Function NextItem() As Core.IProcessListItem Implements Core.IProcessList.NextItem
            ' Nothing is returned once no rows remain, and also when no remaining row passes the
            ' filter.
            Dim item As PlotProcessListItem = Nothing
            If Me.ProcessList.HasRows AndAlso Me.MoreRecords Then
                ' With a filter set, rows whose PlotID is not in the list are skipped by advancing
                ' the reader, and the first matching row becomes the item.
                If Me.ProcessIDFilterList IsNot Nothing Then
                    Do
                        ' List.Contains is a linear search, so the cost is filter size times rows
                        ' scanned. For example, 500 IDs against 2,000 rows is up to 1,000,000
                        ' comparisons.
                        If ProcessIDFilterList.Contains(Me.ProcessList.GetGuid(Me.ProcessList.GetOrdinal("PlotID"))) = True Then
                            item = New PlotProcessListItem(Me.Controller, Me.UseErrorChecking)
                            ' Load gets the shared connection and the reader on the current row.
                            ' Its result decides whether later calls can return items.
                            Me.MoreRecords = item.Load(Me.ProcessConnection, Me.ProcessList)
                            Exit Do
                        End If
                        Me.MoreRecords = Me.ProcessList.Read
                    Loop While Me.MoreRecords

                Else
                    item = New PlotProcessListItem(Me.Controller, Me.UseErrorChecking)
                    Me.MoreRecords = item.Load(Me.ProcessConnection, Me.ProcessList)
                End If
            End If
            Return item
        End Function

#Region " IDisposable Support "
        Private disposedValue As Boolean
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' The reader is closed before its connection, because the reader depends on
                    ' the connection.
                    Me.ProcessList.Close()
                    Me.ProcessConnection.Close()
                End If
            End If
            Me.disposedValue = True
        End Sub
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
