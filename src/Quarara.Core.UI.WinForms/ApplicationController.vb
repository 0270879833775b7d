' Keeps named UI parts, general items and module controllers in separate dictionaries, and drives
' module loading and switching. Add and Remove choose a dictionary from the item's interfaces and
' then from the exact name of its runtime type, while GetByName chooses one from the requested
' type's name, so both sides must name the same kind. Modules are found among the composer's
' exports by PlugInID, given this controller, then loaded and run. OnModuleSelected exposes a
' connection string as a temporary item while a module loads, then activates that module and
' deactivates the other registered, non-static modules.
Imports System.ComponentModel.Composition
Imports System.ComponentModel.Composition.Hosting
Imports System.ComponentModel.Composition.Primitives
Imports System.Windows.Forms
''' <summary>
''' Central registry of named UI parts and modules, with one dictionary per kind, so the same name
''' may be reused across kinds. Modules come from the application context's composer; derived
''' classes supply Initialize and Run.
''' </summary>
Public MustInherit Class ApplicationController
    Implements IApplicationController

    Protected Sub New(ByVal context As IApplicationContext)
        Me.ControllerApplicationContext = context
    End Sub

    Public Overridable ReadOnly Property ApplicationContext As IApplicationContext Implements IApplicationController.ApplicationContext
        Get
            Return Me.ControllerApplicationContext
        End Get
    End Property

    Public Overridable ReadOnly Property ModuleLibrary As SortedDictionary(Of String, ApplicationModuleInfo) Implements IApplicationController.ModuleLibrary
        Get
            Return Me.ApplicationContext.ModuleLibrary
        End Get
    End Property

    Public Overridable ReadOnly Property EventTopics As EventTopics Implements IApplicationController.EventTopics
        Get
            ' The topics object is created on the first read and the same instance is returned
            ' afterwards, so listeners registered through it last as long as the controller.
            If ControllerEventTopics Is Nothing Then
                ControllerEventTopics = New EventTopics
            End If
            Return ControllerEventTopics
        End Get
    End Property

    Public Overridable Function LoadAppModuleInstance(ByVal key As String) As IModuleController Implements IApplicationController.LoadAppModuleInstance
        ' The key is the PlugInID of an exported initializer; Nothing when none matches. The
        ' controller is not registered here; only Add fills the loaded-modules dictionary.
        For Each app_plugin As Lazy(Of IModuleInitializer, IPlugInMetaData) In Me.ApplicationContext.Composer.Container.GetExports(Of IModuleInitializer, IPlugInMetaData)()
            ' The match is a case-sensitive String.Equals on the plugin ID, and only the matching
            ' export's Value is read, so the loop does not create instances of the other plugins.
            If (app_plugin.Metadata.PlugInID.Equals(key)) Then
                ' The controller is set before Load so the initializer can reach the registries
                ' while it builds the module, for example the DBConnectionTracker item that
                ' OnModuleSelected adds.
                app_plugin.Value.SetAppController(Me)
                Return app_plugin.Value.Load()
            End If
        Next
        Return Nothing
    End Function

    Public Overridable Function RunAppModuleInstance(ByVal key As String) As IModuleController Implements IApplicationController.RunAppModuleInstance
        Dim controller As IModuleController = Nothing
        controller = Me.LoadAppModuleInstance(key)
        ' Run is skipped when the key matched no plugin or Load returned Nothing; the caller gets
        ' Nothing back in both cases.
        If (controller IsNot Nothing) Then controller.Run()
        Return controller
    End Function

    ''' <summary>
    ''' Unknown names give Nothing, and the same holds for every lookup below.
    ''' </summary>
    Public Overridable Function GetWorkspaceByName(ByVal name As String) As IWorkspace Implements IApplicationController.GetWorkspaceByName
        Return Lookup(Me.ControllerWorkspaces, name)
    End Function

    Public Overridable Function GetWorkpanelByName(ByVal name As String) As IView Implements IApplicationController.GetWorkpanelByName
        Return Lookup(Me.ControllerWorkpanels, name)
    End Function

    Public Overridable Function GetUISiteByName(ByVal name As String) As Object Implements IApplicationController.GetUISiteByName
        Return Lookup(Me.ControllerUISites, name)
    End Function

    Public Overridable Function GetItemByName(ByVal name As String) As Object Implements IApplicationController.GetItemByName
        Return Lookup(Me.ControllerItems, name)
    End Function

    Public Overridable Function GetAppModuleByName(ByVal name As String) As IModuleController Implements IApplicationController.GetAppModuleByName
        Return Lookup(Me.ControllerLoadedAppModules, name)
    End Function

    Public Overridable Function GetByName(ByVal objectType As System.Type, ByVal name As String) As Object Implements IApplicationController.GetByName
        ' Routing uses only the simple Name of the requested type. GetByName(GetType(Form), ...)
        ' reaches the forms dictionary, but a Form subclass or a Button falls through to the
        ' general items, which is also where Add stores such objects.
        Select Case objectType.Name
            Case GetType(IView).Name
                Return Lookup(Me.ControllerWorkpanels, name)
            Case GetType(IWorkspace).Name
                Return Lookup(Me.ControllerWorkspaces, name)
            Case GetType(IModuleController).Name
                Return Lookup(Me.ControllerLoadedAppModules, name)
            Case GetType(Windows.Forms.Form).Name
                Return Lookup(Me.ControllerForms, name)
            Case GetType(MenuStrip).Name, GetType(StatusStrip).Name, _
            GetType(ToolStrip).Name, GetType(ToolStripMenuItem).Name, _
            GetType(ToolStripStatusLabel).Name, GetType(Windows.Forms.Control).Name
                Return Lookup(Me.ControllerUISites, name)
            Case Else
                Return Lookup(Me.ControllerItems, name)
        End Select
    End Function

    Public Overridable Function GetUISiteByName(Of UISiteType)(ByVal name As String) As UISiteType Implements IApplicationController.GetUISiteByName
        Return CType(Me.GetUISiteByName(name), UISiteType)
    End Function

    Public Overridable Function GetItemByName(Of ItemType)(ByVal name As String) As ItemType Implements IApplicationController.GetItemByName
        Return CType(Me.GetItemByName(name), ItemType)
    End Function

    Public Overridable Function Add(Of ItemType)(ByVal name As String, ByVal item As Object) As ItemType Implements IApplicationController.Add
        ' Stores through the non-generic Add and then casts the stored object, so an
        ' InvalidCastException comes after the item is already registered.
        Return CType(Me.Add(name, item), ItemType)
    End Function

    Private Shared Function Lookup(Of ItemType)(ByVal items As Dictionary(Of String, ItemType), ByVal name As String) As ItemType
        Dim item As ItemType = Nothing
        ' TryGetValue leaves item at its default when the name is absent, which is how every
        ' getter returns Nothing; a Nothing name makes TryGetValue throw ArgumentNullException.
        items.TryGetValue(name, item)
        Return item
    End Function

    Public Overridable Function GetByName(Of ItemType)(ByVal name As String) As ItemType Implements IApplicationController.GetByName
        Return CType(Me.GetByName(GetType(ItemType), name), ItemType)
    End Function

    Public Overridable Function Add(ByVal name As String, ByVal item As Object) As Object Implements IApplicationController.Add
        ' Interface checks come first, in the order IView, IWorkspace, IModuleController, so an
        ' object that is both an IView and a Form is stored only as a workpanel.
        If TypeOf item Is IView Then
            ' Dictionary.Add throws ArgumentException when the name is already used within the
            ' same kind; re-registering needs a Remove first, as OnModuleSelected does for its
            ' tracker item.
            Me.ControllerWorkpanels.Add(name, CType(item, IView))
            Return Me.ControllerWorkpanels(name)
        ElseIf TypeOf item Is IWorkspace Then
            Me.ControllerWorkspaces.Add(name, CType(item, IWorkspace))
            Return Me.ControllerWorkspaces(name)
        ElseIf TypeOf item Is IModuleController Then
            Me.ControllerLoadedAppModules.Add(name, CType(item, IModuleController))
            Return Me.ControllerLoadedAppModules(name)
        Else
            ' A Nothing item reaches this line and throws NullReferenceException. Matching uses
            ' the exact runtime type name: a plain Form or Control gets its own dictionary, but a
            ' derived form or a Button is stored among the general items.
            Select Case item.GetType.Name
                Case GetType(Form).Name
                    Me.ControllerForms.Add(name, CType(item, Form))
                    Return Me.ControllerForms(name)
                Case GetType(MenuStrip).Name, GetType(StatusStrip).Name, _
                GetType(ToolStrip).Name, GetType(ToolStripMenuItem).Name, _
                GetType(ToolStripStatusLabel).Name, GetType(Control).Name
                    Me.ControllerUISites.Add(name, item)
                    Return Me.ControllerUISites(name)
                Case Else
                    Me.ControllerItems.Add(name, item)
                    Return Me.ControllerItems(name)
            End Select
        End If
    End Function

    Public Overridable Function Remove(ByVal name As String, ByVal item As Object) As Boolean Implements IApplicationController.Remove
        ' Only the name is used for the removal. The item merely selects the dictionary, by the
        ' same rules as Add, so it must be of the same kind as the stored object. Returns False
        ' when that dictionary has no such name.
        If TypeOf item Is IView Then
            Return Me.ControllerWorkpanels.Remove(name)
        ElseIf TypeOf item Is IWorkspace Then
            Return Me.ControllerWorkspaces.Remove(name)
        ElseIf TypeOf item Is IModuleController Then
            Return Me.ControllerLoadedAppModules.Remove(name)
        Else
            Select Case item.GetType.Name
                Case GetType(Form).Name
                    Return Me.ControllerForms.Remove(name)
                Case GetType(MenuStrip).Name, GetType(StatusStrip).Name, _
                GetType(ToolStrip).Name, GetType(ToolStripMenuItem).Name, _
                GetType(ToolStripStatusLabel).Name, GetType(Control).Name
                    Return Me.ControllerUISites.Remove(name)
                Case Else
                    Return Me.ControllerItems.Remove(name)
            End Select
        End If
    End Function

    Public Overridable Function AddStaticModule(ByVal appModule As IModuleController) As IModuleController Implements IApplicationController.AddStaticModule
        If (Not Me.ControllerStaticModules.Contains(appModule)) Then Me.ControllerStaticModules.Add(appModule)
        ' Returns the instance already in the list, the first one equal to appModule, which can be
        ' a different object from the argument when Equals is overridden.
        Return Me.ControllerStaticModules.Item(Me.ControllerStaticModules.IndexOf(appModule))
    End Function

    Public Overridable Function RemoveStaticModule(ByVal appModule As IModuleController) As Boolean Implements IApplicationController.RemoveStaticModule
        Return Me.ControllerStaticModules.Remove(appModule)
    End Function

    Protected Overridable Sub OnModuleSelected(ByVal ParamArray moduleInfo() As String) Implements IApplicationController.OnModuleSelected
        Dim module_controller As IModuleController = Nothing
        ' Exactly three strings are required: (0) the key of a registered module, (1) the plugin
        ' ID to load, (2) a connection string. Any other count returns without doing anything.
        If (moduleInfo Is Nothing) OrElse (UBound(moduleInfo) <> 2) Then Exit Sub
        'Load module
        If (Not Me.ControllerLoadedAppModules.ContainsKey(moduleInfo(0))) Then
            'Load the uiprocessor
            Dim dbDatasource As Data.Common.DbConnectionStringBuilder = New Data.Common.DbConnectionStringBuilder
            dbDatasource.ConnectionString = moduleInfo(2)
            ' A leftover tracker entry, for example from an earlier load that threw before the
            ' removal below, is cleared first because Add would throw on the duplicate name.
            If (Me.ControllerItems.ContainsKey("DBConnectionTracker")) Then
                Me.ControllerItems.Remove("DBConnectionTracker")
            End If
            ' DbConnectionStringBuilder matches none of the UI-site type names, so Add stores it
            ' among the general items, where GetItemByName("DBConnectionTracker") finds it during
            ' Load and Run.
            Me.Add("DBConnectionTracker", dbDatasource)
            'Run the module
            module_controller = Me.RunAppModuleInstance(moduleInfo(1))
            ' A newly run module is not added to the loaded-modules dictionary here. The next
            ' selection with the same key loads it again unless the module registered itself under
            ' moduleInfo(0) through Add.
            ControllerItems.Remove("DBConnectionTracker")
        Else
            module_controller = Me.ControllerLoadedAppModules.Item(moduleInfo(0))
        End If
        ' Selecting the current module again, or a key that produced no controller, leaves the
        ' current module and all activation states unchanged.
        If (module_controller IsNot Nothing) AndAlso (Not module_controller.Equals(Me.CurrentModule)) Then
            'Deactivate Previous module
            Me.ControllerCurrentModule = module_controller
            For Each appModule As IModuleController In Me.ControllerLoadedAppModules.Values
                ' Modules that were already inactive are deactivated again. Static modules are
                ' never deactivated here, whichever module is selected.
                If (Not Me.ControllerStaticModules.Contains(appModule)) AndAlso (Not appModule.Equals(Me.CurrentModule)) Then appModule.DeactivateModule()
            Next
            'Activate Current module
            Me.CurrentModule.ActivateModule()
        End If
    End Sub

    Protected Overridable Sub OnModuleRemoved(ByVal ParamArray moduleInfo() As String) Implements IApplicationController.OnModuleRemoved
        ' Only a registered key is handled. The closed module stays in the loaded-modules
        ' dictionary, and CurrentModule is cleared even when the closed module was not the current
        ' one.
        If (Me.ControllerLoadedAppModules.ContainsKey(moduleInfo(0))) Then
            Dim module_controller As IModuleController = Me.ControllerLoadedAppModules.Item(moduleInfo(0))
            module_controller.Close()
            Me.ControllerCurrentModule = Nothing
        End If
    End Sub

    Public Overridable Sub Initialize() Implements IApplicationController.Initialize
    End Sub

    Public Overridable Sub Run() Implements IApplicationController.Run
    End Sub

    Public ReadOnly Property CurrentModule As IModuleController Implements IApplicationController.CurrentModule
        Get
            Return Me.ControllerCurrentModule
        End Get
    End Property

    Private ControllerApplicationContext As IApplicationContext = Nothing

    ''' <summary>
    ''' All registries use the default case-sensitive string comparer, so "Main" and "main" are
    ''' separate names.
    ''' </summary>
    Private ControllerForms As Dictionary(Of String, Form) = New Dictionary(Of String, Form)
    Private ControllerWorkspaces As Dictionary(Of String, IWorkspace) = New Dictionary(Of String, IWorkspace)
    Private ControllerWorkpanels As Dictionary(Of String, IView) = New Dictionary(Of String, IView)
    Private ControllerUISites As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
    Private ControllerEventTopics As EventTopics = Nothing

    Private ControllerItems As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

    Private ControllerLoadedAppModules As Dictionary(Of String, IModuleController) = New Dictionary(Of String, IModuleController)
    ''' <summary>
    ''' Modules in this list are exempt from the deactivation pass in OnModuleSelected.
    ''' </summary>
    Private ControllerStaticModules As List(Of IModuleController) = New List(Of IModuleController)
    Private ControllerCurrentModule As IModuleController = Nothing

End Class

Public Class ApplicationControllerException
    Inherits Exception
    Public Sub New()
        MyBase.New("Application controller initialization exception.")
    End Sub
    Public Sub New(ByVal msg As String)
        MyBase.New(msg)
    End Sub
    Public Sub New(ByVal msg As String, ByVal inner_exception As Exception)
        MyBase.New(msg, inner_exception)
    End Sub
End Class
