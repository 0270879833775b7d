Imports System.ComponentModel
Imports System.Data.OleDb

Namespace Inventory
    ''' <summary>
    ''' Bindable list of plot IDs and numbers
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IPlotNumberList
        Inherits IList
    End Interface

    ''' <summary>
    ''' Plot IDs and numbers in PlotNumber order: empty, or the plots measured in one period.
    ''' </summary>
    Public Class PlotNumberList
        Inherits BindingList(Of IPlotNumberListItem)
        Implements IPlotNumberList

        ''' <summary>
        ''' Both factories set this through the private constructor. Fetch takes the connection
        ''' string and the query text from it.
        ''' </summary>
        Private _Controller As LibraryController = Nothing

        Private Sub New(ByVal controller As LibraryController)
            _Controller = controller
        End Sub

        ''' <summary>
        ''' Returns a list with no items, and no query runs, so the controller is only stored for
        ''' later use.
        ''' </summary>
        Public Shared Function NewPlotNumberList(ByVal controller As LibraryController) As PlotNumberList
            Return New PlotNumberList(controller)
        End Function

        ''' <summary>
        ''' Fetch runs before the list is returned, so the caller gets only the plots that have a
        ''' measurement row for periodID.
        ''' </summary>
        Public Shared Function GetPlotNumberListForPeriod(ByVal controller As LibraryController, ByVal periodID As Guid) As PlotNumberList
            Dim plotList As New PlotNumberList(controller)
            plotList.Fetch(periodID)
            Return plotList
        End Function

        ''' <summary>
        ''' Reads every plot, then keeps those with a measurement row in the period.
        ''' </summary>
        Private Sub Fetch(ByVal periodID As Guid)
            ' The first reader is closed before the per-plot commands run on the same connection,
            ' so every plot is collected here first.
            Dim plots As New List(Of PlotNumberListItem)
            Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                Using cm As OleDbCommand = cn.CreateCommand
                    cm.CommandType = CommandType.Text
                    ' The factory must return a PlotQueryDefinition for this list, or DirectCast
                    ' throws InvalidCastException.
                    cm.CommandText = DirectCast(_Controller.QueryDefinitionFactory(Me), PlotQueryDefinition).PlotNumberListText
                    Using dr As OleDbDataReader = cm.ExecuteReader
                        While dr.Read
                            ' Neither column is checked for NULL, and GetGuid or GetInt32 throws
                            ' on a NULL value. Items keep the row order of the query.
                            plots.Add(New PlotNumberListItem(dr.GetGuid(dr.GetOrdinal("PlotID")), dr.GetInt32(dr.GetOrdinal("PlotNumber"))))
                        End While
                    End Using
                End Using
                ' Each plot needs its own query, so N plots cost N+1 commands. Plots that are kept
                ' stay in their read order.
                For Each aplot As PlotNumberListItem In plots
                    Using cm As OleDbCommand = cn.CreateCommand
                        cm.CommandType = CommandType.Text
                        cm.CommandText = DirectCast(_Controller.QueryDefinitionFactory(Me), PlotQueryDefinition).PlotMeasurementExistInPeriodText
                        ' OleDb text commands bind parameters by position, not by name, so PlotID
                        ' then PeriodID must match the order of the placeholders in the query.
                        cm.Parameters.AddWithValue("PlotID", aplot.PlotID)
                        cm.Parameters.AddWithValue("PeriodID", periodID)
                        Using dr As OleDbDataReader = cm.ExecuteReader
                            ' Only the existence of a row matters, and no column is read. Each Add
                            ' raises ListChanged on the BindingList.
                            If dr.HasRows Then Add(aplot)
                        End Using
                    End Using
                Next
            End Using
        End Sub

    End Class
End Namespace
