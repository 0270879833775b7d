Imports System.Data.Common
Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Analysis
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Controls.OptionsWindow
Imports Quarara.Core.UI

''' <summary>
''' Controller of one open CFI project. Run builds the business library over the project
''' database, so ModuleID is the project's ID, then shows the main view in the application
''' workspace.
''' </summary>
Public Class VALSAVIKController
    Inherits ModuleControllerBase
    Implements IVALSAVIKController

#Region "VALSAVIKController Declarations"

    Private ControllerDBConnectionString As String = String.Empty
    Private ControllerErrorCheckingServiceName As String = String.Empty
    Private ControllerBusinessFacade As IValsavikBusinessFacade = Nothing
    Private ControllerAppColumns As IAppColumns = Nothing
    Private ControllerCFIMainView As CFIMainView = Nothing
    Private ControllerOptionsPanels As OptionsPanel() = {}

#End Region

#Region "VALSAVIKController Properties"

    ''' <summary>
    ''' Guid.Empty until Run has loaded the project.
    ''' </summary>
    Public Overrides ReadOnly Property ModuleID As System.Guid
        Get
            If ControllerBusinessFacade Is Nothing Then Return Guid.Empty
            Return ControllerBusinessFacade.ProjectID
        End Get
    End Property

    Public Overrides ReadOnly Property LifeCycle As ModuleLifeCycle
        Get
            Return ModuleLifeCycle.Dynamic
        End Get
    End Property

    Public ReadOnly Property CFIMainView As CFIMainView Implements IVALSAVIKController.CFIMainView
        Get
            Return ControllerCFIMainView
        End Get
    End Property

    Public ReadOnly Property BusinessFacade As IValsavikBusinessFacade Implements IVALSAVIKController.BusinessFacade
        Get
            Return ControllerBusinessFacade
        End Get
    End Property

    Public ReadOnly Property CFIProject As IProject Implements IVALSAVIKController.CFIProject
        Get
            Return ControllerBusinessFacade.CFIProject
        End Get
    End Property

    Public ReadOnly Property ProjectID As System.Guid Implements IVALSAVIKController.ProjectID
        Get
            Return ControllerBusinessFacade.ProjectID
        End Get
    End Property

    Public ReadOnly Property ProjectReservationCode As String Implements IVALSAVIKController.ProjectReservationCode
        Get
            Return ControllerBusinessFacade.ProjectReservationCode
        End Get
    End Property

    Public ReadOnly Property ProjectReservationName As String Implements IVALSAVIKController.ProjectReservationName
        Get
            Return ControllerBusinessFacade.ProjectReservationName
        End Get
    End Property

    Public ReadOnly Property ProjectTreeTracking As TreeTrackingType Implements IVALSAVIKController.ProjectTreeTracking
        Get
            Return ControllerBusinessFacade.ProjectTreeTracking
        End Get
    End Property

    ''' <summary>
    ''' Set by the initializer before Run, from the connection the navigator published.
    ''' </summary>
    Public Property DBConnectionString As String Implements IVALSAVIKController.DBConnectionString
        Get
            Return ControllerDBConnectionString
        End Get
        Set(value As String)
            ControllerDBConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Folder of the project database, ending with a directory separator, so a file name can be
    ''' appended directly.
    ''' </summary>
    Public ReadOnly Property DBDirectory As String Implements IVALSAVIKController.DBDirectory
        Get
            Dim cstring As New DbConnectionStringBuilder()
            cstring.ConnectionString = ControllerDBConnectionString
            Dim dbfile As String = System.IO.Path.GetFullPath(cstring.Item("Data Source").ToString)
            Return System.IO.Path.GetDirectoryName(dbfile) & System.IO.Path.DirectorySeparatorChar
        End Get
    End Property

    ''' <summary>
    ''' Report text file, written beside the project database as &lt;reservation code&gt;_CFI.OUT.
    ''' </summary>
    Public ReadOnly Property OutputFile As String Implements IVALSAVIKController.OutputFile
        Get
            Return String.Format("{0}{1}_CFI.OUT", DBDirectory, ProjectReservationCode)
        End Get
    End Property

    ''' <summary>
    ''' Error listing text file, beside OutputFile as &lt;reservation code&gt;_CFI.ERR.
    ''' </summary>
    Public ReadOnly Property ErrFile As String Implements IVALSAVIKController.ErrFile
        Get
            Return String.Format("{0}{1}_CFI.ERR", DBDirectory, ProjectReservationCode)
        End Get
    End Property

    ''' <summary>
    ''' Empty picks the library's default validation service. Read when Run builds the library.
    ''' </summary>
    Public Property ErrorCheckingServiceName As String Implements IVALSAVIKController.ErrorCheckingServiceName
        Get
            Return ControllerErrorCheckingServiceName
        End Get
        Set(value As String)
            ControllerErrorCheckingServiceName = value
        End Set
    End Property

    ''' <summary>
    ''' Read from the project database on first use and kept, so the option panels and the
    ''' processing steps share one set of columns.
    ''' </summary>
    Public ReadOnly Property AppColumns As IAppColumns Implements IVALSAVIKController.AppColumns
        Get
            If ControllerAppColumns Is Nothing Then
                ControllerAppColumns = ControllerBusinessFacade.NewAppColumns()
            End If
            Return ControllerAppColumns
        End Get
    End Property

