Imports Quarara.Business.Valsavik.Analysis
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Validation.Valsavik

''' <summary>
'''   The CFIBusinessFacade interface is the "front door" to all Library services.
''' </summary>
<CLSCompliant(False)>
Public Interface IValsavikBusinessFacade

#Region "Validation Services Wrapper"

    '''   <summary>
    '''     Returns a collection of all the validation rules
    '''   </summary>
    ''' <value>Rule collection object</value>
    '''   <remarks></remarks>
    ReadOnly Property ValidationList() As ICFIValidationCollection

    '''   <summary>
    '''     Returns the validation object for the library
    '''   </summary>
    '''   <remarks>Allows you to test validation functions</remarks>
    ReadOnly Property Validation() As ICFIValidation

#End Region

#Region "ProjectManagement"
    '''   <summary>
    '''     Retrieves an existing project with given projectID
    '''   </summary>
    '''   <param name="projectID">The Guid of the project in the DB</param>
    '''   <returns>An Project Interface</returns>
    Function GetProject(projectID As Guid) As IProject

    '''   <summary>
    '''     Creates a new project with the given reservationID
    '''   </summary>
    '''   <param name="reservationID">The Guid of the reservation, sourced from CFI1</param>
    '''   <returns>An IProject Interface</returns>
    Function NewProject(reservationID As Guid) As IProject

    '''   <summary>
    '''     Retrieves the project plot information for an analysis project
    '''   </summary>
    '''   <param name="projectID">The Guid of the project in the DB</param>
    '''   <returns>An IProjectPlots Interface</returns>
    Function GetProjectPlots(projectID As Guid) As IProjectPlots

    '''   <summary>
    '''     Creates a new analysis project with the given projectID
    '''   </summary>
    '''   <param name="projectID">A projectID</param>
    '''   <returns>An IAnalysisProject Interface</returns>
    Function NewAnalysisProject(projectID As Guid) As IAnalysisProject

    '''   <summary>
    '''     Retrieves an existing analysis projectwith given projectID
    '''   </summary>
    '''   <param name="projectID">The Guid of the project in the DB</param>
    '''   <returns>An IAnalysisProject Interface</returns>
    Function GetAnalysisProject(projectID As Guid) As IAnalysisProject

    '''   <summary>
    '''     Determines if an analysis project record exists
    '''   </summary>
    '''   <param name="projectID">A projectID</param>
    '''   <returns>A Boolean</returns>
    Function AnalysisProjectExists(projectID As Guid) As Boolean

#End Region

#Region "AnalysisRun"
    ''' <summary>
    ''' Takes the parent project object, not its ID.
    ''' </summary>
    Function NewAnalysisRun(parentproject As IProject) As IAnalysisRun

    Function GetAnalysisRun(runID As Guid) As IAnalysisRun

    Function GetAnalysisRunsForProject(projectID As Guid) As IAnalysisRuns

#End Region

#Region "Specifications"
    ''' <summary>
    ''' Built from the implementation's controller alone.
    ''' </summary>
    Function NewAppColumns() As IAppColumns

#End Region

#Region "Periods"

    ''' <summary>
    ''' NewPeriod takes a loaded project; GetPeriodsForProject takes only its ID.
    ''' </summary>
    Function NewPeriod(parentproject As IProject) As IPeriod

    Function GetPeriod(periodID As Guid) As IPeriod

    Function NewPeriods() As IPeriods

    Function GetPeriodsForProject(projectID As Guid) As IPeriods

#End Region

#Region "Plot"

    ''' <summary>
    ''' Plots are created under a project ID.
    ''' </summary>
    Function NewPlot(projectID As Guid) As IPlot

    Function NewPlot(projectID As Guid, plotID As Guid) As IPlot

    Function GetPlot(plotID As Guid) As IPlot

    Function NewPlotNumberList() As IPlotNumberList

    ''' <summary>
    ''' plotNumber is Int16, narrower than the Int32 PlotNumber on the item.
    ''' </summary>
    Function NewPlotNumberListItem(plotID As Guid, plotNumber As Int16) As IPlotNumberListItem

    Function GetPlotNumberListForPeriod(periodID As Guid) As IPlotNumberList

    Function GetPlotTrees(plotID As Guid) As IPlotTrees

    Function GetPlotRegenList(plotID As Guid) As IPlotRegenList

    ''' <summary>
    ''' Both arguments must be loaded objects.
    ''' </summary>
    Function PlotMeasurementExistsInPeriod(aplot As IPlot, aperiod As IProjectPeriod) As Boolean

    ''' <summary>
    ''' Existence can be checked by object or by Guid.
    ''' </summary>
    Function PlotExists(aplot As IPlot) As Boolean

    Function PlotExists(aplotid As Guid) As Boolean

    Function GetPlotProcessList() As IProcessList

    ''' <summary>
    ''' Keyed variant of GetPlotProcessList, taking a string plot key.
    ''' </summary>
    Function GetPlotProcessListKey(plotKey As String) As IProcessList

