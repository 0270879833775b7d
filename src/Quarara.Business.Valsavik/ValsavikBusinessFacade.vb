Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik.Analysis
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik

''' <summary>
''' The CFIBusinessFacade class is the "front door" to all Library services.
''' </summary>
Public Class ValsavikBusinessFacade
    Inherits LibraryFacadeBase
    Implements IValsavikBusinessFacade

#Region "Validation Services Wrapper"

    ''' <summary>
    ''' Returns a collection of all the validation rules
    ''' </summary>
    ''' <value>Rule collection object</value>
    ''' <remarks></remarks>
    ReadOnly Property ValidationList As ICFIValidationCollection Implements IValsavikBusinessFacade.ValidationList
        Get
            ' Rules are fetched for the controller's current project on every read. Reading
            ' CFIProject.ProjectID raises a NullReferenceException while Controller.CFIProject
            ' is Nothing.
            Return Controller.ValidationService.GetCFIValidationRuleCollection(CFIProject.ProjectID)
        End Get
    End Property


    ''' <summary>
    ''' Returns the validation object for the library
    ''' </summary>
    '''	<remarks>Allows you to test validation functions</remarks>
    ReadOnly Property Validation As ICFIValidation Implements IValsavikBusinessFacade.Validation
        Get
            ' The validation object is scoped to the current project and requested anew on
            ' each read, so it follows any change of the controller's project.
            Return Controller.ValidationService.GetCFIValidation(CFIProject.ProjectID)
        End Get
    End Property

#End Region

#Region "ProjectManagement"

    ''' <summary>
    ''' Retrieves an existing project with given projectID
    ''' </summary>
    ''' <param name="projectID">The Guid of the project in the DB</param>
    ''' <returns>An IProject Interface</returns>
    Public Function GetProject(projectID As Guid) As IProject Implements IValsavikBusinessFacade.GetProject
        ' Every factory in this facade receives the facade's own Controller. The objects it
        ' returns therefore share this facade's library context rather than one chosen by the
        ' caller.
        Return Project.GetProject(Controller, projectID)
    End Function

    ''' <summary>
    ''' Creates a new project with the given reservationID
    ''' </summary>
    ''' <param name="reservationID">The Guid of the reservation, sourced from CFI1</param>
    ''' <returns>An IProject Interface</returns>
    Public Function NewProject(reservationID As Guid) As IProject Implements IValsavikBusinessFacade.NewProject
        ' A new project is keyed by its reservation, not by a project ID. The project's own ID
        ' is not an input here.
        Return Project.NewProject(Controller, reservationID)
    End Function

    ''' <summary>
    ''' Retrieves the project plot information for an analysis project
    ''' </summary>
    ''' <param name="projectID">The Guid of the project in the DB</param>
    ''' <returns>An IProjectPlots Interface</returns>
    Public Function GetProjectPlots(projectID As Guid) As IProjectPlots Implements IValsavikBusinessFacade.GetProjectPlots
        ' Returns the plot listing used for analysis projects, looked up by project ID.
        Return ProjectPlots.GetProjectPlots(Controller, projectID)
    End Function

    ''' <summary>
    ''' Creates a new analysis project with the given projectID
    ''' </summary>
    ''' <param name="projectID">The Guid of the project</param>
    ''' <returns>An IAnalysisProject Interface</returns>
    Public Function NewAnalysisProject(projectID As Guid) As IAnalysisProject Implements IValsavikBusinessFacade.NewAnalysisProject
        ' Takes the ID of an existing project rather than a reservation, unlike NewProject.
        Return AnalysisProject.NewAnalysisProject(Controller, projectID)
    End Function


    ''' <summary>
    ''' Retrieves an existing analysis projectwith given projectID
    ''' </summary>
    ''' <param name="projectID">The Guid of the project in the DB</param>
    ''' <returns>An IAnalysisProject Interface</returns>
    Public Function GetAnalysisProject(projectID As Guid) As IAnalysisProject Implements IValsavikBusinessFacade.GetAnalysisProject
        Return AnalysisProject.GetAnalysisProject(Controller, projectID)
    End Function


    ''' <summary>
    ''' Determines if an analysis project record exists
    ''' </summary>
    ''' <param name="projectID">The Guid of the project</param>
    ''' <returns>A Boolean</returns>
    Public Function AnalysisProjectExists(projectID As Guid) As Boolean Implements IValsavikBusinessFacade.AnalysisProjectExists
        ' Only checks whether the record exists, so callers can choose between
        ' GetAnalysisProject and NewAnalysisProject.
        Return AnalysisProject.ProjectExists(Controller, projectID)
    End Function


