' Entry point for the Windows Forms shell. Main creates the application, which switches to the
' app-starting cursor. It hooks the initializing and initialized events to show and close a splash
' screen, then attaches a QuararaApplicationController and a main form built around it. Main then
' calls Initialize and Run, unhooks the events and saves settings. Setting AppController also
' links the controller back to this application.
Imports System.Environment
Imports System.Windows.Forms

Imports Quarara.UI.Core.Constants

Public Class QuararaShellApplication

  Inherits Quarara.UI.Core.ShellApplicationBase

  ''' <summary>
  ''' The constructor is private, so only Main creates instances. The current cursor is saved so the
  ''' initialized handler can restore it.
  ''' </summary>
  Private Sub New()
    MyBase.New()

    Me.ShellAppOrigCursor = Cursor.Current
    Cursor.Current = Cursors.AppStarting

  End Sub

  <STAThread()> _
  Public Shared Sub Main()

    Dim ThisApp As QuararaShellApplication = New QuararaShellApplication()

    ' Both calls come before any form is created, which SetCompatibleTextRenderingDefault
    ' requires.
    System.Windows.Forms.Application.EnableVisualStyles()
    System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)

    ' Attached before Initialize, so any Initializing or Initialized event raised during startup
    ' reaches the splash-screen handlers.
    AddHandler ThisApp.Initializing, AddressOf ThisApp.ApplicationInitializingHandler
    AddHandler ThisApp.Initialized, AddressOf ThisApp.ApplicationInitializedHandler

    ' The controller is assigned first because the form's constructor takes it.
    ThisApp.AppController = New QuararaApplicationController()
    ThisApp.ShellForm = New MainAppForm(ThisApp.AppController)

    ThisApp.Initialize()

    ThisApp.Run()

    RemoveHandler ThisApp.Initializing, AddressOf ThisApp.ApplicationInitializingHandler
    RemoveHandler ThisApp.Initialized, AddressOf ThisApp.ApplicationInitializedHandler

    ' Settings are still saved when Run has caught an exception.
    [Exit]()

  End Sub

  Private Shared Sub [Exit]()
    My.Settings.Save()
  End Sub

  Public Overrides Property AppController() As Quarara.UI.Core.IApplicationController
    Get
      Return MyBase.AppController
    End Get
    Protected Set(ByVal value As Quarara.UI.Core.IApplicationController)
      ' The base value is set first and then linked back with ShellApp, so assigning Nothing fails
      ' on the second line.
      MyBase.AppController = value
      MyBase.AppController.ShellApp = Me
    End Set
  End Property

  ''' <summary>
  ''' As the default property, indexing an instance by a key returns the My.Settings entry of that
  ''' name.
  ''' </summary>
  Default Public Overrides ReadOnly Property MyAppSetting(ByVal settingkey As String) As Object
    Get
      Return My.Settings(settingkey)
    End Get
  End Property


  Public Overrides Sub Run()
    Try
      MyBase.Run()

    Catch e As Exception

      ' The message joins the exception text, a newline and a fixed notice. The error is not
      ' rethrown, so Main continues.
      MessageBox.Show(String.Format("{0}{1}{2}", e.Message, NewLine, "Program cannot continue."), "Application Runtime Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

    End Try

  End Sub

  Private ShellAppOrigCursor As Cursor = Nothing
  Private ShellAppSplashScreen As SplashScreen


  Private Sub ApplicationInitializingHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    ' DirectCast requires ShellForm to be a Form. The title is set before the splash screen
    ' appears.
    DirectCast(Me.ShellForm, System.Windows.Forms.Form).Text = My.Application.Info.ProductName

    Me.ShowSplashScreen()

  End Sub

  Private Sub ApplicationInitializedHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    Me.CloseSplashScreen()

    Cursor.Current = ShellAppOrigCursor

  End Sub

  Private Sub ShowSplashScreen()

    ShellAppSplashScreen = New SplashScreen
    ShellAppSplashScreen.Show()
    ' DoEvents lets the splash screen paint before initialization continues on the same thread.
    System.Windows.Forms.Application.DoEvents()

  End Sub

  Private Sub CloseSplashScreen()

    ' The Nothing check makes a repeated close, or a close without a prior show, do nothing.
    If Not Me.ShellAppSplashScreen Is Nothing Then
      Me.ShellAppSplashScreen.Close()
      Me.ShellAppSplashScreen = Nothing
    End If


  End Sub

End Class
