Imports System.ComponentModel
Imports Quarara.Business.Valsavik.ProjectManagement

Namespace Inventory
    ''' <summary>
    ''' Bindable list of the trees of a project
    ''' </summary>
    Public Interface IProjectTrees
        Inherits IList
    End Interface

    ''' <summary>
    ''' The trees of every plot of a project, plot by plot in PlotNumber order.
    ''' </summary>
    Public Class ProjectTrees
        Inherits BindingList(Of IPlotTreesItem)
        Implements IProjectTrees

        Private Sub New()
        End Sub

        Public Shared Function GetProjectTrees(ByVal controller As LibraryController, ByVal projectID As Guid) As ProjectTrees
            Dim projectTrees As New ProjectTrees
            For Each aplot As IProjectPlot In ProjectPlots.GetProjectPlots(controller, projectID)
                For Each atree As IPlotTreesItem In PlotTrees.GetPlotTrees(controller, aplot.PlotID)
                    projectTrees.Add(atree)
                Next
            Next
            Return projectTrees
        End Function

    End Class
End Namespace