#End Region

#Region "AnalysisRun"
    ''' <summary>
    ''' Creates a new analyis run
    ''' </summary>
    ''' <param name="parentproject">An analysis project</param>
    ''' <returns>An IAnalysisRun Interface</returns>
    Public Function NewAnalysisRun(parentproject As IProject) As IAnalysisRun Implements IValsavikBusinessFacade.NewAnalysisRun
        ' Takes the parent project object, not its ID, so the caller must already hold a
        ' loaded project.
        Return Analysis.AnalysisRun.NewAnalysisRun(Controller, parentproject)
    End Function

    ''' <summary>
    ''' Retrieves an existing analysis run from the DB
    ''' </summary>
    ''' <param name="runID">The Guid of the run</param>
    ''' <returns>IAnalysisRun</returns>
    Public Function GetAnalysisRun(runID As Guid) As IAnalysisRun Implements IValsavikBusinessFacade.GetAnalysisRun
        Return Analysis.AnalysisRun.GetAnalysisRun(Controller, runID)
    End Function

    ''' <summary>
    ''' Gets the analysis run for a project
    ''' </summary>
    ''' <param name="projectID">The Guid of the project</param>
    ''' <returns>A collection of AnalysisRuns</returns>
    Public Function GetAnalysisRunsForProject(projectID As Guid) As IAnalysisRuns Implements IValsavikBusinessFacade.GetAnalysisRunsForProject
        ' Returns the runs of one project as a collection; single runs are loaded with
        ' GetAnalysisRun.
        Return Analysis.AnalysisRuns.GetAnalysisRunsForProject(Controller, projectID)
    End Function


#End Region

#Region "Specifications"
    ''' <summary>
    ''' Creates a new AppColumns object
    ''' </summary>
    ''' <returns>A new AppColumns object</returns>
    ''' <remarks>The AppColumns contain all the necessary 
    ''' elements to create app filters</remarks>
    Function NewAppColumns() As IAppColumns Implements IValsavikBusinessFacade.NewAppColumns
        ' Built only from the controller, with no project or run argument.
        Return ProjectManagement.AppColumns.NewAppColumns(Controller)
    End Function
#End Region

#Region "Periods"

    ''' <summary>
    ''' Gets a np period
    ''' </summary>
    ''' <param name="parentproject">An existing project</param>
    ''' <returns>A new period for a project</returns>
    Function NewPeriod(parentproject As IProject) As IPeriod Implements IValsavikBusinessFacade.NewPeriod
        ' Like NewAnalysisRun, this takes the parent project object rather than its ID.
        Return Period.NewPeriod(Controller, parentproject)
    End Function

    ''' <summary>
    ''' Returns a period from the data source
    ''' </summary>
    ''' <param name="periodID">The Guid of an existing periodd</param>
    ''' <returns>An IPeriod interfave</returns>
    Function GetPeriod(periodID As Guid) As IPeriod Implements IValsavikBusinessFacade.GetPeriod
        Return Period.GetPeriod(Controller, periodID)
    End Function

    ''' <summary>
    ''' Gets a np period collection
    ''' </summary>
    ''' <returns>An empty collection of periods</returns>
    Function NewPeriods() As IPeriods Implements IValsavikBusinessFacade.NewPeriods
        ' Returns an empty collection bound to the controller; GetPeriodsForProject returns a
        ' filled one.
        Return Periods.NewPeriods(Controller)
    End Function


    ''' <summary>
    ''' Get the collection of project periods from the data source
    ''' </summary>
    ''' <param name="projectID">The GUID of the project</param>
    ''' <returns>A IPeriod collection</returns>
    ''' <remarks></remarks>
    Function GetPeriodsForProject(projectID As Guid) As IPeriods Implements IValsavikBusinessFacade.GetPeriodsForProject
        Return Periods.GetPeriodsForProject(Controller, projectID)
    End Function


#End Region

#Region "Plot"

    ''' <summary>
    ''' A plot is created under a project ID, whereas trees and regen are created under a plot.
    ''' </summary>
    Function NewPlot(projectID As Guid) As IPlot Implements IValsavikBusinessFacade.NewPlot
        Return Plot.NewPlot(Controller, projectID)
    End Function

    Function NewPlot(projectID As Guid, plotID As Guid) As IPlot Implements IValsavikBusinessFacade.NewPlot
        Return Plot.NewPlot(Controller, projectID, plotID)
    End Function

    Function GetPlot(plotID As Guid) As IPlot Implements IValsavikBusinessFacade.GetPlot
        Return Plot.GetPlot(Controller, plotID)
    End Function

    ''' <summary>
    ''' Empty list; GetPlotNumberListForPeriod returns one filled for a period.
    ''' </summary>
    Function NewPlotNumberList() As IPlotNumberList Implements IValsavikBusinessFacade.NewPlotNumberList
        Return PlotNumberList.NewPlotNumberList(Controller)
    End Function

    ''' <summary>
    ''' plotNumber is Int16 here while IPlotNumberListItem.PlotNumber is Int32, so numbers above
    ''' 32767 cannot pass through this method.
    ''' </summary>
    Function NewPlotNumberListItem(plotID As Guid, plotNumber As Int16) _
        As IPlotNumberListItem Implements IValsavikBusinessFacade.NewPlotNumberListItem

        ' Built directly and without the controller, unlike the other plot objects in this
        ' facade.
        Return New PlotNumberListItem(plotID, plotNumber)
    End Function


    Function GetPlotNumberListForPeriod(periodID As Guid) As IPlotNumberList _
        Implements IValsavikBusinessFacade.GetPlotNumberListForPeriod

        Return PlotNumberList.GetPlotNumberListForPeriod(Controller, periodID)
    End Function


    Function GetPlotTrees(plotID As Guid) As IPlotTrees _
        Implements IValsavikBusinessFacade.GetPlotTrees

        Return PlotTrees.GetPlotTrees(Controller, plotID)
    End Function


    Function GetPlotRegenList(plotID As Guid) As IPlotRegenList _
        Implements IValsavikBusinessFacade.GetPlotRegenList

        Return PlotRegenList.GetPlotRegenList(Controller, plotID)
    End Function

    ''' <summary>
    ''' Both arguments are objects, so the plot and the period must already be loaded.
    ''' </summary>
    Function PlotMeasurementExistsInPeriod(aplot As IPlot, aperiod As IProjectPeriod) As Boolean _
        Implements IValsavikBusinessFacade.PlotMeasurementExistsInPeriod
        Return Plot.MeasurementExistsInPeriod(Controller, aplot, aperiod)
    End Function

    ''' <summary>
    ''' One overload checks by plot object and the other by plot ID; both go to Plot.Exists with
    ''' the facade's controller.
    ''' </summary>
    Function PlotExists(aplot As IPlot) As Boolean _
        Implements IValsavikBusinessFacade.PlotExists

        Return Plot.Exists(Controller, aplot)
    End Function

    Function PlotExists(aplotid As Guid) As Boolean _
        Implements IValsavikBusinessFacade.PlotExists

        Return Plot.Exists(Controller, aplotid)
    End Function

    ''' <summary>
    ''' The overload without a key builds the plot process list from the controller alone.
    ''' GetPlotProcessListKey narrows it by a string plot key.
    ''' </summary>
    Function GetPlotProcessList() As IProcessList Implements IValsavikBusinessFacade.GetPlotProcessList
        Return New PlotProcessList(Controller)
    End Function

    Function GetPlotProcessListKey(plotKey As String) As IProcessList Implements IValsavikBusinessFacade.GetPlotProcessListKey
        Return New PlotProcessList(Controller, plotKey)
    End Function

