' Keeps every application column from the database in a bindable list. NewAppColumns runs
' APPCOLUMN_GetAppColumns and builds one column per row on the open connection. Each fetched
' column's PropertyChanged is relayed as an ItemChanged list notification, and save writes every
' column back through one shared connection.
Imports System.ComponentModel
Imports Quarara.Business.Core

Namespace ProjectManagement
Partial Public Class AppColumns
    Inherits BindingList(Of IAppColumn)
    Implements IAppColumns

    ''' <summary>
    ''' Shadows the base Count so that one member satisfies both interfaces.
    ''' </summary>
    Public Overloads ReadOnly Property Count As Integer Implements IAppColumns.count, IConfigItems.count
        Get
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' Searches the list one by one by AppColumnID. Each element is cast to AppColumn, so any other
    ''' IAppColumn implementation in the list throws InvalidCastException.
    ''' </summary>
    Public Function ContainsKey(key As Guid) As Boolean Implements IAppColumns.ContainsKey,IConfigItems.ContainsKey
        For Each aApp As AppColumn In Me
            If aApp.AppColumnID.Equals(key) Then
                Return True
            End If

        Next
        Return False
    End Function
    
    ''' <summary>
    ''' Returns the first column whose ID matches, or Nothing when none does.
    ''' </summary>
    Public Function ItemByKey(key As Guid) As IAppColumn Implements IAppColumns.ItemByKey,IConfigItems.ItemByKey
        For Each aApp As IAppColumn In Me
            If aApp.AppColumnID.Equals(key) Then
                Return aApp
            End If
        Next
        Return Nothing
    End Function

    Public Sub SetController(conroller As ILibraryController) Implements IAppColumns.SetController,IConfigItems.SetController
        _Controller = conroller
    End Sub

    Public Sub AddAppColumn(appID As Guid)
        Me.Add(AppColumn.GetAppColumn(_Controller, appID)
        )
    End Sub
    Private Sub New()
    End Sub
    Private Sub New(controller as LibraryController)
        _Controller = controller
        Fetch()
    End Sub

    Public Shared Function NewAppColumns(controller As LibraryController) As AppColumns
        Return New AppColumns(controller)
    End Function
    Private Sub Fetch()

        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cmd As OleDb.OleDbCommand = cn.CreateCommand
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = "APPCOLUMN_GetAppColumns"

                Using dr As OleDb.OleDbDataReader = cmd.ExecuteReader
                    While dr.Read()
                        ' The connection is handed on while the reader is still open on it.
                        Dim bc = AppColumn.GetAppColumnByDr(_Controller,dr,cn)
                        AddHandler bc.PropertyChanged, AddressOf OnColItemChanged
                        MyBase.Add(bc)
                    End While
                End Using
            End Using
        End Using
    End Sub
    Friend Sub Update()
        Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            For Each acol In me
                ' Every column is cast to AppColumn and updated on the same open connection.
                CType(acol,AppColumn).Update(cn)
            Next
        End Using
    End Sub
    Private Sub savd() Implements IAppColumns.save,IConfigItems.save
        Update
    End Sub
    Private Sub OnColItemChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        ' Raises ItemChanged with the sender's current index, so bound controls refresh that row.
        OnListChanged(New System.ComponentModel.ListChangedEventArgs(ListChangedType.ItemChanged, Me.IndexOf(CType(sender, IAppColumn))))
    End Sub
End Class
End Namespace
