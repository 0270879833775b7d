' Starts the program: it sets up WinForms rendering and logging and builds a splash screen from
' the assembly's product information. It then creates the application context, wires in the
' composer, the controller and the setting key names, and runs the context until the application
' ends. Any exception that escapes start-up or the run is logged as fatal and shown in a message
' box, after which Main returns without writing the exit log entry.
Imports System.ComponentModel.Composition
Imports log4net
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms

Public Class QuararaBootStrapper
    ''' <summary>
    ''' WinForms requires a single-threaded apartment on the UI thread, for example for the
    ''' clipboard and common dialogs.
    ''' </summary>
    <STAThread>
    Public Shared Sub Main()
        ' Both calls must come before the first window is created.
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Dim Logger As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
        Logger.Info($"{My.Application.Info.Title} Starting")
        Try
            Dim splashManager As SplashScreenManager = New SplashScreenManager()
            splashManager.SplashForm = NewSplashScreen()
            ' Keeps the splash visible for at least three seconds, even if start-up finishes
            ' sooner.
            splashManager.MinimumSecondsSplashShown = 3
            Using AppContext As QuararaApplicationContext = New QuararaApplicationContext(splashManager)
                ' The composer, the controller and the key names are all assigned before
                ' Initialize and Run.
                AppContext.Composer = New ApplicationComposer()
                ' The controller receives the context it belongs to, and the context keeps the
                ' controller, so each can reach the other.
                AppContext.ApplicationController = New QuararaApplicationController(AppContext)
                ' These are names of settings, not paths themselves.
                AppContext.ModulePathSettingKeyName = "ModulePath"
                AppContext.PlugInPathSettingKeyName = "PlugInPath"
                With AppContext
                    .Initialize()
                    .Run()
                End With
            End Using 'context
        Catch ex As Exception
            ProcessApplicationException(My.Application.Info.Title, ex)
            ' Returning here skips the exit log entry below.
            Return
        End Try
        Logger.Info($"{My.Application.Info.Title} Exiting")
    End Sub


    Private Shared Function NewSplashScreen() As SplashScreen
        Dim splash As New SplashScreen()
        ' Falls back to the assembly name without extension when ProductName is empty, as
        ' OnShowAbout does.
        If Not String.IsNullOrEmpty(My.Application.Info.ProductName) Then
            splash.ApplicationTitle = My.Application.Info.ProductName
        Else
            splash.ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        splash.ApplicationSubtitle = My.Application.Info.Description
        splash.ApplicationVersion = My.Application.Info.Version
        splash.ApplicationCopyRight = My.Application.Info.Copyright
        Return splash
    End Function
    Private Shared Sub ProcessApplicationException(title As String, ex As Exception)
        Dim Logger As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
        Logger.Fatal($"{title} Exiting with exception", ex)
        MessageBox.Show($"{ex.Message}{Environment.NewLine}Program cannot continue.",
                        $"{title} Fatal Application Error",
                        MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Sub

End Class
