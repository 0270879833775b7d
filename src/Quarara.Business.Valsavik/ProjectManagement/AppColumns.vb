Imports System.Data.Common
Imports System.Data.OleDb
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Core
Imports System.ComponentModel
Namespace ProjectManagement

''' <summary>
''' Implements the <see cref="IAppColumns"/> interface. A "database" 
''' for tracking the columns in alternative displays
''' of any <see cref="IAppRecord"/> type, necessary
''' for displaying an <see cref="IAppRecord"/> in its proper format
''' regardless of the application changes that may occur over time.
''' </summary>
Public Class AppColumns
    Inherits BindingList(Of IAppColumn)
    Implements IAppColumns
    ''' <summary>
    ''' Returns the number of lists and columns in the register
    ''' </summary>
    ''' <returns>The number of <see cref="IAppColumn"/> in this register</returns>
    Public Shadows ReadOnly Property Count As Integer Implements IAppColumns.Count
        Get
            ' Shadows hides the base Count for callers that use this class type. Both properties
            ' report the same number.
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns true if the indicated AppColimn exists in this collection
    ''' </summary>
    ''' <param name="key">The AppColumnID being sought.</param>
    ''' <returns>True, if the AppColumnID is in this collection.</returns>
    Public Function ContainsKey(key As Guid) As Boolean Implements IAppColumns.ContainsKey
        Dim found = False
        ' The As AppColumn loop variable casts each item, so an IAppColumn of another class throws
        ' InvalidCastException here. ItemByKey does not cast.
        For Each col As AppColumn In Me
            If col.AppColumnID.Equals(key) Then
                found = True
                Exit For
            End If
        Next col
        Return found
    End Function

    ''' <summary>
    ''' Returns the column with the indicated ID
    ''' </summary>
    ''' <param name="key">The AppColumnID for which to return the column Information.</param>
    ''' <returns>The information of the sought column.</returns>
    Public Function ItemByKey(key As Guid) As IAppColumn Implements IAppColumns.ItemByKey
        Dim item As IAppColumn = Nothing
        For Each col In Me
            If col.AppColumnID.Equals(key) Then
                item = col
                Exit For
            End If
        Next
        ' Returns Nothing when no column has the ID. Otherwise the first match wins.
        Return item
    End Function

    Dim _Controller As LibraryController = Nothing
    Public Sub SetController(controller As ILibraryController) Implements IAppColumns.SetController
        _Controller = controller
    End Sub

    ''' <summary>
    ''' Adds the indicated AppID in the database to this register.
    ''' </summary>
    ''' <param name="appID">The identifier of the column to be added to this register</param>
    Public Sub AddAppColumn(appID As Guid) Implements IAppColumns.AddAppColumn
        ' Columns read in Fetch get a PropertyChanged handler, but this one does not, so its later
        ' changes raise no ItemChanged.
        Me.Add(AppColumn.GetAppColumn(_Controller, appID))
    End Sub

    ''' <summary>
    ''' With both constructors private, NewAppColumns is the only way to create the register, and
    ''' each call reads the database.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Initializes this classes instance data
    ''' </summary>
    Private Sub New(controller As LibraryController)
        _Controller = controller
        Fetch()
    End Sub

    Public Shared Function NewAppColumns(controller As LibraryController) As AppColumns
        Return New AppColumns(controller)
    End Function

    Private Sub Fetch()
        Using cn = New OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            Using cm = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "APPCOLUMN_GetAppColumns"

                Using datareader = cm.ExecuteReader
                    While datareader.Read
                        Dim col = AppColumn.GetAppColumnByDr(_Controller, datareader, cn)
                        AddHandler col.PropertyChanged, AddressOf OnColItemChanged
                        MyBase.Add(col)
                    End While
                End Using
            End Using
        End Using
    End Sub

    Friend Sub Update()
        Using cn = New OleDbConnection(_Controller.DatabaseConnectionString)
            cn.Open()
            ' All columns are written through one connection, in list order, with no transaction
            ' around them.
            For Each col As AppColumn In Me
                col.Update(cn)
            Next
        End Using
    End Sub

    Private Sub save() Implements IAppColumns.save
        Update()
    End Sub

    Private Sub OnColItemChanged(ByVal sender As Object,
                     ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        'We have to renotify any listener that this item has changed.
        Dim index = Me.IndexOf(sender)
        If index >= 0 Then
            OnListChanged(New ListChangedEventArgs(ListChangedType.ItemChanged, index))
        End If
    End Sub

End Class
End Namespace
