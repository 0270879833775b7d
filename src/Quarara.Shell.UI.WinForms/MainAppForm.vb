' Builds the shell's main window as an IMainForm that exposes its designer-created menus, toolbar,
' status strip and four workspaces through interface properties. Initialize wires everything
' together. It stores the application controller and creates a MainAppFormPresenter over the
' controller and this form. It then registers the form and its parts with the controller under
' string keys, attaches command objects to menu items and toolbar buttons through their Tag, and
' syncs the panel toggle captions. Clicks read the command from Tag and hand it to the presenter,
' and closing asks the presenter whether to proceed, so Initialize must run before any click or
' close.
Imports System.ComponentModel.Composition
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms

''' <summary>
''' The MEF export lets a composition container supply this form wherever an IMainForm import is
''' requested.
''' </summary>
<Export(GetType(IMainForm))>
Public Class MainAppForm
    Inherits System.Windows.Forms.Form
    Implements IMainForm

    'User Interface Declarations
#Region "UI Declarations"

    ''' <summary>
    ''' Each property below returns a designer-created control as it is, so callers holding only
    ''' IMainForm reach the live controls without knowing their field names.
    ''' </summary>
    Public ReadOnly Property MainAppMenu As MenuStrip Implements IMainForm.MainAppMenu
        Get
            Return MainAppMenuStrip
        End Get
    End Property

    Public ReadOnly Property MainAppFileMenu As ToolStripMenuItem Implements IMainForm.MainAppFileMenu
        Get
            Return FileToolStripMenuItem
        End Get
    End Property

    Public ReadOnly Property MainAppReportsMenu As ToolStripMenuItem Implements IMainForm.MainAppReportsMenu
        Get
            Return ReportsToolStripMenuItem
        End Get
    End Property

    Public ReadOnly Property MainAppToolsMenu As ToolStripMenuItem Implements IMainForm.MainAppToolsMenu
        Get
            Return ToolsToolStripMenuItem
        End Get
    End Property

    Public ReadOnly Property MainAppHelpMenu As ToolStripMenuItem Implements IMainForm.MainAppHelpMenu
        Get
            Return HelpToolStripMenuItem
        End Get
    End Property

    Public ReadOnly Property MainAppToolBar As ToolStrip Implements IMainForm.MainAppToolBar
        Get
            Return MainToolStrip
        End Get
    End Property

    Public ReadOnly Property MainAppStatus As StatusStrip Implements IMainForm.MainAppStatus
        Get
            Return MainStatusStrip
        End Get
    End Property

    Public ReadOnly Property MainAppStatusStripLabel As ToolStripStatusLabel Implements IMainForm.MainAppStatusStripLabel
        Get
            Return MainStatusStripLabel
        End Get
    End Property

    Public ReadOnly Property MainAppUserStatusStripLabel As ToolStripStatusLabel Implements IMainForm.MainAppUserStatusStripLabel
        Get
            Return MainUserStatusLabel
        End Get
    End Property

    Public ReadOnly Property MainNavigationWorkspace As IWorkspace Implements IMainForm.MainNavigationWorkspace
        Get
            Return NavigationWorkSpace
        End Get
    End Property

    Public ReadOnly Property MainAppSummaryWorkspace As IWorkspace Implements IMainForm.MainAppSummaryWorkspace
        Get
            Return MainSummaryWorkSpace
        End Get
    End Property

    Public ReadOnly Property MainAppWorkspace As IWorkspace Implements IMainForm.MainAppWorkspace
        Get
            Return MainApplicationWorkspace
        End Get
    End Property

    Public ReadOnly Property MainAppTaskWorkspace As IWorkspace Implements IMainForm.MainAppTaskWorkspace
        Get
            Return MainTaskWorkSpace
        End Get
    End Property

#End Region

    'Main Form Controller and Presenter Declarations
