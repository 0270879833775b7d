' Runs the WinForms application context: it reads typed values from My.Settings, creates the
' application catalogue database from a script when its file is absent, and adds About and Options
' entries to the main menu. RegisterAboutScreen and RegisterOptionsScreen look up the menu strip
' and menus through ApplicationController by name, and they log an error instead of registering
' when a site is not found. The Options dialog is stored in the controller under a name that
' OnShowOptions later reads back. Settings are saved on application exit through a handler
' attached in the constructor and detached in Dispose.
Imports log4net
Imports Quarara.Controls.OptionsWindow
Imports System.Configuration
Imports System.ComponentModel.Composition
Imports System.ComponentModel.Composition.Hosting
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms
Public Class QuararaApplicationContext
    Inherits WinFormsApplicationContext

#Region "Logger"
    Private Logger As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
#End Region

#Region "Disposable Support"
    ''' <summary>
    ''' Set once Dispose has run, so the ApplicationExit handler is detached only on the first call.
    ''' </summary>
    Private disposedValue As Boolean
#End Region

#Region "Constructors"
    Public Sub New(splashScreenManager As ISplashScreenManager)
        MyBase.New(splashScreenManager)
        ' Saves My.Settings when the application exits; Dispose removes this handler, so a
        ' disposed context no longer receives the event.
        AddHandler Application.ApplicationExit, AddressOf Context_ApplicationExit
    End Sub
#End Region

#Region "Class Methods"


    ''' <summary>
    ''' Returns the setting converted to T, or T's default (Nothing, 0, False) when the key is null
    ''' or empty, the setting is missing, or reading or converting it throws. Errors are logged
    ''' rather than raised, so an unknown key "Foo" requested as Integer logs that Foo was not found
    ''' and returns 0.
    ''' </summary>
    Public Overrides Function GetApplicationSetting(Of T)(settingKey As String) As T
        Dim settingValue As T = Nothing
        If Not String.IsNullOrEmpty(settingKey) Then
            Try
                ' The My.Settings indexer throws SettingsPropertyNotFoundException for an unknown
                ' name; it returns an Object whose conversion to T happens on this assignment, so
                ' a type mismatch lands in the general Catch.
                settingValue = My.Settings(settingKey)
            Catch ex As SettingsPropertyNotFoundException
                Logger.Error($"{settingKey} setting was not found in application's configuration.")
            Catch ex As Exception
                Logger.Error($"Retrieving {settingKey} setting caused the following an error.", ex)
            End Try
        End If
        Return settingValue
    End Function
    ''' <summary>
    ''' Besides the module folders, makes the application catalogue from AppCatalog.sql beside the
    ''' program when its file is absent.
    ''' </summary>
    Public Overrides Sub ValidateSupportingApplicationFolders()
        ' Base folder checks run first, so they happen even when the catalogue already exists and
        ' the method returns early.
        MyBase.ValidateSupportingApplicationFolders()
        Dim catalog As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("Quarara.BradeLio.My.MySettings.AppCatalogConnectionString")
        ' Parsing through DbConnectionStringBuilder yields the file path under the "Data Source"
        ' key whatever the provider, and its key lookup ignores case.
        Dim catalogBuilder As New Data.Common.DbConnectionStringBuilder With {.ConnectionString = catalog.ConnectionString}
        ' The script runs only when the file named by Data Source is absent; an existing file is
        ' left as it is.
        If IO.File.Exists(CStr(catalogBuilder("Data Source"))) Then Return
        Using cn As Data.Common.DbConnection = OpenApplicationCatalog()
            Using cm As Data.Common.DbCommand = cn.CreateCommand()
                ' The whole AppCatalog.sql text goes out as one command, so the provider must
                ' accept several statements in a single CommandText. The path is resolved against
                ' the application's base directory, not the working directory.
                cm.CommandText = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppCatalog.sql"))
                cm.ExecuteNonQuery()
            End Using
        End Using
        Logger.Info($"Application catalogue {catalogBuilder("Data Source")} created.")
    End Sub

    ''' <summary>
    ''' An open connection to the application catalogue, as the program's configuration names it.
    ''' </summary>
    Friend Shared Function OpenApplicationCatalog() As Data.Common.DbConnection
        Dim catalog As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("Quarara.BradeLio.My.MySettings.AppCatalogConnectionString")
        ' The provider is chosen by the entry's providerName through DbProviderFactories, so a
        ' factory must be registered under that name. The caller receives an open connection and
        ' owns its disposal.
        Dim cn As Data.Common.DbConnection = Data.Common.DbProviderFactories.GetFactory(catalog.ProviderName).CreateConnection()
        cn.ConnectionString = catalog.ConnectionString
        cn.Open()
        Return cn
    End Function

    Public Overrides Sub SetUpMainForm()
        MyBase.SetUpMainForm()
        ' Titles the main window with the product name after the base set-up has prepared
        ' MainForm.
        DirectCast(MainForm, Form).Text = My.Application.Info.ProductName
    End Sub
    Public Overrides Sub RegisterAboutScreen()
        ' Both sites are fetched by name from the controller; if either is missing, the About
        ' entry is skipped and only an error is logged.
        Dim mainMenuStrip As System.Windows.Forms.MenuStrip = ApplicationController.GetUISiteByName(Of System.Windows.Forms.MenuStrip)("MainAppMenuStrip")
        Dim aboutMenuItem = ApplicationController.GetUISiteByName(Of ToolStripMenuItem)("MainAppHelpMenu")
        If mainMenuStrip Is Nothing OrElse aboutMenuItem Is Nothing Then
            RegisterAboutScreenException()   'Unable to register the About Screen.
        Else
            Dim manager As MenuManager = New MenuManager(mainMenuStrip)
            Dim aboutItem As ToolStripMenuItem = manager.InsertDropdownMenuItem(aboutMenuItem, "HelpAboutMenuItem",
                                                                                    $"&About {My.Application.Info.ProductName}")
            AddHandler aboutItem.Click, AddressOf OnShowAbout
            ' The main form gives its tool bar's Help button no command; this one runs ShowAbout.
            ApplicationController.GetUISiteByName(Of ToolStrip)("MainToolbarStrip").Items("HelpToolStripButton").Tag = New ShowAboutCommand(Me, "ShowAbout")
        End If


    End Sub
    ''' <summary>
    ''' Logs that the About screen could not be registered; the application keeps running without
    ''' it.
    ''' </summary>
    Public Sub RegisterAboutScreenException()   'Unable to register the About Screen.
        Logger.Error($"Unable to register the About Screen. The About Screen will be unavailable.")
    End Sub

    Public Overrides Sub RegisterOptionsScreen()
        Dim optionsDialog As IOptionsForm = Nothing
        Try
            ' A composition failure is logged and leaves optionsDialog as Nothing, which skips the
            ' rest of the registration.
            optionsDialog = Composer.GetInstance(Of IOptionsForm)()
        Catch ex As Exception
            RegisterOptionsScreenException(ex)   'Unable to register the Options Screen. The following error was encountered
        End Try
        If optionsDialog IsNot Nothing Then
            Dim mainMenuStrip As System.Windows.Forms.MenuStrip = ApplicationController.GetUISiteByName(Of System.Windows.Forms.MenuStrip)("MainAppMenuStrip")
            Dim toolsMenu = ApplicationController.GetUISiteByName(Of ToolStripMenuItem)("MainAppToolsMenu")
            If mainMenuStrip Is Nothing OrElse toolsMenu Is Nothing Then
                RegisterOptionsScreenException()   'Unable to register the Options Screen.
            Else
                ' The dialog works on My.Settings itself, the same object that is saved on
                ' application exit.
                optionsDialog.AppSettings = My.Settings
                Dim manager As MenuManager = New MenuManager(mainMenuStrip)
                Dim optionsDialogItem As ToolStripMenuItem = manager.AddDropdownMenuItem(toolsMenu, "ToolsOptionsMenuItem",
                                                                                             $"&Options...")
                ' Stored under "MainOptionsDialog" because OnShowOptions retrieves the dialog by
                ' this exact name.
                ApplicationController.Add("MainOptionsDialog", optionsDialog)
                AddHandler optionsDialogItem.Click, AddressOf OnShowOptions
                optionsDialog.Panels.Add(New AppOptionsPanel(ApplicationController))
            End If
        End If
    End Sub
    ''' <summary>
    ''' With an exception, its details go to the log as well; without one, only the message is
    ''' logged.
    ''' </summary>
    Public Sub RegisterOptionsScreenException(Optional ex As Exception = Nothing)
        If ex Is Nothing Then
            Logger.Error($"Unable to register the Options Screen. The Options Screen will be unavailable.") 'Unable to register the Options Screen.
        Else
            Logger.Error($"Unable to register the Options Screen. The Options Screen will be unavailable. The following error was encountered", ex) 'Unable to register the Options Screen.
        End If
    End Sub
    Public Overrides Sub OnShowAbout(sender As Object, e As System.EventArgs)

        Using aboutDialog As New AboutBox()
        Dim applicationName As String
        ' When ProductName is empty, the assembly name is used with any text after its last dot
        ' stripped, so an assembly name "Sample.App" gives "Sample".
        If My.Application.Info.ProductName = "" Then
            applicationName = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        Else
            applicationName = My.Application.Info.ProductName
        End If
        With aboutDialog
            .Text = $"About {applicationName}"
            .ApplicationTitle = Application.ProductName
            .ApplicationDescription = My.Application.Info.Description
            .ApplicationVersion = My.Application.Info.Version
            .ApplicationCompanyName = Application.CompanyName
            .ApplicationCopyRight = My.Application.Info.Copyright
            ' ImageRuntimeVersion is the runtime version the entry assembly was built against,
            ' such as "v4.0.30319", not the installed framework.
            .ApplicationDotNetVersion = System.Reflection.Assembly.GetEntryAssembly().ImageRuntimeVersion()
            Dim modList As New List(Of Tuple(Of String, String))
            For Each moduleInfo In ModuleLibrary.Values
                Dim moduleVersion As String = moduleInfo.ID.Split(",")(1).Split("=")(1)
                modList.Add(New Tuple(Of String, String)(moduleInfo.Name, moduleVersion))
            Next
            .ModuleList = modList
            ' The dialog is modal, so the Using block disposes it only after the user closes it.
            .ShowDialog()
        End With
        End Using
    End Sub

    ''' <summary>
    ''' Gives callers without event arguments a parameterless route to the About dialog; the
    ''' ShowAboutCommand on the tool bar Help button refers to this method by name.
    ''' </summary>
    Public Sub ShowAbout()
        OnShowAbout(Me, EventArgs.Empty)
    End Sub

    Public Overrides Sub OnShowOptions(sender As Object, e As System.EventArgs)
        ' Both casts require the composed IOptionsForm to derive from OptionsFormBase and from
        ' Form, and RegisterOptionsScreen must already have stored it under this name.
        Dim optionsForm As IOptionsForm = ApplicationController.GetByName(Of IOptionsForm)("MainOptionsDialog")
        With DirectCast(optionsForm, OptionsFormBase)
            ' The same instance is reused on every opening, so these settings are reapplied each
            ' time; the dialog cannot shrink below 640 by 480.
            .MinimumSize = New Size(640, 480)
            .ShowOptionsPanelPath = True
        End With
        ' Shown modally with MainForm as owner, so it stays above the main window and blocks it
        ' until closed.
        DirectCast(optionsForm, Form).ShowDialog(MainForm)
    End Sub

#End Region

#Region "Disposable Support"
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Base disposal runs on every call; the handler removal below runs only on the first call
        ' with disposing True.
        MyBase.Dispose(disposing)
        If Not Me.disposedValue Then
            If disposing Then
                RemoveHandler Application.ApplicationExit, AddressOf Context_ApplicationExit
            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region

#Region "Events"
    Private Sub Context_ApplicationExit(sender As Object, e As EventArgs)
        ' Persists setting changes, including those made through the Options dialog, when the
        ' application shuts down.
        My.Settings.Save()
    End Sub 'Context_ApplicationExit
#End Region

End Class
