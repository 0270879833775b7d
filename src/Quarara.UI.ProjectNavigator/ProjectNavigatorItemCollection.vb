' Holds the items listed in the central Projects table as a bindable list. The provider name and
' connection string are taken from a ProjectNavigatorController once, at construction.
' Construction loads every row, and each item also probes its own data store. Items from
' AddProjNavItem start blank and new. SaveProjNavItemCollection writes every item back and drops
' the deleted ones.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class ProjectNavigatorItemCollection
  Inherits BindingList(Of ProjectNavigatorItem)


  Private _DBConnectionString As String = String.Empty
  Private _DBNetProviderType As String = String.Empty

  ''' <summary>
  ''' Private, so instances come only from GetProjNavItemCollection.
  ''' </summary>
  Private Sub New(ByVal controller As ProjectNavigatorController)
    _DBNetProviderType = controller.DBNetProviderType
    _DBConnectionString = controller.DBConnectionString
    Fetch()

  End Sub

  Public Shared Function GetProjNavItemCollection(ByVal controller As ProjectNavigatorController) As ProjectNavigatorItemCollection
    Dim result As ProjectNavigatorItemCollection = Nothing
    result = New ProjectNavigatorItemCollection(controller)
    Return result

  End Function

  Public Function AddProjNavItem() As ProjectNavigatorItem
    Dim result As New ProjectNavigatorItem

    Me.Add(result)
    Return result
  End Function

  Public Sub SaveProjNavItemCollection()
    ' Runs backwards so RemoveAt doesn't shift items that are still to be visited. An exception
    ' from one Save ends the loop, so items at lower indexes stay unsaved.
    For index As Integer = Me.Count - 1 To 0 Step -1

      Me(index).Save(_DBNetProviderType, _DBConnectionString)
      ' A new item that was removed is dropped here without touching the table, because Save skips
      ' it.
      If Me(index).IsDeleted Then Me.RemoveAt(index)

    Next
  End Sub

  Private Sub Fetch()

    Dim dbp As DbProviderFactory = DbProviderFactories.GetFactory(_DBNetProviderType)
    Dim dbc As DbConnection = dbp.CreateConnection()

    dbc.ConnectionString = _DBConnectionString
    Using dbc
      dbc.Open()
      Using cm As DbCommand = dbc.CreateCommand
        cm.CommandType = CommandType.Text
        cm.CommandText = "SELECT        ID, AppModule, NetProvider, DataStoreConnectionString, ErrorCheckingModule FROM            Projects"

        Using dr As DbDataReader = cm.ExecuteReader
          Dim p As ProjectNavigatorItem = Nothing
          While dr.Read

            p = New ProjectNavigatorItem(dr)
            Me.Add(p)

          End While

        End Using
      End Using
    End Using

  End Sub


  Private Sub HandleProjectConnectionError(ByVal ex As Exception)
    System.Windows.Forms.MessageBox.Show(ex.Message, _
          "Project Connection Error", _
           System.Windows.Forms.MessageBoxButtons.OK, _
          System.Windows.Forms.MessageBoxIcon.Error)

  End Sub

End Class
