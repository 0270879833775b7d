Imports System.ComponentModel.Composition
Imports System.ComponentModel.Composition.Hosting
Imports System.ComponentModel.Composition.Primitives
Imports System.Windows.Forms
''' <summary>
''' Central registry of named UI parts and modules, with one dictionary per kind, so the same name
''' may be reused across kinds. Derived classes supply the module catalog, Initialize and Run.
''' </summary>
Public MustInherit Class ApplicationControllerBase
    Implements IApplicationController

    Public Overridable Property ShellApp As IShellApplication Implements IApplicationController.ShellApp
        Get
            Return Me.ControllerShellApplication
        End Get
        Protected Set(ByVal value As IShellApplication)
            Me.ControllerShellApplication = value
        End Set
    End Property

    Public Overridable ReadOnly Property ShellForm As IShellForm Implements IApplicationController.ShellForm
        Get
            If ShellApp IsNot Nothing Then
                Return ShellApp.ShellForm
            End If
            Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property EventTopics As EventTopics Implements IApplicationController.EventTopics
        Get
            ' Created on first access and kept, so every caller shares one EventTopics instance.
            If ControllerEventTopics Is Nothing Then
                ControllerEventTopics = New EventTopics
            End If
            Return ControllerEventTopics
        End Get
    End Property

    Public Overridable Function LoadAppModuleInstance(ByVal key As String) As IModuleController Implements IApplicationController.LoadAppModuleInstance
        ' Returns Nothing when no catalog is set. The controller is not registered here; only Add
        ' fills the loaded-modules dictionary.
        If (Me.RegisteredAppModuleCatalog IsNot Nothing) Then Return Me.RegisteredAppModuleCatalog.InstantiateModuleController(key)
        Return Nothing
    End Function

    Public Overridable Function RunAppModuleInstance(ByVal key As String) As IModuleController Implements IApplicationController.RunAppModuleInstance
        Dim controller As IModuleController = Nothing
        controller = Me.LoadAppModuleInstance(key)
        If (controller IsNot Nothing) Then controller.Run()
        Return controller
    End Function

    ''' <summary>
    ''' Unknown names throw KeyNotFoundException from the dictionary indexer instead of returning
    ''' Nothing, and the same holds for every lookup below.
    ''' </summary>
    Public Overridable Function GetFormByName(ByVal name As String) As Form Implements IApplicationController.GetFormByName
        Return Me.ControllerForms(name)
    End Function

    Public Overridable Function GetWorkspaceByName(ByVal name As String) As IWorkspace Implements IApplicationController.GetWorkspaceByName
        Return Me.ControllerWorkspaces(name)
    End Function

    Public Overridable Function GetWorkpanelByName(ByVal name As String) As IView Implements IApplicationController.GetWorkpanelByName
        Return Me.ControllerWorkpanels(name)
    End Function

    Public Overridable Function GetUISiteByName(ByVal name As String) As Object Implements IApplicationController.GetUISiteByName
        Return Me.ControllerUISites(name)
    End Function

    Public Overridable Function GetItemByName(ByVal name As String) As Object Implements IApplicationController.GetItemByName
        Return Me.ControllerItems(name)
    End Function

    Public Overridable Function GetAppModuleByName(ByVal name As String) As IModuleController Implements IApplicationController.GetAppModuleByName
        Return Me.ControllerLoadedAppModules(name)
    End Function

    Public Overridable Function GetByName(ByVal objectType As System.Type, ByVal name As String) As Object Implements IApplicationController.GetByName
        ' Dispatch compares only the simple type name, so the requested type must be one of these
        ' exactly. Asking for Button, for example, searches the general items, not the UI sites.
        Select Case objectType.Name
            Case GetType(IView).Name
                Return Me.ControllerWorkpanels(name)
            Case GetType(IWorkspace).Name
                Return Me.ControllerWorkspaces(name)
            Case GetType(IModuleController).Name
                Return Me.ControllerLoadedAppModules(name)
            Case GetType(Windows.Forms.Form).Name
                Return Me.ControllerForms(name)
            Case GetType(MenuStrip).Name, GetType(StatusStrip).Name, _
            GetType(ToolStrip).Name, GetType(ToolStripMenuItem).Name, _
            GetType(ToolStripStatusLabel).Name, GetType(Windows.Forms.Control).Name
                Return Me.ControllerUISites(name)
            Case Else
                Return Me.ControllerItems(name)
        End Select
    End Function

    Public Overridable Function GetByName(Of ItemType)(ByVal name As String) As ItemType Implements IApplicationController.GetByName
        Dim getByTypeValue As Object = Me.GetByName(GetType(ItemType), name)
        Return CType(getByTypeValue, ItemType)
    End Function

    Public Overridable Function Add(ByVal name As String, ByVal item As Object) As Object Implements IApplicationController.Add
        ' Interfaces are tested first and in this order, so an object that is both IView and
        ' IWorkspace is stored only as a workpanel. A name already in the chosen dictionary throws
        ' ArgumentException, and a Nothing item throws at item.GetType.
        If TypeOf item Is Quarara.UI.Core.IView Then
            Me.ControllerWorkpanels.Add(name, CType(item, IView))
            Return Me.ControllerWorkpanels(name)
        ElseIf TypeOf item Is IWorkspace Then
            Me.ControllerWorkspaces.Add(name, CType(item, IWorkspace))
            Return Me.ControllerWorkspaces(name)
        ElseIf TypeOf item Is IModuleController Then
            Me.ControllerLoadedAppModules.Add(name, CType(item, IModuleController))
            Return Me.ControllerLoadedAppModules(name)
        Else
            ' Other objects match on their exact runtime type name, so a class derived from Form
            ' or Control goes to the general items, where GetFormByName cannot find it.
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
        ' The item only picks the dictionary, the same way Add does; whatever is stored under the
        ' name is removed. Returns False when the name is absent.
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
        ' Adding twice keeps one entry, and the returned module is the listed one that Equals the
        ' argument. Static modules are never deactivated by a module switch.
        If (Not Me.ControllerStaticModules.Contains(appModule)) Then Me.ControllerStaticModules.Add(appModule)
        Return Me.ControllerStaticModules.Item(Me.ControllerStaticModules.IndexOf(appModule))
    End Function

    Public Overridable Function RemoveStaticModule(ByVal appModule As IModuleController) As Boolean Implements IApplicationController.RemoveStaticModule
        Return Me.ControllerStaticModules.Remove(appModule)
    End Function

    Protected Overridable Sub OnModuleSelected(ByVal ParamArray moduleInfo() As String) Implements IApplicationController.OnModuleSelected
        Dim module_controller As IModuleController = Nothing
        ' Exactly three entries are required: the loaded-module key, the catalog module ID and a
        ' connection string. Any other call is ignored.
        If (moduleInfo Is Nothing) OrElse (UBound(moduleInfo) <> 2) Then Exit Sub
        'Load module
        If (Not Me.ControllerLoadedAppModules.ContainsKey(moduleInfo(0))) Then
            'Load the uiprocessor
            Dim dbDatasource As Data.Common.DbConnectionStringBuilder = New Data.Common.DbConnectionStringBuilder
            ' A malformed connection string throws ArgumentException here, before the module
            ' loads.
            dbDatasource.ConnectionString = moduleInfo(2)
            ' The connection is published under DBConnectionTracker only while the module loads,
            ' so its initializer can read it from the item registry. A leftover entry is removed
            ' first because Add throws on a duplicate name.
            If (Me.ControllerItems.ContainsKey("DBConnectionTracker")) Then
                Me.ControllerItems.Remove("DBConnectionTracker")
            End If
            Me.Add("DBConnectionTracker", dbDatasource)
            'Run the module
            module_controller = Me.RunAppModuleInstance(moduleInfo(1))
            ' If loading throws, the entry stays until the next selection clears it above.
            ControllerItems.Remove("DBConnectionTracker")
        Else
            module_controller = Me.ControllerLoadedAppModules.Item(moduleInfo(0))
        End If
        ' Reselecting the current module does nothing. CurrentModule is set before the loop so the
        ' loop skips it.
        If (module_controller IsNot Nothing) AndAlso (Not module_controller.Equals(Me.CurrentModule)) Then
            'Deactivate Previous module
            Me.ControllerCurrentModule = module_controller
            For Each appModule As Quarara.UI.Core.IModuleController In Me.ControllerLoadedAppModules.Values
                ' Every other loaded module that is not static is deactivated, whether or not it
                ' was active.
                If (Not Me.ControllerStaticModules.Contains(appModule)) AndAlso (Not appModule.Equals(Me.CurrentModule)) Then appModule.DeactivateModule()
            Next
            'Activate Current module
            Me.CurrentModule.ActivateModule()
        End If
    End Sub

    Protected Overridable Sub OnModuleRemoved(ByVal ParamArray moduleInfo() As String) Implements IApplicationController.OnModuleRemoved
        ' CurrentModule is cleared even when the closed module was not current, and the closed
        ' module stays in the loaded-modules dictionary. moduleInfo must hold at least one entry.
        If (Me.ControllerLoadedAppModules.ContainsKey(moduleInfo(0))) Then
            Dim module_controller As IModuleController = Me.ControllerLoadedAppModules.Item(moduleInfo(0))
            module_controller.Close()
            Me.ControllerCurrentModule = Nothing
        End If
    End Sub

    Public MustOverride ReadOnly Property RegisteredAppModuleCatalog() As ApplicationModuleCatalog Implements IApplicationController.RegisteredAppModuleCatalog

    Public MustOverride Sub Initialize() Implements IApplicationController.Initialize

    Public MustOverride Sub Run() Implements IApplicationController.Run

    Public ReadOnly Property CurrentModule As IModuleController Implements IApplicationController.CurrentModule
        Get
            Return Me.ControllerCurrentModule
        End Get
    End Property

    Private ControllerShellApplication As IShellApplication = Nothing

    Private ControllerForms As Dictionary(Of String, Form) = New Dictionary(Of String, Form)
    Private ControllerWorkspaces As Dictionary(Of String, IWorkspace) = New Dictionary(Of String, IWorkspace)
    Private ControllerWorkpanels As Dictionary(Of String, IView) = New Dictionary(Of String, IView)
    Private ControllerUISites As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
    Private ControllerEventTopics As EventTopics = Nothing

    Private ControllerItems As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

    Private ControllerLoadedAppModules As Dictionary(Of String, IModuleController) = New Dictionary(Of String, IModuleController)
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
