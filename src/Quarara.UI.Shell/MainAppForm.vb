' The shell window exposes its designer-built menus, toolbar, status strip and four workspaces
' through read-only properties. Its constructor registers the form and each of those objects with
' the application controller under fixed string keys, so other code can look them up by name. Menu
' items and toolbar buttons carry ICommand objects in their Tag properties, and two click handlers
' pass those commands to the presenter. ToggleSummaryPanel and ToggleTaskPanel collapse or expand
' split-container panels and refresh the matching labels. Closing is cancelled unless the
' presenter's OnFormClosing returns True.
Imports Quarara.UI.Core


Public Class MainAppForm
    Inherits ShellFormBase
    ''' <summary>
    ''' Each property hands out a designer field directly, and the constructor registers these same
    ''' objects with the controller.
    ''' </summary>
    Public ReadOnly Property MainAppMenu() As MenuStrip
        Get
            Return MainAppMenuStrip
        End Get
    End Property
    Public ReadOnly Property MainAppFileMenu() As ToolStripMenuItem
        Get
            Return FileToolStripMenuItem
        End Get
    End Property
    Public ReadOnly Property MainAppReportsMenu() As ToolStripMenuItem
        Get
            Return ReportsToolStripMenuItem
        End Get
    End Property
    Public ReadOnly Property MainAppToolsMenu() As ToolStripMenuItem
        Get
            Return ToolsToolStripMenuItem
        End Get
    End Property
    Public ReadOnly Property MainAppHelpMenu() As ToolStripMenuItem
        Get
            Return HelpToolStripMenuItem
        End Get
    End Property
    Public ReadOnly Property MainAppToolBar() As ToolStrip
        Get
            Return MainToolStrip
        End Get
    End Property
    Public ReadOnly Property MainAppStatus() As StatusStrip
        Get
            Return MainStatusStrip
        End Get
    End Property
    Public ReadOnly Property MainAppStatusStripLabel() As ToolStripStatusLabel
        Get
            Return MainStatusStripLabel
        End Get
    End Property
    Public ReadOnly Property MainAppUserStatusStripLabel() As ToolStripStatusLabel
        Get
            Return MainUserStatusLabel
        End Get
    End Property
    Public ReadOnly Property MainNavigationWorkspace() As WorkspaceBase
        Get
            Return NavigationWorkSpace
        End Get
    End Property
    Public ReadOnly Property MainAppSummaryWorkspace() As WorkspaceBase
        Get
            Return MainSummaryWorkSpace
        End Get
    End Property
    Public ReadOnly Property MainAppWorkspace() As WorkspaceBase
        Get
            Return MainApplicationWorkspace
        End Get
    End Property
    Public ReadOnly Property MainAppTaskWorkspace() As WorkspaceBase
        Get
            Return MainTaskWorkSpace
        End Get
    End Property

    ''' <summary>
    ''' InitializeComponent must run first, because the properties read below return designer fields
    ''' that are Nothing until it runs. Presenter must exist before SetupCommands, since every
    ''' command is built with it.
    ''' </summary>
    Public Sub New(ByVal controller As IApplicationController)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'Set The Application Controller
        AppController = controller
        'Set the Shell Form Presenter
        Presenter = New MainAppFormPresenter(AppController, Me)
        'Add This Shell Form to the Application services Provider
        AppController.Add("ShellForm", Me)
        ' The same form instance is registered under two keys, so a lookup of either "ShellForm"
        ' or "MainMDIWorkspace" returns this window.
        AppController.Add("MainMDIWorkspace", Me)
        ' Add Commonly Used MDI Container Objects to the AppServices for easy availability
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

        ' Set up view command states
        SetupCommands()

        ' Change text for view commands
        SetSummaryControlItemText()
        ' These label refreshes read the current Panel2Collapsed values, so a panel collapsed in
        ' the designer starts with "Show" text rather than "Hide".
        SetTaskInfoControlItemText()

        ' Change Help About Menu Item text to add actual product name
        HelpAboutMenuItem.Text = String.Format(HelpAboutMenuItem.Text, My.Application.Info.ProductName)

    End Sub

    ''' <summary>
    ''' One command instance is shared by a menu item and its toolbar button, so both controls lead
    ''' to identical presenter handling. The click handlers depend on these Tag assignments.
    ''' </summary>
    Private Sub SetupCommands()

        ' Assign Command Handlers
        Dim closeAppCommand As ICommand = New CloseApplicationCommand(Presenter, "CloseApplication")
        Dim showOptionsCommand As ICommand = New ShowOptionsCommand(Presenter, "ShowOptions")
        Dim hideSummaryCommand As ICommand = New HideSummaryCommand(Presenter, "HideSummary")
        Dim hideTaskInfoCommand As ICommand = New HideTaskInfoCommand(Presenter, "HideTaskInfo")
        Dim showAboutCommand As ICommand = New ShowAboutCommand(Presenter, "ShowAbout")

        ' Setup Commands 
        FileAppExitMenuItem.Tag = closeAppCommand
        ToolsOptionsMenuItem.Tag = showOptionsCommand
        ToolsHideSummaryMenuItem.Tag = hideSummaryCommand
        HideSummaryToolStripButton.Tag = hideSummaryCommand
        ToolsHideTaskInfoMenuItem.Tag = hideTaskInfoCommand
        HideTaskInfoToolStripButton.Tag = hideTaskInfoCommand
        HelpAboutMenuItem.Tag = showAboutCommand
        HelpToolStripButton.Tag = showAboutCommand

    End Sub
    ''' <summary>
    ''' Inverts the collapsed state of LeftSplitContainer's second panel, then relabels the controls
    ''' so their text names the action the next click will take.
    ''' </summary>
    Friend Sub ToggleSummaryPanel()

        ' Toggle summary panel
        LeftSplitContainer.Panel2Collapsed = Not LeftSplitContainer.Panel2Collapsed
        ' Change text for view commands
        SetSummaryControlItemText()

    End Sub
    Private Sub SetSummaryControlItemText()

        ' Set up text and type flag based on current state
        Dim showText As String = "Show &Summary Panel"
        Dim hideText As String = "Hide &Summary Panel"

        ' For example, when the panel is collapsed the menu item reads "Show &Summary Panel", with
        ' S as its access key. The button text and tooltip read "Show Summary Panel" because the
        ' ampersand is removed for them.
        If (LeftSplitContainer.Panel2Collapsed) Then
            ' Currently Collapsed
            ToolsHideSummaryMenuItem.Text = showText
            HideSummaryToolStripButton.Text = showText.Replace("&", "")
            HideSummaryToolStripButton.ToolTipText = showText.Replace("&", "")
        Else
            ' Currently Not Collapsed
            ToolsHideSummaryMenuItem.Text = hideText
            HideSummaryToolStripButton.Text = hideText.Replace("&", "")
            HideSummaryToolStripButton.ToolTipText = hideText.Replace("&", "")
        End If

    End Sub
    ''' <summary>
    ''' Same pattern as ToggleSummaryPanel, applied to RightSplitContainer and the task-info
    ''' controls.
    ''' </summary>
    Friend Sub ToggleTaskPanel()

        ' Toggle task information panel
        RightSplitContainer.Panel2Collapsed = Not RightSplitContainer.Panel2Collapsed
        ' Change the text for view commands
        SetTaskInfoControlItemText()


    End Sub
    Private Sub SetTaskInfoControlItemText()

        ' Set up text and type flag based on current state
        Dim showText As String = "Show &Task Info Panel"
        Dim hideText As String = "Hide &Task Info Panel"

        ' Mirrors the summary-panel labelling: collapsed gives "Show Task Info Panel" on the
        ' button and tooltip, and expanded gives "Hide Task Info Panel".
        If (RightSplitContainer.Panel2Collapsed) Then
            ' Currently Collapsed
            ToolsHideTaskInfoMenuItem.Text = showText
            HideTaskInfoToolStripButton.Text = showText.Replace("&", "")
            HideTaskInfoToolStripButton.ToolTipText = showText.Replace("&", "")
        Else
            ' Currently Not Collapsed
            ToolsHideTaskInfoMenuItem.Text = hideText
            HideTaskInfoToolStripButton.Text = hideText.Replace("&", "")
            HideTaskInfoToolStripButton.ToolTipText = hideText.Replace("&", "")
        End If

    End Sub
    ''' <summary>
    ''' Relies on SetupCommands having put an ICommand in each listed item's Tag. A Tag of Nothing
    ''' is passed on as Nothing, and any other type in Tag throws InvalidCastException.
    ''' </summary>
    Private Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As EventArgs) Handles FileAppExitMenuItem.Click, ToolsHideSummaryMenuItem.Click, ToolsHideTaskInfoMenuItem.Click, ToolsOptionsMenuItem.Click, HelpAboutMenuItem.Click

        ' Call presenter with proper command
        Dim command As ICommand = DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, ICommand)
        Presenter.OnViewCommandSelected(command)

    End Sub
    ''' <summary>
    ''' A separate handler is needed because these senders are ToolStripButtons, and casting one to
    ''' ToolStripMenuItem would throw.
    ''' </summary>
    Private Sub OnToolStripItemClicked(ByVal sender As Object, ByVal e As EventArgs) Handles HideSummaryToolStripButton.Click, HideTaskInfoToolStripButton.Click, HelpToolStripButton.Click

        ' Call presenter with proper command
        Dim command As ICommand = DirectCast(DirectCast(sender, ToolStripButton).Tag, ICommand)
        Presenter.OnViewCommandSelected(command)

    End Sub
    ''' <summary>
    ''' Presenter is cast to MainAppFormPresenter to reach OnFormClosing. A True result lets the
    ''' form close, and False sets Cancel so the window stays open.
    ''' </summary>
    Private Sub MainAppForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Allow presenter to handle form closing event 
        ' to allow for processing when the app is closing
        If DirectCast(Presenter, MainAppFormPresenter).OnFormClosing() Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If

    End Sub
End Class
