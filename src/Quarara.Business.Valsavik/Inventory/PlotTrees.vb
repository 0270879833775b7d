Imports System.ComponentModel
Imports System.Data.OleDb

Namespace Inventory
    ''' <summary>
    ''' Bindable list of the trees on one plot. It is loaded by PlotID on its own connection, or by
    ''' PlotKey on a connection the caller supplies.
    ''' </summary>
    Public Class PlotTrees
        Inherits BindingList(Of IPlotTreesItem)
        Implements IPlotTrees

#Region " Business & UI Properties "

        Public Shadows ReadOnly Property Count() As Integer Implements IPlotTrees.Count
            Get
                Return MyBase.Count
            End Get
        End Property

        Public Function ContainsKey(ByVal key As Guid) As Boolean Implements IPlotTrees.ContainsKey
            Dim result As Boolean = False
            ' Every element is cast to PlotTreesItem, so any other IPlotTreesItem type in the list
            ' throws InvalidCastException.
            For Each item As PlotTreesItem In Me
                If item.TreeKey.Equals(key) Then
                    result = True
                    Exit For
                End If
            Next
            Return result
        End Function

        Public Function ItemByKey(ByVal key As Guid) As IPlotTreesItem Implements IPlotTrees.ItemByKey
            Dim result As PlotTreesItem = Nothing
            For Each item As PlotTreesItem In Me
                If item.TreeKey.Equals(key) Then
                    result = item
                    Exit For
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Updates a plot tree entry in the collection
        ''' </summary>
        ''' <param name="atree">The tree object that has been updated and needs
        ''' to be flowed to the grid and tree item list</param>
        ''' <remarks></remarks>
        Public Sub UpdatePlotTree(ByVal atree As ITree) Implements IPlotTrees.UpdatePlotTree
            ' Replacing a tree means removing it and adding a new one, so the updated tree moves
            ' to the end and no longer follows TreeNumber order.
            Dim listitem As IPlotTreesItem = Nothing

            'find the existing item
            listitem = ItemByKey(atree.TreeID)

            'remove the existing item
            Remove(listitem)

            'add an updated listitem
            AddPlotTree(atree)
        End Sub

#End Region

#Region " Local Variables "

        Private _Controller As LibraryController = Nothing

#End Region

#Region " Constructors "

        Private Sub New()
            'do not allow use of this constructor.
        End Sub

        Private Sub New(ByVal controller As LibraryController, ByVal plotID As Guid)
            MyBase.New()
            'load the tree list
            _Controller = controller
            Fetch(plotID)
        End Sub

        ''' <summary>
        ''' Uses the caller's connection. This list neither opens nor closes it.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController, ByVal plotKey As String, ByVal cn As OleDbConnection)
            MyBase.New()
            'load the tree list
            _Controller = controller
            Fetch(plotKey, cn)
        End Sub

#End Region

#Region " Methods "

        Public Sub AddPlotTree(ByVal treekey As Guid) Implements IPlotTrees.AddPlotTree
            ' Builds the item by loading the full tree by key, which costs one database round trip
            ' per call.
            Add(New PlotTreesItem(Me._Controller, treekey))
        End Sub

        ''' <summary>
        ''' Creates and adds a new plot trees item to the collection
        ''' </summary>
        ''' <param name="atree">Tree object that contains the data needed
        ''' for a plot list item object.</param>
        ''' <remarks></remarks>
        Public Sub AddPlotTree(ByVal atree As ITree) Implements IPlotTrees.AddPlotTree
            Add(New PlotTreesItem(_Controller, atree))
        End Sub

        Public Shared Function GetPlotTrees(ByVal controller As LibraryController, ByVal plotID As Guid) As PlotTrees
            Return New PlotTrees(controller, plotID)
        End Function

        ''' <summary>
        ''' For callers that already hold an open connection. The connection must be open, and it
        ''' stays open afterwards.
        ''' </summary>
        Public Shared Function GetPlotTrees(ByVal controller As LibraryController, _
                                            ByVal plotKey As String, ByVal cn As OleDbConnection) _
            As PlotTrees
            Return New PlotTrees(controller, plotKey, cn)
        End Function

        Private Sub Fetch(ByVal plotID As Guid)
            ' This connection is private to the call and is closed when the Using block ends, even
            ' on error.
            Using cn As New OleDbConnection(Me._Controller.DatabaseConnectionString)
                cn.Open()

                Using cmd As OleDbCommand = cn.CreateCommand()
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = DirectCast(_Controller.QueryDefinitionFactory(Me), PlotQueryDefinition).PlotTreesListText
                    cmd.Parameters.AddWithValue("PlotID", CObj(plotID))

                    Using dr As OleDbDataReader = cmd.ExecuteReader
                        'Get each tree corresponding to the plot
                        While dr.Read()
                            ' Trees arrive in TreeNumber order from the query.
                            Add(New PlotTreesItem(_Controller, dr))
                        End While
                    End Using
                End Using
            End Using
        End Sub

        Private Sub Fetch(ByVal plotKey As String, ByVal cn As OleDbConnection)
            ' The connection must already be open, because ExecuteReader throws
            ' InvalidOperationException on a closed one.
            Using cmd As OleDbCommand = cn.CreateCommand()
                cmd.CommandType = CommandType.Text
                cmd.CommandText = DirectCast(_Controller.QueryDefinitionFactory(Me), PlotQueryDefinition).PlotTreesProcessListText
                cmd.Parameters.AddWithValue("PlotKey", CObj(plotKey))

                Using dr As OleDbDataReader = cmd.ExecuteReader
                    'Get each tree corresponding to the plot
                    While dr.Read()
                        Add(New PlotTreesItem(_Controller, dr))
                    End While
                End Using
            End Using
        End Sub

#End Region

    End Class
End Namespace
