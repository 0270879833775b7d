' Holds a bindable list of project entries loaded from the catalog Projects table when the list is
' created. The provider and connection string are copied from the controller at that moment.
' SaveProjNavItemCollection saves each item and then drops the ones marked deleted.
Imports System.Data
Imports System.Data.Common
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class ProjectNavigatorItemCollection
    Inherits BindingList(Of ProjectNavigatorItem)

    Private _DBConnectionString As String = String.Empty
    Private _DBNetProviderType As String = String.Empty

    ''' <summary>
    ''' Private, so GetProjNavItemCollection is the only way to build one; the controller's settings
    ''' must be filled in before then.
    ''' </summary>
    Private Sub New(ByVal controller As ProjectNavigatorController)
        MyBase.New()
        _DBNetProviderType = controller.DBNetProviderType
        _DBConnectionString = controller.DBConnectionString
        Fetch()
    End Sub

#Region "Public ProjectNavigatorItemCollection Methods"

    Public Shared Function GetProjNavItemCollection(ByVal controller As ProjectNavigatorController) As ProjectNavigatorItemCollection
        Return New ProjectNavigatorItemCollection(controller)
    End Function

    ''' <summary>
    ''' The item is only in memory until a list save inserts it, and that happens only once it is
    ''' valid.
    ''' </summary>
    Public Function AddProjNavItem() As ProjectNavigatorItem
        Dim projnavitem As New ProjectNavigatorItem
        Me.Add(projnavitem)
        Return projnavitem
    End Function

    Public Sub SaveProjNavItemCollection()
        ' Going backward keeps RemoveAt from shifting items not yet visited. With three items,
        ' removing index 2 leaves indexes 1 and 0 unchanged. An exception from one save stops the
        ' loop, so lower-indexed items are left unsaved.
        For index = Me.Count - 1 To 0 Step -1
            Me.Item(index).Save(_DBNetProviderType, _DBConnectionString)
            If Me.Item(index).IsDeleted Then
                Me.RemoveAt(index)
            End If
        Next
    End Sub

#End Region

#Region "Private ProjectNavigatorItemCollection Methods"

    Private Sub Fetch()
        Dim cn As DbConnection = DbProviderFactories.GetFactory(_DBNetProviderType).CreateConnection
        cn.ConnectionString = _DBConnectionString

        Using (cn)
            cn.Open()
            Using cm = cn.CreateCommand
                cm.CommandType = CommandType.Text
                cm.CommandText = "SELECT        ID, AppModule, NetProvider, DataStoreConnectionString, ErrorCheckingModule " &
                    "FROM            Projects"
                Using dr As DbDataReader = cm.ExecuteReader
                    Dim pni As ProjectNavigatorItem
                    While (dr.Read())
                        ' Each item's constructor tests its own store and may query it, so the
                        ' load time grows with the number of projects.
                        pni = New ProjectNavigatorItem(dr)
                        Me.Add(pni)
                    End While
                End Using
            End Using
        End Using
    End Sub

    Private Sub HandleProjectConnectionError(ByVal ex As Exception)
        MessageBox.Show(ex.Message, "Project Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

#End Region

End Class