#End Region
#Region "Tree"
    Function GetProjectTrees(projectID As Guid) As IProjectTrees
    ''' <summary>
    ''' Tree creation overloads take a plot object, a plot ID, or a plot ID and a caller-chosen
    ''' tree ID.
    ''' </summary>
    Function NewTree(containingplot As IPlot) As ITree

    Function NewTree(plotid As Guid) As ITree
    Function NewTree(plotID As Guid, treeID As Guid) As ITree

    Function GetTree(treeID As Guid) As ITree
    ''' <summary>
    ''' Trees can be fetched by Guid or by string key.
    ''' </summary>
    Function GetTree(treekey As String) As ITree

    ''' <summary>
    ''' Measured and calculated data are checked separately for a period.
    ''' </summary>
    Function TreeMeasurementExistsInPeriod(atree As ITree, aperiod As IProjectPeriod) As Boolean
    Function TreeCalculatedExistsInPeriod(atree As ITree, aperiod As IProjectPeriod) As Boolean

    Function TreeExists(atree As ITree) As Boolean

    Function TreeExists(atreeid As Guid) As Boolean

    ''' <summary>
    ''' Tree process and calculation lists are both keyed by string plot key.
    ''' </summary>
    Function GetTreeProcessList(plotKey As String) As IProcessList

    Function GetTreeCalculationList(plotKey As String) As IProcessList

#End Region

#Region "Species"
    ''' <summary>
    ''' The only member that takes a controller from the caller.
    ''' </summary>
    Function DefineSpecies(controller As ILibraryController, speciesCode As Short) As ISpecies
#End Region

#Region "Regen"
    ''' <summary>
    ''' Regen creation overloads mirror those for trees.
    ''' </summary>
    Function NewRegen(containingplot As IPlot) As IRegen
    Function NewRegen(plotID As Guid) As IRegen
    Function NewRegen(plotID As Guid, regenID As Guid) As IRegen

    ''' <summary>
    ''' Regen is fetched by Guid only; there is no string-key overload.
    ''' </summary>
    Function GetRegen(regenkey As Guid) As IRegen

    Function RegenExists(aregen As IRegen) As Boolean
    Function RegenExists(aregenkey As Guid) As Boolean

    ''' <summary>
    ''' Keyed by a string plot key, like the tree lists.
    ''' </summary>
    Function GetRegenProcessList(PlotKey As String) As IProcessList

#End Region
    '''   <summary>
    '''     Library cote - CFI specific elements
    '''   </summary>
    '''   <remarks></remarks>
    ReadOnly Property MeasurementPeriods As IProjectPeriods

    '''   <summary>
    '''     Retrieves the current measurement period
    '''   </summary>
    '''   <value>IProjectPeriod</value>
    '''     <remarks>Empty if project not started</remarks>
    ReadOnly Property CurrentMeasurementPeriod As IProjectPeriod

    '''   <summary>
    '''     Retrieves the prior measurement period
    '''   </summary>
    '''   <value>IProjectPeriod</value>
    '''     <remarks>The period that occurs prior to the current measurement period</remarks>
    ReadOnly Property LastMeasurementPeriod As IProjectPeriod

    '''   <summary>
    '''     Retrieves the tertiary (previous) measurement period
    '''   </summary>
    '''   <value>IProjectPeriod</value>
    '''     <remarks>The period that occurs prior to the current measurement period</remarks>
    ReadOnly Property TertiaryMeasurementPeriod As IProjectPeriod

    '''   <summary>
    '''     Retrieves the current CFI project
    '''   </summary>
    '''   <value>IProject</value>
    '''     <remarks></remarks>
    ReadOnly Property CFIProject As IProject

    '''   <summary>
    '''     Gets the projectID from the CFIProject interface
    '''   </summary>
    '''   <value>Guid</value>
    '''     <remarks>This is merely a convenience method</remarks>
    ReadOnly Property ProjectID As Guid

    '''   <summary>
    '''     Gets the reservationCode from the CFIProject interface
    '''   </summary>
    '''   <value>string</value>
    '''     <remarks>This is merely a convenience method</remarks>
    ReadOnly Property ProjectReservationCode As String

    '''   <summary>
    '''     Gets the reserationName from the CFIProject interface
    '''   </summary>
    '''   <value>string</value>
    '''     <remarks>This is merely a convenience method</remarks>
    ReadOnly Property ProjectReservationName As String

    ''' <summary>
    ''' The tracking type for trees. Return enumeration
    ''' </summary>
    ReadOnly Property ProjectTreeTracking As TreeTrackingType

    ''' <summary>
    ''' Returns plot type items as an IList.
    ''' </summary>
    Function GetPlotTypes() As IList(Of PlotTypeListItem)
End Interface