#Region "Form Controller and Presenter Declarations"

    ''' <summary>
    ''' Both stay Nothing until Initialize assigns them, and the setters are Protected, so only this
    ''' class or a subclass can replace them.
    ''' </summary>
    Private _Controller As IApplicationController = Nothing
    Private _Presenter As IMainFormPresenter = Nothing

    Public Property AppController As IApplicationController Implements IMainForm.AppController
        Get
            Return _Controller
        End Get
        Protected Set(value As IApplicationController)
            _Controller = value
        End Set
    End Property

    Public Property Presenter As IMainFormPresenter Implements IMainForm.Presenter
        Get
            Return _Presenter
        End Get
        Protected Set(value As IMainFormPresenter)
            _Presenter = value
        End Set
    End Property

#End Region

    'MainAppForm Initialization
#Region "MainAppForm Initialization"

    ''' <summary>
    ''' Order matters here. AppController is set before the presenter is built from it, and
    ''' Presenter must exist before SetupCommands passes it to each command. The keys are the names
    ''' the controller holds each part under, and the form itself is registered twice, as "MainForm"
    ''' and "MainMDIWorkspace". The last two calls give the toggle captions their starting text from
    ''' the current collapse state.
    ''' </summary>
    Public Sub Initialize(controller As IApplicationController) Implements IMainForm.Initialize
        AppController = controller
        Presenter = New MainAppFormPresenter(AppController, Me)
        AppController.Add("MainForm", Me)
        AppController.Add("MainMDIWorkspace", Me)
        AppController.Add("MainNavigationWorkspace", MainNavigationWorkspace)
        AppController.Add("MainSummaryWorkSpace", MainAppSummaryWorkspace)
        AppController.Add("MainApplicationWorkspace", MainAppWorkspace)
        AppController.Add("MainTaskWorkSpace", MainAppTaskWorkspace)
        AppController.Add("MainAppMenuStrip", MainAppMenu)
        AppController.Add("MainAppFileMenu", MainAppFileMenu)
        AppController.Add("MainAppReportsMenu", MainAppReportsMenu)
        AppController.Add("MainAppToolsMenu", MainAppToolsMenu)
        AppController.Add("MainAppHelpMenu", MainAppHelpMenu)
        AppController.Add("MainToolbarStrip", MainAppToolBar)
        AppController.Add("MainStatusStrip", MainAppStatus)
        AppController.Add("MainStatusStripLabel", MainAppStatusStripLabel)
        AppController.Add("MainStatusStripUserLabel", MainAppUserStatusStripLabel)
        SetupCommands()
        SetSummaryControlItemText()
        SetTaskInfoControlItemText()
    End Sub

    ''' <summary>
    ''' Each command is stored in the Tag of the control that triggers it. The summary and task
    ''' commands are each shared by one menu item and one toolbar button, so both entry points send
    ''' the same instance to the presenter.
    ''' </summary>
    Private Sub SetupCommands()
        Dim closeAppCmd As ICommand = New CloseApplicationCommand(Presenter, "CloseApplication")
        Dim hideSummaryCmd As ICommand = New HideSummaryCommand(Presenter, "HideSummary")
        Dim hideTaskInfoCmd As ICommand = New HideTaskInfoCommand(Presenter, "HideTaskInfo")


        FileAppExitMenuItem.Tag = closeAppCmd
        ToolsHideSummaryMenuItem.Tag = hideSummaryCmd
        HideSummaryToolStripButton.Tag = hideSummaryCmd
        ToolsHideTaskInfoMenuItem.Tag = hideTaskInfoCmd
        HideTaskInfoToolStripButton.Tag = hideTaskInfoCmd
    End Sub

#End Region

    'Handle the Show/Hide of the "Summary Panel"
