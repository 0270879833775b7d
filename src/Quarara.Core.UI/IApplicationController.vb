''' <summary>
''' Contract for the central controller that loads and runs application modules by id and tracks a
''' current module and static modules. It looks up workspaces, work panels, UI sites and other items
''' by name, with typed and untyped overloads. It also reacts to module selection and removal and
''' can add or remove named items.
''' </summary>
Public Interface IApplicationController
    ReadOnly Property ApplicationContext As IApplicationContext
    ReadOnly Property EventTopics As EventTopics
    ReadOnly Property ModuleLibrary As SortedDictionary(Of String, ApplicationModuleInfo)
    ReadOnly Property CurrentModule As IModuleController

    Function LoadAppModuleInstance(ByVal moduleId As String) As IModuleController
    Function RunAppModuleInstance(ByVal moduleId As String) As IModuleController
    Function GetWorkspaceByName(ByVal name As String) As IWorkspace
    Function GetWorkpanelByName(ByVal name As String) As IView
    Function GetUISiteByName(ByVal name As String) As Object
    ''' <summary>
    ''' Generic overloads return the lookup as the requested type instead of Object.
    ''' </summary>
    Function GetUISiteByName(Of UISiteType)(ByVal name As String) As UISiteType
    Function GetItemByName(ByVal name As String) As Object
    Function GetItemByName(Of ItemType)(ByVal name As String) As ItemType
    Function GetAppModuleByName(ByVal name As String) As IModuleController
    Function GetByName(ByVal objectType As System.Type, ByVal name As String) As Object
    Function GetByName(Of ItemType)(ByVal name As String) As ItemType

    Function Add(ByVal name As String, ByVal item As Object) As Object
    Function Add(Of ItemType)(ByVal name As String, ByVal item As Object) As ItemType

    Function Remove(ByVal name As String, ByVal item As Object) As Boolean
    Function AddStaticModule(ByVal appModule As IModuleController) As IModuleController
    Function RemoveStaticModule(ByVal appModule As IModuleController) As Boolean

    ''' <summary>
    ''' ParamArray lets callers pass any number of module strings, including none.
    ''' </summary>
    Sub OnModuleSelected(ByVal ParamArray moduleInfo As String())
    Sub OnModuleRemoved(ByVal ParamArray moduleInfo As String())

    Sub Initialize()
    Sub Run()

End Interface