#End Region

#Region "VALSAVIKController Constructor"

    Public Sub New(ByVal appController As IApplicationController)
        MyBase.New(appController)
    End Sub

#End Region

#Region "VALSAVIKController Methods"

    ''' <summary>
    ''' The library is built before MyBase.Run, because the module registers under the
    ''' project's ID and the main view reads the project. If the library fails, the exception
    ''' is wrapped and the module is not registered.
    ''' </summary>
    Public Overrides Sub Run()
        Try
            Dim cstring As New DbConnectionStringBuilder()
            cstring.ConnectionString = ControllerDBConnectionString
            Dim library As New LibraryInitializer
            library.Initialize(New LibraryInitializeArgs(cstring) With {.ErrorCheckingServiceName = ControllerErrorCheckingServiceName})
            ControllerBusinessFacade = CType(library.Facade, IValsavikBusinessFacade)
        Catch ex As Exception
            Throw New ModuleLoadException("Unable to open the CFI project database.", ex)
        End Try
        MyBase.Run()
    End Sub

    ''' <summary>
    ''' The main view is taken out of the workspace before the module unregisters.
    ''' </summary>
    Public Overrides Sub Close()
        If ControllerCFIMainView IsNot Nothing Then
            AppController.GetWorkspaceByName("MainApplicationWorkspace").RemoveView(ControllerCFIMainView)
        End If
        MyBase.Close()
    End Sub

    ''' <summary>
    ''' Showing the view deactivates the view of the project shown before. A view the workspace
    ''' already shows (it shows the last one left when another project closes) is not activated
    ''' twice.
    ''' </summary>
    Protected Overrides Sub OnActivated()
        Dim workspace As IWorkspace = AppController.GetWorkspaceByName("MainApplicationWorkspace")
        If workspace.CurrentView IsNot ControllerCFIMainView Then workspace.ShowView(ControllerCFIMainView)
        ' The options form shows the option panels of the active project only.
        Dim optionsForm As IOptionsForm = AppController.GetByName(Of IOptionsForm)("MainOptionsDialog")
        If optionsForm IsNot Nothing Then
            For Each panel As OptionsPanel In ControllerOptionsPanels
                If Not optionsForm.Panels.Contains(panel) Then optionsForm.Panels.Add(panel)
            Next
        End If
        MyBase.OnActivated()
    End Sub

    ''' <summary>
    ''' Runs when another project is selected and when the module closes.
    ''' </summary>
    Protected Overrides Sub OnDeactivated()
        Dim optionsForm As IOptionsForm = AppController.GetByName(Of IOptionsForm)("MainOptionsDialog")
        If optionsForm IsNot Nothing Then
            For Each panel As OptionsPanel In ControllerOptionsPanels
                optionsForm.Panels.Remove(panel)
            Next
        End If
        MyBase.OnDeactivated()
    End Sub

    Public Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs) Implements IVALSAVIKController.OnMenuItemClicked
        ' The menu item's Tag must hold an ICommand.
        Dim cmd As ICommand = DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, ICommand)
        cmd.Execute()
    End Sub

    Public Function GetProjectPlots(ByVal projectID As Guid) As IProjectPlots Implements IVALSAVIKController.GetProjectPlots
        Return ControllerBusinessFacade.GetProjectPlots(projectID)
    End Function

    Public Function GetAnalysisRun(ByVal runID As Guid) As IAnalysisRun Implements IVALSAVIKController.GetAnalysisRun
        Return ControllerBusinessFacade.GetAnalysisRun(runID)
    End Function

    Public Function AddNewAnalysisRun(ByVal project As IProject) As IAnalysisRun Implements IVALSAVIKController.AddNewAnalysisRun
        Return ControllerBusinessFacade.NewAnalysisRun(project)
    End Function

    Public Function GetAnalysisRunsForProject(ByVal projectID As Guid) As IAnalysisRuns Implements IVALSAVIKController.GetAnalysisRunsForProject
        Return ControllerBusinessFacade.GetAnalysisRunsForProject(projectID)
    End Function

    Public Function GetPlot(ByVal plotID As Guid) As IPlot Implements IVALSAVIKController.GetPlot
        Return ControllerBusinessFacade.GetPlot(plotID)
    End Function

    Protected Overrides Sub AddCommands()
        ' no module-level commands; the tab presenters build their own
    End Sub

    Protected Overrides Sub AddViews()
        ControllerCFIMainView = New CFIMainView(Me)
        AppController.GetWorkspaceByName("MainApplicationWorkspace").AddView(ControllerCFIMainView, DockStyle.Fill)
        ControllerOptionsPanels = {New CFIAppColumnsOptionsPanel(Me), New CFIValidationOptionsPanel(Me),
                                   New CFIAnalysisProjectOptionsPanel(ControllerBusinessFacade.NewAnalysisProject(ProjectID))}
    End Sub

    Protected Overrides Sub ExtendMenu()
        ' no menu extensions in this controller; the inventory tab adds its Reports menu
    End Sub

    Protected Overrides Sub ExtendToolStrip()
        ' no toolstrip extensions in this controller
    End Sub

#End Region

End Class