#Region "handle Show/Hide of the Summary Panel"


    ''' <summary>
    ''' Flips the bottom panel of the left splitter, then refreshes the captions so they describe
    ''' what the next click will do. For example, if Panel2Collapsed is True it becomes False, and
    ''' the menu then reads "Hide &amp;Summary Panel".
    ''' </summary>
    Friend Sub ToggleSummaryPanel()
        LeftSplitContainer.Panel2Collapsed = Not (LeftSplitContainer.Panel2Collapsed)
        SetSummaryControlItemText()
    End Sub

    Private Sub SetSummaryControlItemText()
        Dim showSummaryPanelText As String = "Show &Summary Panel"
        Dim hideSummaryPanelText As String = "Hide &Summary Panel"

        If LeftSplitContainer.Panel2Collapsed Then '-- Panel is hidden
            ToolsHideSummaryMenuItem.Text = showSummaryPanelText
            ' The ampersand marks the menu's access key. It is stripped for the button text and
            ' tooltip, so "Show &Summary Panel" appears there as "Show Summary Panel".
            HideSummaryToolStripButton.Text = showSummaryPanelText.Replace("&", "")
            HideSummaryToolStripButton.ToolTipText = showSummaryPanelText.Replace("&", "")
        Else '-- Panel is shown
            ToolsHideSummaryMenuItem.Text = hideSummaryPanelText
            HideSummaryToolStripButton.Text = hideSummaryPanelText.Replace("&", "")
            HideSummaryToolStripButton.ToolTipText = hideSummaryPanelText.Replace("&", "")
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as ToggleSummaryPanel, applied to the bottom panel of the right splitter and
    ''' the task info menu item and button.
    ''' </summary>
    Friend Sub ToggleTaskPanel()
        RightSplitContainer.Panel2Collapsed = Not (RightSplitContainer.Panel2Collapsed)
        SetTaskInfoControlItemText()
    End Sub

    Private Sub SetTaskInfoControlItemText()
        Dim showTaskInfoPanelText As String = "Show &Task Info Panel"
        Dim hideTaskInfoPanelText As String = "Hide &Task Info Panel"

        If RightSplitContainer.Panel2Collapsed Then '-- Panel is hidden
            ToolsHideTaskInfoMenuItem.Text = showTaskInfoPanelText
            HideTaskInfoToolStripButton.Text = showTaskInfoPanelText.Replace("&", "")
            HideTaskInfoToolStripButton.ToolTipText = showTaskInfoPanelText.Replace("&", "")
        Else '-- Panel is shown
            ToolsHideTaskInfoMenuItem.Text = hideTaskInfoPanelText
            HideTaskInfoToolStripButton.Text = hideTaskInfoPanelText.Replace("&", "")
            HideTaskInfoToolStripButton.ToolTipText = hideTaskInfoPanelText.Replace("&", "")
        End If
    End Sub

#End Region

    'Implement MainAppForm event handlers
#Region "MainAppForm event handlers"

    Private Sub OnMenuItemClicked(sender As Object, e As EventArgs) Handles FileAppExitMenuItem.Click,
                                                                            ToolsHideTaskInfoMenuItem.Click,
                                                                            ToolsHideSummaryMenuItem.Click

        ' Sender is cast to ToolStripMenuItem, so this handler only fits the menu items listed in
        ' Handles. A Tag holding something that is not an ICommand throws InvalidCastException at
        ' this cast.
        Dim cmd As ICommand = DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, ICommand)

        '-- Pass the command to the Presenter.
        Presenter.OnViewCommandSelected(cmd)

    End Sub

    Private Sub OnToolStripItemClicked(sender As Object, e As EventArgs) Handles HelpToolStripButton.Click,
                                                                            HideTaskInfoToolStripButton.Click,
                                                                            HideSummaryToolStripButton.Click
        ' Mirrors OnMenuItemClicked for toolbar buttons. A separate handler is needed because the
        ' sender cast here targets ToolStripButton rather than ToolStripMenuItem.
        Dim cmd As ICommand = DirectCast(DirectCast(sender, ToolStripButton).Tag, ICommand)

        '-- Pass the command to the Presenter.
        Presenter.OnViewCommandSelected(cmd)
    End Sub

    Private Sub MainAppForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' OnFormClosing is reached through the concrete MainAppFormPresenter type, so this cast
        ' requires Presenter to be that class, as Initialize makes it. A False result sets
        ' e.Cancel and keeps the form open.
        Dim formCloseOK As Boolean = DirectCast(Presenter, MainAppFormPresenter).OnFormClosing()

        If formCloseOK Then
            ' Assigning False explicitly replaces whatever value Cancel held when the event was
            ' raised, so the presenter's answer alone decides whether the form closes.
            e.Cancel = False
            'Else presenter cancels close and exit.
        Else
            e.Cancel = True
        End If

    End Sub

#End Region

End Class