#End Region
#Region "Tree"
    Function GetProjectTrees(projectID As Guid) As IProjectTrees Implements IValsavikBusinessFacade.GetProjectTrees
        Return ProjectTrees.GetProjectTrees(Controller, projectID)
    End Function


    ''' <summary>
    ''' Three ways to create a tree: from a plot object, from a plot ID, or from a plot ID plus
    ''' a tree ID supplied by the caller.
    ''' </summary>
    Function NewTree(containingplot As IPlot) As ITree _
     Implements IValsavikBusinessFacade.NewTree
        Return Tree.NewTree(Controller, containingplot)
    End Function

    Function NewTree(plotid As Guid) As ITree _
        Implements IValsavikBusinessFacade.NewTree
        Return Tree.NewTree(Controller, plotid)
    End Function

    Function NewTree(plotID As Guid, treeID As Guid) As ITree _
        Implements IValsavikBusinessFacade.NewTree
        Return Tree.NewTree(Controller, plotID, treeID)
    End Function

    Function GetTree(treeID As Guid) As ITree Implements IValsavikBusinessFacade.GetTree
        Return Tree.GetTree(Controller, treeID)
    End Function

    ''' <summary>
    ''' Trees can be looked up either by Guid or by string key; the two are separate overloads.
    ''' </summary>
    Function GetTree(treeKey As String) As ITree Implements IValsavikBusinessFacade.GetTree
        Return Tree.GetTree(Controller, treeKey)
    End Function

    ''' <summary>
    ''' Checks for a measurement record in the period. TreeCalculatedExistsInPeriod checks for
    ''' calculated values instead.
    ''' </summary>
    Function TreeMeasurementExistsInPeriod(atree As ITree, aperiod As IProjectPeriod) As Boolean _
        Implements IValsavikBusinessFacade.TreeMeasurementExistsInPeriod
        Return Tree.MeasurementExistsInPeriod(Controller, atree, aperiod)
    End Function

    Function TreeCalculatedExistsInPeriod(atree As ITree, aperiod As IProjectPeriod) As Boolean _
        Implements IValsavikBusinessFacade.TreeCalculatedExistsInPeriod
        Return Tree.CalculatedExistsInPeriod(Controller, atree, aperiod)
    End Function

    Function TreeExists(atree As ITree) As Boolean _
        Implements IValsavikBusinessFacade.TreeExists

        Return Tree.Exists(Controller, atree)
    End Function

    Function TreeExists(atreeid As Guid) As Boolean _
        Implements IValsavikBusinessFacade.TreeExists

        Return Tree.Exists(Controller, atreeid)
    End Function

    ''' <summary>
    ''' Keyed by a plot key, so the list covers the trees of one plot.
    ''' </summary>
    Function GetTreeProcessList(plotKey As String) As IProcessList Implements IValsavikBusinessFacade.GetTreeProcessList
        Return New TreeProcessList(Controller, plotKey)
    End Function

    ''' <summary>
    ''' A separate list from GetTreeProcessList, built from the same plot key.
    ''' </summary>
    Function GetTreeCalculationList(plotKey As String) As IProcessList Implements IValsavikBusinessFacade.GetTreeCalculationList
        Return New TreeCalculationList(Controller, plotKey)
    End Function


#End Region

#Region "Species"

    ''' <summary>
    ''' This is the only member here that uses a controller passed by the caller rather than the
    ''' facade's own Controller.
    ''' </summary>
    Function DefineSpecies(controller As ILibraryController, speciesCode As Short) As ISpecies _
        Implements IValsavikBusinessFacade.DefineSpecies
        Return Species.DefineSpecies(controller, speciesCode)
    End Function

#End Region

#Region "Regen"
    Function NewRegen(containingplot As IPlot) As IRegen _
        Implements IValsavikBusinessFacade.NewRegen
        ' Qualified with the Inventory namespace; the overloads mirror NewTree.
        Return Inventory.Regen.NewRegen(Controller, containingplot)
    End Function

    Function NewRegen(plotID As Guid) As IRegen _
        Implements IValsavikBusinessFacade.NewRegen

        Return Inventory.Regen.NewRegen(Controller, plotID)
    End Function


    Function NewRegen(plotID As Guid, regenID As Guid) As IRegen _
        Implements IValsavikBusinessFacade.NewRegen

        Return Inventory.Regen.NewRegen(Controller, plotID, regenID)
    End Function


    ''' <summary>
    ''' Despite the name regenkey, the key is a Guid, matching IRegen.RegenKey.
    ''' </summary>
    Function GetRegen(regenkey As Guid) As IRegen _
        Implements IValsavikBusinessFacade.GetRegen

        Return Inventory.Regen.GetRegen(Controller, regenkey)
    End Function

    Function RegenExists(aregen As IRegen) As Boolean _
        Implements IValsavikBusinessFacade.RegenExists

        Return Inventory.Regen.Exists(Controller, aregen)
    End Function

    Function RegenExists(aregenkey As Guid) As Boolean _
        Implements IValsavikBusinessFacade.RegenExists

        Return Inventory.Regen.Exists(Controller, aregenkey)
    End Function

    Function GetRegenProcessList(PlotKey As String) As IProcessList _
        Implements IValsavikBusinessFacade.GetRegenProcessList

        ' Keyed by a string plot key, like the tree process lists.
        Return New RegenProcessList(Controller, PlotKey)
    End Function

