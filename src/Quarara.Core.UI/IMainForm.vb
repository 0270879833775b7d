''' <summary>
''' Describes the main window as read-only access to its menu strip, its file, reports, tools and
''' help menus, its toolbar, its status strip with two labels and four workspaces, so code holding
''' only the interface can reach those controls and regions. The controller and presenter are
''' settable properties, and Initialize also receives a controller.
''' </summary>
Public Interface IMainForm
    Property AppController As IApplicationController
    Property Presenter As IMainFormPresenter

    ReadOnly Property MainAppMenu As MenuStrip
    ReadOnly Property MainAppFileMenu As ToolStripMenuItem
    ReadOnly Property MainAppReportsMenu As ToolStripMenuItem
    ReadOnly Property MainAppToolsMenu As ToolStripMenuItem
    ReadOnly Property MainAppHelpMenu As ToolStripMenuItem
    ReadOnly Property MainAppToolBar As ToolStrip
    ReadOnly Property MainAppStatus As StatusStrip
    ReadOnly Property MainAppStatusStripLabel As ToolStripStatusLabel
    ReadOnly Property MainAppUserStatusStripLabel As ToolStripStatusLabel
    ReadOnly Property MainNavigationWorkspace As IWorkspace
    ReadOnly Property MainAppSummaryWorkspace As IWorkspace
    ReadOnly Property MainAppWorkspace As IWorkspace
    ReadOnly Property MainAppTaskWorkspace As IWorkspace

    ''' <summary>
    ''' Initialize takes the application controller the form works with.
    ''' </summary>
    Sub Initialize(ByVal controller As IApplicationController)

End Interface
