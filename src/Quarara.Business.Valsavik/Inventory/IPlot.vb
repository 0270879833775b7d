Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Validation.Core

Namespace Inventory

    ''' <summary>
    ''' Interface to measurement record plots
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IPlot
        Inherits IMeasurementRecord, IErrorCheckedObject,
        ComponentModel.INotifyPropertyChanged, IProcessListItem
#Region "Properties"

        ''' <summary>
        ''' The plot has both a Guid PlotID and a string PlotKey; process lists and tree lists are
        ''' keyed by the string.
        ''' </summary>
        ReadOnly Property PlotID As Guid
        ReadOnly Property PlotKey As String
        ''' <summary>
        ''' Settable, so a plot's project can be reassigned through this interface.
        ''' </summary>
        Property ProjectID As Guid
        Property PlotNumber As Int32
        ''' <summary>
        ''' An Int16 code; the available types come from GetPlotTypes.
        ''' </summary>
        Property PlotTypeID As Int16
        ''' <summary>
        ''' These location and site codes are all Int16, so each must lie between -32768 and 32767.
        ''' </summary>
        Property StateCode As Int16
        Property CountyCode As Int16
        Property ManagementUnit As Int16
        Property Compartment As Int16
        Property QuadSheet As Int16
        Property Elevation As Int16
        Property Aspect As Int16
        Property SlopePercent As Int16
        Property SlopePosition As Int16
        ''' <summary>
        ''' The only text field among the site attributes.
        ''' </summary>
        Property HabitatType As String
        Property Landform As Int16
        Property SoilCode As Int16
        ''' <summary>
        ''' UTM coordinates are in metres, and northings run into the millions, so they need Int32
        ''' rather than Int16.
        ''' </summary>
        Property UTMNorthingCoordinate As Int32
        Property UTMEastingCoordinate As Int32
        ''' <summary>
        ''' UTM zones are numbered 1 to 60, which fits in Int16.
        ''' </summary>
        Property UTMZone As Int16
        ''' <summary>
        ''' An integer value, so no fractional expansion factor can be stored.
        ''' </summary>
        Property PerAcreExpansion As Int16
        ReadOnly Property CreatedDate() As DateTime
        ReadOnly Property UpdatedDate() As DateTime
        ReadOnly Property LastUpdateUser() As String
        ''' <summary>
        ''' The plot exposes its tree and regen collections read-only; their items are changed
        ''' through the collections' own methods.
        ''' </summary>
        ReadOnly Property PlotTrees() As IPlotTrees
        ReadOnly Property PlotRegen() As IPlotRegenList

        ReadOnly Property BrokenErrorChecks() As IBrokenErrorCheckRulesCollection
#End Region

#Region "Methods"

        ''' <summary>
        ''' Lets a plot be rebound to a controller after it is built.
        ''' </summary>
        Sub SetController(controller As ILibraryController)


#End Region

    End Interface


    ''' <summary>
    ''' List of existing plots
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IPlotNumberListItem
        ''' <summary>
        ''' Both members are settable, so the item is a plain ID-to-number pair.
        ''' </summary>
        Property PlotID() As Guid
        Property PlotNumber() As Int32
    End Interface

    ''' <summary>
    ''' Hold regen readings
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IPlotRegenList
        Inherits IList

#Region "Properties"
        ''' <summary>
        ''' Gret the count of plot regen items
        ''' </summary>
        ReadOnly Property Count As Int32

#End Region

#Region "Methods"
        ''' <summary>
        ''' Checks if an item with the given key is in the collecton
        ''' </summary>
        ''' <param name="key">The key value (guid) for the PlotRegen item</param>
        ''' <returns>True if in the collection, false if not</returns>
        Function ContainsKey(key As Guid) As Boolean

        ''' <summary>
        ''' Finds a plot regen item with the given key
        ''' </summary>
        ''' <param name="key">The key value (guid) for the item desired</param>
        ''' <returns>The plotRegen item desired</returns>
        Function ItemByKey(key As Guid) As IPlotRegenListItem

        ''' <summary>
        ''' Updates a rgenItem in the collection
        ''' </summary>
        ''' <param name="aregenitem">A RegenItem</param>
        Sub UpdatePlotRegenListItem(aregenitem As IRegen)

        ''' <summary>
        ''' Sets the controller object
        ''' </summary>
        ''' <param name="controller">ILibraryController</param>
        Sub SetController(controller As ILibraryController)

        ''' <summary>
        ''' Adds either by controller and Guid key, or by passing an IRegen object.
        ''' </summary>
        Sub AddPlotRegenListItem(controller As ILibraryController, regenkey As Guid)
        Sub AddPlotRegenListItem(aregenitem As IRegen)

#End Region

    End Interface

    ''' <summary>
    ''' Data associated iwth the regen on a given plot
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IPlotRegenListItem
        ''' <summary>
        ''' Items are keyed by RegenKey, the same Guid used by IRegen.
        ''' </summary>
        ReadOnly Property RegenKey As Guid
        Overloads Function Equals(obj As Object) As Boolean
        ReadOnly Property PlotNumber() As Int32
        ReadOnly Property MinorPlot() As Int16
        ReadOnly Property SpeciesCode() As Int16
        ReadOnly Property SpeciesName As String
        ''' <summary>
        ''' Typed Int16, like the other regen summary codes.
        ''' </summary>
        ReadOnly Property IDBH As Int16
        ReadOnly Property StemCount As Int32

    End Interface

    ''' <summary>
    ''' Hold tree readings
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IPlotTrees
        Inherits IList

#Region "Properties"
        ''' <summary>
        ''' Redeclares Count as Int32 on top of IList.
        ''' </summary>
        ReadOnly Property Count As Int32

#End Region

#Region "Methods"
        Function ContainsKey(key As Guid) As Boolean
        Function ItemByKey(key As Guid) As IPlotTreesItem
        Sub UpdatePlotTree(atree As ITree)
        ''' <summary>
        ''' Trees are added either by Guid key or by ITree object.
        ''' </summary>
        Sub AddPlotTree(treekey As Guid)
        Sub AddPlotTree(atree As ITree)


#End Region

    End Interface

    ''' <summary>
    ''' Data associated iwth the tree on a given plot
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IPlotTreesItem
        ''' <summary>
        ''' Items are keyed by TreeKey; tree numbers are Int16.
        ''' </summary>
        ReadOnly Property TreeKey As Guid
        Overloads Function Equals(obj As Object) As Boolean

        ReadOnly Property TreeNumber() As Int16
        ReadOnly Property SpeciesCode() As Int16
        ReadOnly Property SpeciesName As String

    End Interface

End Namespace
