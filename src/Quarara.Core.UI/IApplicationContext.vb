''' <summary>
''' Contract for the application's startup context. It raises Starting, Initializing and Initialized
''' events and holds the controller, composer, main form and splash manager. It reads typed settings
''' by key and exposes the steps from showing the splash screen through registering modules to Run.
''' </summary>
Public Interface IApplicationContext
    Inherits IDisposable

    'Events
    Event Starting As EventHandler
    Event Initializing As EventHandler
    Event Initialized As EventHandler

    Property ApplicationController As IApplicationController
    Property Composer As IApplicationComposer

    ReadOnly Property IsInitialized As Boolean
    ReadOnly Property ModuleInitializers As IEnumerable(Of Lazy(Of IModuleInitializer))
    ReadOnly Property ModuleLibrary As SortedDictionary(Of String, ApplicationModuleInfo)
    Property ModulePathSettingKeyName As String
    Property PlugInPathSettingKeyName As String
    Property MainForm As IMainForm
    Property SplashScreenManager As ISplashScreenManager

    Function GetApplicationSetting(Of T)(settingKey As String) As T

    Sub ShowSplashScreen()
    Sub ValidateSupportingApplicationFolders()
    Sub RegisterApplicationExtensionModules()
    Sub SetUpMainForm()
    Sub RegisterAboutScreen()
    Sub RegisterOptionsScreen()
    ''' <summary>
    ''' Both handlers match the EventHandler signature, so they can be attached to Click events such
    ''' as IMenuItem's.
    ''' </summary>
    Sub OnShowAbout(sender As Object, e As EventArgs)
    Sub OnShowOptions(sender As Object, e As EventArgs)
    Sub CloseSplashScreen()

    Sub Initialize()
    Sub Run()
End Interface
