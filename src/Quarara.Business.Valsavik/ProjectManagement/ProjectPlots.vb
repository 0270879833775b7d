' Loads and holds the plots of one project as a bindable list of ProjectPlot objects.
' GetProjectPlots builds it through the private constructor, which stores the controller and runs
' Fetch; Fetch adds one ProjectPlot per row of the plots query. The AddProjectPlot overloads then
' append plots by key or from an IPlot, using the same controller.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Quarara.Business.Valsavik.Inventory

Namespace ProjectManagement

    Public Class ProjectPlots
        Inherits BindingList(Of ProjectPlot)
        Implements IProjectPlots

        Private _Controller As LibraryController = Nothing

        Private Sub New()
            ' This is required by data object derived classes.
        End Sub

        ''' <summary>
        ''' The controller is stored before Fetch runs because Fetch reads its connection string and
        ''' query factory.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController, projectID As Guid)
            _Controller = controller
            Fetch(projectID)
        End Sub


        ''' <summary>
        ''' Appends without checking for duplicates, so adding the same key twice gives two entries.
        ''' </summary>
        Public Sub AddProjectPlot(plotkey As Guid) Implements IProjectPlots.AddProjectPlot
            Me.Add(New ProjectPlot(_Controller, plotkey))
        End Sub

        Public Sub AddProjectPlot(aplot As IPlot) Implements IProjectPlots.AddProjectPlot
            ' Need to distinguish which AddProjectPlot overload version for conversion of IPlot to ProjectPlot.
            Me.Add(New ProjectPlot(_Controller, aplot))
        End Sub


        Public Shared Function GetProjectPlots(ByVal controller As LibraryController, projectID As Guid) As IProjectPlots
            Return New ProjectPlots(controller, projectID)
        End Function

        Private Sub Fetch(ByVal projectID As Guid)

            Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)

                cn.Open()

                Using cm As OleDb.OleDbCommand = cn.CreateCommand
                    cm.CommandType = CommandType.Text
                    ' The factory result is cast to ProjectQueryDefinition to reach the plot-list
                    ' query text, so the factory must return that type for this list.
                    cm.CommandText = DirectCast(_Controller.QueryDefinitionFactory(Me), ProjectQueryDefinition).ProjectPlotsListText()
                    cm.Parameters.AddWithValue("ProjectID", projectID)
                    Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
                        ' One ProjectPlot per row, in the order the query returns rows; no rows
                        ' leaves the list empty.
                        While dr.Read
                            Me.Add(New ProjectPlot(_Controller, dr))
                        End While
                    End Using
                End Using

            End Using

        End Sub

    End Class
End Namespace
