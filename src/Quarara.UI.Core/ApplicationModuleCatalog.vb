' A bindable catalog of application modules, filled either from a database reader or from a
' directory of composition plugins. Whichever Load ran last sets the mode that the indexer,
' ModuleLibrary and InstantiateModuleController consult. Database rows go both to the list and to
' a dictionary keyed by upper-cased ID, and their initializers are created by reflection. Plugin
' exports are imported lazily and matched by PlugInID. In both modes the initializer gets the
' application controller before Load builds the module controller.
Imports System.Collections.Generic
Imports System.ComponentModel.Composition
Imports System.ComponentModel.Composition.Hosting
Imports System.ComponentModel.Composition.Primitives
Imports System.Linq
Imports System.Reflection
Imports System.ComponentModel
Imports System.Data.Common
Public Class ApplicationModuleCatalog
    Inherits BindingList(Of ModuleCatalogItem)

    Private Enum CatalogContentType
        Database
        Plugin
    End Enum

    Private AppModuleCatalogAppController As IApplicationController
    ''' <summary>
    ''' Defaults to Database before any Load, so until a catalog is loaded ModuleLibrary is empty
    ''' and the indexer throws KeyNotFoundException.
    ''' </summary>
    Private AppModuleCatalogContentType As CatalogContentType
    Private ModuleDictionary As Dictionary(Of String, ModuleCatalogItem) = New Dictionary(Of String, ModuleCatalogItem)
    Public Sub New(ByVal appController As IApplicationController)
        Me.AppModuleCatalogAppController = appController
    End Sub

    Public Sub Load(ByVal catalogDbDataReader As DbDataReader)
        Me.AppModuleCatalogContentType = CatalogContentType.Database
        Me.ModuleDictionary.Clear()
        While (catalogDbDataReader.Read())
            Dim mci As ModuleCatalogItem = New ModuleCatalogItem(catalogDbDataReader)
            ' IDs are upper-cased as keys, so two rows whose IDs differ only in case make
            ' Dictionary.Add throw ArgumentException.
            ModuleDictionary.Add(mci.ID.ToUpper, mci)
            Me.Add(mci)
        End While
    End Sub

    Public Sub Load(ByVal pluginPath As String, ByVal pluginFilter As String)
        Dim catalog As DirectoryCatalog = New DirectoryCatalog(pluginPath, pluginFilter)
        Dim container As CompositionContainer = New CompositionContainer(catalog)
        Me.AppModuleCatalogContentType = CatalogContentType.Plugin
        Me.ModuleDictionary.Clear()
        ' Imports are satisfied on this catalog object once, which fills ApplicationPlugins. The
        ' bound list and the dictionary stay empty in plugin mode.
        Dim batch As ComposablePart = AttributedModelServices.SatisfyImportsOnce(container, Me)
    End Sub

    ''' <summary>
    ''' Holds lazy exports with metadata, so IDs and names can be read without creating plugin
    ''' instances. It stays Nothing until the plugin overload of Load runs.
    ''' </summary>
    <ImportMany(GetType(IModuleInitializer))> _
    Private ApplicationPlugins As IEnumerable(Of Lazy(Of IModuleInitializer, IPlugInMetaData))

    Public Function InstantiateModuleController(ByVal moduleid As String) As IModuleController
        Dim module_loader As IModuleInitializer = Nothing
        Dim app_module As IModuleController = Nothing
        Select Case Me.AppModuleCatalogContentType
            Case CatalogContentType.Database
                module_loader = Me.DbInstantiateModuleInitializer(moduleid)
            Case CatalogContentType.Plugin
                module_loader = Me.PluginInstantiateModuleInitializer(moduleid)
        End Select
        ' In plugin mode an unmatched ID gives a Nothing loader and so a Nothing result. In
        ' database mode an unknown ID throws instead, from the indexer.
        If (module_loader IsNot Nothing) Then
            module_loader.SetAppController(Me.AppModuleCatalogAppController)
            app_module = module_loader.Load()
        End If
        Return app_module
    End Function

    Default Public ReadOnly Property AppModuleInfo(ByVal key As String) As ApplicationModuleInfo
        Get
            Dim module_info As ApplicationModuleInfo = Nothing
            Select Case Me.AppModuleCatalogContentType
                Case CatalogContentType.Database
                    ' Database keys are matched without regard to case through ToUpper, and an
                    ' unknown key throws KeyNotFoundException. A new info object is built on each
                    ' read.
                    module_info = New ApplicationModuleInfo(Me.ModuleDictionary.Item(key.ToUpper).ID, _
                    Me.ModuleDictionary.Item(key.ToUpper).Name, _
                    Me.ModuleDictionary.Item(key.ToUpper).Description, _
                    (Me.ModuleDictionary.Item(key.ToUpper).EntryPoint))
                Case CatalogContentType.Plugin
                    For Each app_plugin As Lazy(Of IModuleInitializer, IPlugInMetaData) In ApplicationPlugins
                        ' Plugin keys use case-sensitive Equals; the first matching export wins,
                        ' and Nothing is returned when none matches.
                        If (app_plugin.Metadata.PlugInID.Equals(key)) Then
                            module_info = New ApplicationModuleInfo(app_plugin.Metadata.PlugInID, _
                            app_plugin.Metadata.ModuleName, _
                            app_plugin.Metadata.Description, _
                            "Plugin")
                            Exit For
                        End If
                    Next
            End Select
            Return module_info
        End Get
    End Property

    Public ReadOnly Property ModuleLibrary As SortedDictionary(Of String, ApplicationModuleInfo)
        Get
            ' Rebuilt on every read, so callers get a fresh dictionary whose edits do not affect
            ' the catalog. Its keys are upper-cased IDs, kept in sorted order.
            Dim ml As SortedDictionary(Of String, ApplicationModuleInfo) = New SortedDictionary(Of String, ApplicationModuleInfo)
            Select Case Me.AppModuleCatalogContentType
                Case CatalogContentType.Database
                    ml = Me.BuildDbLibrary
                Case CatalogContentType.Plugin
                    ml = Me.BuildPluginLibrary
            End Select
            Return ml
        End Get
    End Property
    Private Function BuildDbLibrary() As SortedDictionary(Of String, ApplicationModuleInfo)
        Dim ml As SortedDictionary(Of String, ApplicationModuleInfo) = New SortedDictionary(Of String, ApplicationModuleInfo)
        For Each al_key As String In ModuleDictionary.Keys
            Dim ami As ApplicationModuleInfo = New ApplicationModuleInfo(ModuleDictionary.Item(al_key).ID, _
            ModuleDictionary.Item(al_key).Name, _
            ModuleDictionary.Item(al_key).Description, _
            ModuleDictionary.Item(al_key).EntryPoint)
            ml.Add(ami.ID.ToUpper, ami)
        Next
        Return ml
    End Function

    Private Function BuildPluginLibrary() As SortedDictionary(Of String, ApplicationModuleInfo)
        Dim ml As SortedDictionary(Of String, ApplicationModuleInfo) = New SortedDictionary(Of String, ApplicationModuleInfo)
        For Each app_plugin As Lazy(Of IModuleInitializer, IPlugInMetaData) In ApplicationPlugins
            Dim ami As ApplicationModuleInfo = New ApplicationModuleInfo(app_plugin.Metadata.PlugInID, _
            app_plugin.Metadata.ModuleName, _
            app_plugin.Metadata.Description, _
            "Plugin")
            ml.Add(ami.ID.ToUpper, ami)
        Next
        Return ml
    End Function

    Private Function DbInstantiateModuleInitializer(ByVal moduleid As String) As IModuleInitializer
        Dim init_type As System.Type = Nothing
        Dim module_initializer As IModuleInitializer = Nothing
        Dim module_info As ApplicationModuleInfo = Nothing
        Dim module_controller As IModuleController = Nothing
        module_info = Me.AppModuleInfo(moduleid)

        ' EntryPoint is the type name and ID the assembly name. For example, EntryPoint
        ' "Sales.Init" with ID "Sales" gives "Sales.Init,Sales". A missing type throws, and the
        ' type-name match ignores case. The type needs a public parameterless constructor and must
        ' implement IModuleInitializer, or the creation or the cast throws.
        init_type = Type.GetType(String.Concat(module_info.EntryPoint, ",", _
        module_info.ID), True, True)

        'Create an instance of the module initializer
        module_initializer = CType(Activator.CreateInstance(init_type), IModuleInitializer)
        Return module_initializer
    End Function

    Private Function PluginInstantiateModuleInitializer(ByVal moduleid As String) As IModuleInitializer
        Dim module_initializer As IModuleInitializer = Nothing
        Dim module_controller As IModuleController = Nothing
        For Each app_plugin As Lazy(Of IModuleInitializer, IPlugInMetaData) In ApplicationPlugins
            If (app_plugin.Metadata.PlugInID.Equals(moduleid)) Then
                ' Reading Value creates the plugin instance on first access; the first export
                ' whose PlugInID equals moduleid is used.
                module_initializer = app_plugin.Value
                Exit For
            End If
        Next
        Return module_initializer
    End Function

End Class
