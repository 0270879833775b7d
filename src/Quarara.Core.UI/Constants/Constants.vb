Namespace Constants
''' <summary>EventAggregator topic names for constants</summary>
''' <remarks>One or more of these may added as needed to articulate messages to and from the framework.</remarks>
Public Class CommandTopicNames
End Class
''' <summary>
''' Topic strings for messages; a sender and receiver only meet when the text matches, so keep each
''' value unchanged even if the constant is renamed.
''' </summary>
Public Class EventTopicNames
  Public Const CloseApp = "CloseApp"
  Public Const ShowAbout = "ShowAbout"
  Public Const ShowOptions = "ShowOptions"
  Public Const ModuleSelected = "ModuleSelected"
  Public Const ModuleRemoved = "ModuleRemoved"
End Class
Public Class AppModuleNames
  Public Const ShellApp = "ShellApp"
End Class
''' <summary>Form names as used by MdiShellForm objects that represents the Main Application form</summary>
Public Class AppFormNames
  Public Const ShellForm = "ShellForm"
End Class
''' <summary>Named workspaces as used by ModularUI forms</summary>
Public Class WorkspaceNames
  Public Const MainMDIWorkspace = "MainMDIWorkspace"
  Public Const MainNavigationWorkspace = "MainNavigationWorkspace"
  ''' <summary>
  ''' The value keeps WorkSpace with a capital S, unlike its neighbours; keep the text exactly as
  ''' is.
  ''' </summary>
  Public Const MainSummaryWorkSpace = "MainSummaryWorkSpace"
  Public Const MainApplicationWorkspace = "MainApplicationWorkspace"
  Public Const MainTaskWorkSpace = "MainTaskWorkSpace"
End Class
''' <summary>Constants for sites that will be added to using the UI Manager</summary>
Public Class UISiteItems
  Public Const MainAppMenuStrip = "MainAppMenuStrip"
  Public Const MainAppFileMenu = "MainAppFileMenu"
  Public Const MainAppReportsMenu = "MainAppReportsMenu"
  Public Const MainAppToolsMenu = "MainAppToolsMenu"
  Public Const MainAppHelpMenu = "MainAppHelpMenu"
  Public Const MainToolbarStrip = "MainToolbarStrip"
  Public Const MainStatusStrip = "MainStatusStrip"
  Public Const MainStatusStripLabel = "MainStatusStripLabel"
  Public Const MainStatusStripUserLabel = "MainStatusStripUserLabel"
  Public Const MainOptionsDialog = "MainOptionsDialog"
End Class
''' <summary>Constants for common application information shared between modules.</summary>
Public Class AppInfoNames
  ''' <summary>
  ''' Keys for values shared between modules; every module must read and write the same text.
  ''' </summary>
  Public Const AppCatalog = "AppCatalog"
  Public Const AppCatalogConnectionString = "AppCatalogConnectionString"
  Public Const DBConnectionTracker = "DBConnectionTracker"
End Class
End Namespace
