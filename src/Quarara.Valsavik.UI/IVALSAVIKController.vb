' Extends the module controller with what the Valsavik UI needs. That covers the main view, the
' business facade, and the current project with its reservation and tree-tracking settings. It
' also covers database and output file locations, application columns and a menu click handler.
' Data-service lookups are exposed for plots, project plots and analysis runs, including adding a
' new run for a project.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Analysis
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Core.UI

Public Interface IVALSAVIKController
    Inherits IModuleController

    ReadOnly Property CFIMainView As CFIMainView
    ReadOnly Property BusinessFacade As IValsavikBusinessFacade
    ReadOnly Property CFIProject As IProject
    ReadOnly Property ProjectID As System.Guid
    ReadOnly Property ProjectReservationCode As String
    ReadOnly Property ProjectReservationName As String
    ReadOnly Property ProjectTreeTracking As TreeTrackingType

    ''' <summary>
    ''' DBConnectionString and ErrorCheckingServiceName are the only settable properties; every
    ''' other property here is read-only.
    ''' </summary>
    Property DBConnectionString As String
    ReadOnly Property DBDirectory As String
    ReadOnly Property OutputFile As String
    ReadOnly Property ErrFile As String
    Property ErrorCheckingServiceName As String

    ReadOnly Property AppColumns As IAppColumns
    Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)

    'Access to Data Service methods.
    Function GetProjectPlots(ByVal projectID As Guid) As IProjectPlots
    Function GetAnalysisRun(ByVal runID As Guid) As IAnalysisRun
    Function AddNewAnalysisRun(ByVal project As IProject) As IAnalysisRun
    Function GetAnalysisRunsForProject(ByVal projectID As Guid) As IAnalysisRuns

    'Added to support errorchecking page.
    Function GetPlot(ByVal plotID As Guid) As IPlot
End Interface