#End Region
    ''' <summary>
    '''   Library cote - CFI specific elements
    ''' </summary>
    ''' <remarks></remarks>
    ReadOnly Property MeasurementPeriods As IProjectPeriods Implements IValsavikBusinessFacade.MeasurementPeriods
        Get
            ' This and the properties below read the controller on every access; the facade
            ' keeps no copy of its own.
            Return Controller.MeasurementPeriods
        End Get
    End Property

    ''' <summary>
    '''   Retrieves the current measurement period
    ''' </summary>
    ''' <value>IProjectPeriod</value>
    '''   <remarks>Empty if project not started</remarks>
    ReadOnly Property CurrentMeasurementPeriod As IProjectPeriod Implements IValsavikBusinessFacade.CurrentMeasurementPeriod
        Get
            Return Controller.CurrentMeasurementPeriod
        End Get
    End Property

    ''' <summary>
    '''   Retrieves the prior measurement period
    ''' </summary>
    ''' <value>IProjectPeriod</value>
    '''   <remarks>The period that occurs prior to the current measurement period</remarks>
    ReadOnly Property LastMeasurementPeriod As IProjectPeriod Implements IValsavikBusinessFacade.LastMeasurementPeriod
        Get
            ' Part of the sequence current, last, tertiary. Each is read separately from the
            ' controller and not derived from the others here.
            Return Controller.LastMeasurementPeriod
        End Get
    End Property


    ''' <summary>
    '''   Retrieves the tertiary (previous) measurement period
    ''' </summary>
    ''' <value>IProjectPeriod</value>
    '''   <remarks>The period that occurs prior to the current measurement period</remarks>
    ReadOnly Property TertiaryMeasurementPeriod As IProjectPeriod _
        Implements IValsavikBusinessFacade.TertiaryMeasurementPeriod
        Get
            Return Controller.TertiaryMeasurementPeriod
        End Get
    End Property

    '''   <summary>
    '''     Retrieves the current CFI project
    '''   </summary>
    '''   <value>IProject</value>
    '''     <remarks></remarks>
    ReadOnly Property CFIProject As IProject Implements IValsavikBusinessFacade.CFIProject
        Get
            Return Controller.CFIProject
        End Get
    End Property

    '''   <summary>
    '''     Gets the projectID from the CFIProject interface
    '''   </summary>
    '''   <value>Guid</value>
    '''     <remarks>This is merely a convenience method</remarks>
    ReadOnly Property ProjectID As Guid Implements IValsavikBusinessFacade.ProjectID
        Get
            ' Read from Controller.ProjectID directly. The validation properties above use
            ' CFIProject.ProjectID instead, and both come from the controller.
            Return Controller.ProjectID
        End Get
    End Property


    '''   <summary>
    '''     Gets the reservationCode from the CFIProject interface
    '''   </summary>
    '''   <value>string</value>
    '''     <remarks>This is merely a convenience method</remarks>
    ReadOnly Property ProjectReservationCode As String Implements IValsavikBusinessFacade.ProjectReservationCode
        Get
            Return Controller.ProjectReservationCode
        End Get
    End Property

    '''   <summary>
    '''     Gets the reserationName from the CFIProject interface
    '''   </summary>
    '''   <value>string</value>
    '''     <remarks>This is merely a convenience method</remarks>
    ReadOnly Property ProjectReservationName As String Implements IValsavikBusinessFacade.ProjectReservationName
        Get
            Return Controller.ProjectReservationName
        End Get
    End Property

    '''   <summary>
    '''     The tracking type for trees
    '''   </summary>
    '''   <value>TreeTrackingType</value>
    '''     <remarks>This is merely a convenience method</remarks>
    ReadOnly Property ProjectTreeTracking As TreeTrackingType _
        Implements IValsavikBusinessFacade.ProjectTreeTracking
        Get
            Return Controller.ProjectTreeTracking
        End Get
    End Property


    ''' <summary>
    ''' Returns the controller's list unchanged.
    ''' </summary>
    Public Function GetPlotTypes() As IList(Of PlotTypeListItem) Implements IValsavikBusinessFacade.GetPlotTypes
        Return Controller.GetPlotTypes()
    End Function
End Class
