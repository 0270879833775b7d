Imports System.ComponentModel
Imports System.Data.OleDb

Namespace Inventory
    ''' <summary>
    ''' Bindable list of the regen measurements for one plot. Outside code can only create it
    ''' through GetPlotRegenList.
    ''' </summary>
    Public Class PlotRegenList
        Inherits BindingList(Of IPlotRegenListItem)
        Implements IPlotRegenList

#Region " Business & UI Properties "

        ''' <summary>
        ''' Shadows the base Count only to satisfy the interface; it returns the same value.
        ''' </summary>
        Public Shadows ReadOnly Property Count() As Integer Implements IPlotRegenList.Count
            Get
                Return MyBase.Count
            End Get
        End Property

        Public Function ContainsKey(ByVal key As Guid) As Boolean Implements IPlotRegenList.ContainsKey
            Dim result As Boolean = False
            ' Every element is cast to PlotRegenListItem, so an element of any other
            ' IPlotRegenListItem type throws InvalidCastException.
            For Each item As PlotRegenListItem In Me
                If item.RegenKey.Equals(key) Then
                    result = True
                    Exit For
                End If
            Next
            Return result
        End Function

        Public Function ItemByKey(ByVal key As Guid) As IPlotRegenListItem Implements IPlotRegenList.ItemByKey
            Dim result As PlotRegenListItem = Nothing
            For Each item As PlotRegenListItem In Me
                If item.RegenKey.Equals(key) Then
                    result = item
                    Exit For
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Updates a plot regen entry in the collection
        ''' </summary>
        ''' <param name="aregenitem">The regen object that has been updated and needs
        ''' to be flowed to the grid and regen item list</param>
        ''' <remarks></remarks>
        Public Sub UpdatePlotRegenListItem(ByVal aregenitem As IRegen) Implements IPlotRegenList.UpdatePlotRegenListItem
            ' Replacing an item means removing it and adding a new one, so the updated entry moves
            ' to the end of the list instead of keeping its place.
            Dim listitem As IPlotRegenListItem = Nothing

            'find the existing item
            listitem = ItemByKey(aregenitem.RegenKey)

            'remove the existing item
            Remove(listitem)

            'add an updated listitem
            AddPlotRegenListItem(aregenitem)
        End Sub

#End Region

#Region " Local Variables "

        Private _Controller As LibraryController = Nothing

#End Region

#Region " Constructors "

        Private Sub New()
            'do not allow use of this constructor.
        End Sub

        ''' <summary>
        ''' Loads from the database right away, so a list obtained from GetPlotRegenList is always
        ''' already filled.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController, ByVal plotID As Guid)
            MyBase.New()
            'load the regen list
            _Controller = controller
            Fetch(plotID)
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Sets the user interactive mode
        ''' </summary>
        ''' <param name="controller">Controller object for the Library</param>
        ''' <remarks></remarks>
        Public Sub SetController(ByVal controller As Core.ILibraryController) Implements IPlotRegenList.SetController
            ' DirectCast throws InvalidCastException if the controller is not a LibraryController.
            _Controller = DirectCast(controller, LibraryController)
        End Sub

        Public Sub AddPlotRegenListItem(ByVal controller As Core.ILibraryController, ByVal regenkey As Guid) Implements IPlotRegenList.AddPlotRegenListItem
            Add(New PlotRegenListItem(controller, regenkey))
        End Sub

        ''' <summary>
        ''' Creates and adds a new plot regen item to the collection
        ''' </summary>
        ''' <param name="aregenitem">Regen object that contains the data needed
        ''' for a plot list item object.</param>
        ''' <remarks></remarks>
        Public Sub AddPlotRegenListItem(ByVal aregenitem As IRegen) Implements IPlotRegenList.AddPlotRegenListItem
            Add(New PlotRegenListItem(_Controller, aregenitem))
        End Sub

        Public Shared Function GetPlotRegenList(ByVal controller As LibraryController, ByVal plotID As Guid) As PlotRegenList
            Return New PlotRegenList(controller, plotID)
        End Function

        Private Sub Fetch(ByVal plotID As Guid)
            Using cn As New OleDbConnection(Me._Controller.DatabaseConnectionString)
                cn.Open()
                Using cmd As OleDbCommand = cn.CreateCommand()
                    cmd.CommandType = CommandType.Text
                    ' The factory must return a PlotQueryDefinition for this list, or DirectCast
                    ' throws.
                    cmd.CommandText = DirectCast(_Controller.QueryDefinitionFactory(Me), PlotQueryDefinition).PlotRegenListText
                    cmd.Parameters.AddWithValue("PlotID", CObj(plotID))

                    Using dr As OleDbDataReader = cmd.ExecuteReader
                        'Get each regeneration measurement corresponding to a plot.
                        While dr.Read()
                            ' Items are added in query order, which is by period year.
                            Add(New PlotRegenListItem(_Controller, dr))
                        End While
                    End Using
                End Using
            End Using
        End Sub


#End Region

    End Class
End Namespace
