''' <summary>
''' This class holds all applicationwide functionality, such as encapsulating custom Aspect Oriented-like
''' behaviors, providing accessors to be used by whole layers or objects with whole application knowledge. Better said,
''' while the Application Controller is the low level class that lets other classes get an instance of particular services,
''' the Application Context is its Facade, exposing much of it's functionality but adding many place holders and hook
''' methods to inject cross-cut concerns and many other services.
''' </summary>
Partial Public Class WinFormsApplicationContext

  Inherits System.Windows.Forms.ApplicationContext
  Implements IApplicationContext

  ''' <summary>
  ''' Calling Me.New first raises Starting before this manager is stored. The splash is then shown
  ''' at once, so a default SplashScreenManager must already have a SplashForm, or this constructor
  ''' throws. The later ShowSplashScreen call in Initialize does nothing while that splash is still
  ''' visible.
  ''' </summary>
  Public Sub New(splashScreenManager As ISplashScreenManager)

    Me.New()
    ContextSplashScreenManager = splashScreenManager

    ShowSplashScreen()

  End Sub

  ''' <summary>
  ''' Me.New raises Starting before the form is checked. The form goes straight into
  ''' MyBase.MainForm, which skips the overridable MainForm property.
  ''' </summary>
  Public Sub New(mainForm As IMainForm)

    Me.New()
    If Not TypeOf mainForm Is Form Then ThrowMainFormConstructorParamaterIsNotCastableToForm(mainForm)
    MyBase.MainForm = CType(mainForm, Form)

  End Sub

  Private Sub ThrowMainFormConstructorParamaterIsNotCastableToForm(mainForm As IMainForm)
    Throw New ArgumentException($"{mainForm.GetType.Name} can not be cast as a System.Windows.Forms.Form.", NameOf(mainForm))
  End Sub

  ''' <summary>
  ''' Starting is raised while the object is still being built, so handlers attached with AddHandler
  ''' after creation never receive it. A derived class can react by overriding OnStarting instead.
  ''' </summary>
  Public Sub New()

    MyBase.New()

    OnStarting()

  End Sub

  ''' <summary>
  ''' This is created on first read of ApplicationController and is never disposed here.
  ''' </summary>
  Private ContextApplicationController As IApplicationController = Nothing

  ''' <summary>
  ''' This becomes True only in OnInitialized, after Initialized has been raised, so Initialized
  ''' handlers still see IsInitialized as False.
  ''' </summary>
  Private ContextApplicationIsInitialized As Boolean = False

  Private ContextApplicationComposer As Quarara.Core.UI.IApplicationComposer = Nothing

  ''' <summary>
  ''' CloseSplashScreen reads this field directly rather than the property, so it relies on an
  ''' earlier show or assignment having set it.
  ''' </summary>
  Private ContextSplashScreenManager As Quarara.Core.UI.ISplashScreenManager = Nothing

  ''' <summary>
  ''' Setting Nothing makes the next read build a fresh WinFormsApplicationController around this
  ''' context. With this getter the null check in Initialize cannot throw; it can only throw if a
  ''' derived class overrides the getter.
  ''' </summary>
  Public Overridable Property ApplicationController As IApplicationController Implements IApplicationContext.ApplicationController
    Get

      If ContextApplicationController Is Nothing Then
        ContextApplicationController = New WinFormsApplicationController(Me)
      End If

      Return ContextApplicationController

    End Get
    Set(value As IApplicationController)
      ContextApplicationController = value
    End Set
  End Property

  Public Event Starting As EventHandler Implements IApplicationContext.Starting

  Public Event Initialized As EventHandler Implements IApplicationContext.Initialized

  Public Event Initializing As EventHandler Implements IApplicationContext.Initializing

  ''' <summary>
  ''' This is built lazily the same way, and a default ApplicationComposer replaces Nothing on the
  ''' next read.
  ''' </summary>
  Public Overridable Property Composer As IApplicationComposer Implements IApplicationContext.Composer
    Get

      If ContextApplicationComposer Is Nothing Then
        ContextApplicationComposer = New ApplicationComposer()
      End If

      Return ContextApplicationComposer

    End Get
    Set(value As IApplicationComposer)
      ContextApplicationComposer = value
    End Set
  End Property

  Public Overridable ReadOnly Property IsInitialized As Boolean Implements IApplicationContext.IsInitialized
    Get
      Return ContextApplicationIsInitialized
    End Get
  End Property

  ''' <summary>
  ''' Each read asks the composer's container again. The Lazy wrappers delay creating each
  ''' initializer until its Value is read.
  ''' </summary>
  Public ReadOnly Property ModuleInitializers As IEnumerable(Of Lazy(Of IModuleInitializer)) Implements IApplicationContext.ModuleInitializers
    Get
      Return Composer.Container.GetExports(Of IModuleInitializer)
    End Get
  End Property

  ''' <summary>
  ''' Each read calls Composer.BuildPluginLibrary; nothing is cached here.
  ''' </summary>
  Public ReadOnly Property ModuleLibrary As SortedDictionary(Of String, ApplicationModuleInfo) Implements IApplicationContext.ModuleLibrary
    Get

      Return Composer.BuildPluginLibrary()

    End Get
  End Property

  ''' <inheritdocs/>
  Public Overridable Sub Initialize() Implements IApplicationContext.Initialize

    ShowSplashScreen()

    OnInitializing()

    If ApplicationController Is Nothing Then ThrowApplicationControllerIsEmptyException()

    ValidateSupportingApplicationFolders()

    RegisterApplicationExtensionModules()

    ' This hook runs before MainForm is read, so a derived class can assign the form here and skip
    ' composition.
    SetUpMainForm()

    ' Reading MainForm composes a form when none is set, so this throws only if neither the hook
    ' nor the composer supplies one.
    If MainForm Is Nothing Then ThrowMainFormIsEmptyException()

    ' The form receives the controller before the controller runs its own Initialize.
    MainForm.Initialize(ApplicationController)

    ApplicationController.Initialize()

    RegisterAboutScreen()

    RegisterOptionsScreen()

    OnInitialized()

    ' This blocks until the splash is gone, so Initialize returns only after the splash has
    ' closed.
    CloseSplashScreen()

  End Sub

  Private Sub ThrowApplicationControllerIsEmptyException()
    Throw New NullReferenceException("ApplicationController property has not been assigned an IApplicationController instance.")
  End Sub

  Private Sub ThrowMainFormIsEmptyException()
    Throw New NullReferenceException("MainForm property has not been assigned an instance of an IMainForm.")
  End Sub

  ''' <summary>
  ''' This uses the SplashScreenManager property, so a default manager is created when none was
  ''' passed to the constructor or assigned; that manager still needs a SplashForm, or showing
  ''' throws.
  ''' </summary>
  Public Overridable Sub ShowSplashScreen() Implements IApplicationContext.ShowSplashScreen

    SplashScreenManager.ShowSplashScreen()

  End Sub

  ''' <summary>
  ''' When this is empty or Nothing, no folder is created for it and no directory catalog is
  ''' registered for it.
  ''' </summary>
  Public Overridable Property ModulePathSettingKeyName As String Implements IApplicationContext.ModulePathSettingKeyName

  Public Overridable Property PlugInPathSettingKeyName As String Implements IApplicationContext.PlugInPathSettingKeyName

  Public Overridable Sub ValidateSupportingApplicationFolders() Implements IApplicationContext.ValidateSupportingApplicationFolders

    ' When a key is set, its setting value is the folder path, and the folder is created if it is
    ' missing.
    If Not String.IsNullOrEmpty(ModulePathSettingKeyName) AndAlso Not IO.Directory.Exists(GetApplicationSetting(Of String)(ModulePathSettingKeyName)) Then
      IO.Directory.CreateDirectory(GetApplicationSetting(Of String)(ModulePathSettingKeyName))
    End If
    If Not String.IsNullOrEmpty(PlugInPathSettingKeyName) AndAlso Not IO.Directory.Exists(GetApplicationSetting(Of String)(PlugInPathSettingKeyName)) Then
      IO.Directory.CreateDirectory(GetApplicationSetting(Of String)(PlugInPathSettingKeyName))
    End If

  End Sub

  ''' <summary>
  ''' ApplicationCatalog covers the assemblies in the application's own folder. Each configured
  ''' folder then adds its *.dll files.
  ''' </summary>
  Public Overridable Sub RegisterApplicationExtensionModules() Implements IApplicationContext.RegisterApplicationExtensionModules

    If Composer IsNot Nothing Then
      Composer.Register(
        New System.ComponentModel.Composition.Hosting.ApplicationCatalog
        )

      If Not String.IsNullOrEmpty(ModulePathSettingKeyName) Then Composer.Register(
        New System.ComponentModel.Composition.Hosting.DirectoryCatalog(GetApplicationSetting(Of String)(ModulePathSettingKeyName), "*.dll")
        )

      If Not String.IsNullOrEmpty(PlugInPathSettingKeyName) Then Composer.Register(
        New System.ComponentModel.Composition.Hosting.DirectoryCatalog(GetApplicationSetting(Of String)(PlugInPathSettingKeyName), "*.dll")
        )
    End If
  End Sub

  Public Overridable Property MainForm As IMainForm Implements IApplicationContext.MainForm
    Get

      If MyBase.MainForm Is Nothing Then AssignComposedInstanceOfMainForm()

      Return MyBase.MainForm


    End Get
    Set(value As IMainForm)
      If value IsNot Nothing AndAlso Not (TypeOf value Is Form) Then ThrowMainFormPropertySetValueIsNotCastableToForm(value)
      ' Setting the base MainForm is what makes Application.Run(Me) end the message loop once this
      ' form closes. Nothing is accepted and clears it.
      MyBase.MainForm = CType(value, Form)
    End Set
  End Property

  Private Sub AssignComposedInstanceOfMainForm()
    ' Assigning through Me.MainForm puts the composed instance through the same Form check as any
    ' other assignment.
    Me.MainForm = Composer.GetInstance(Of IMainForm)(Nothing)
  End Sub

  Private Sub ThrowMainFormPropertySetValueIsNotCastableToForm(mainForm As IMainForm)
    Throw New InvalidCastException($"{mainForm.GetType.Name} can not be cast as a System.Windows.Forms.Form.")
  End Sub

  Public Overridable Sub SetUpMainForm() Implements IApplicationContext.SetUpMainForm
  End Sub

  ''' <summary>
  ''' Reading this creates a default SplashScreenManager without a SplashForm when none was given.
  ''' </summary>
  Public Overridable Property SplashScreenManager As ISplashScreenManager Implements IApplicationContext.SplashScreenManager
    Get

      If ContextSplashScreenManager Is Nothing Then
        ContextSplashScreenManager = New SplashScreenManager
      End If

      Return ContextSplashScreenManager

    End Get
    Set(value As ISplashScreenManager)
      ContextSplashScreenManager = value
    End Set
  End Property

  Public Overridable Sub RegisterAboutScreen() Implements IApplicationContext.RegisterAboutScreen
  End Sub

  Public Overridable Sub RegisterOptionsScreen() Implements IApplicationContext.RegisterOptionsScreen
  End Sub

  Public Overridable Sub OnShowAbout(sender As Object, e As EventArgs) Implements IApplicationContext.OnShowAbout
  End Sub

  Public Overridable Sub OnShowOptions(sender As Object, e As EventArgs) Implements IApplicationContext.OnShowOptions
  End Sub

  ''' <summary>
  ''' DoEvents keeps the default manager's timer ticking; it closes the form only once the close is
  ''' requested and enough seconds have passed. Seconds count from the show, not from this call. For
  ''' example, with a 3-second minimum and 1 second already shown, the form closes on the third
  ''' tick, about 2 seconds after this call.
  ''' </summary>
  Public Overridable Sub CloseSplashScreen() Implements IApplicationContext.CloseSplashScreen

    With ContextSplashScreenManager
      .CloseSplashScreen()
      Do While .SplashVisible
        System.Windows.Forms.Application.DoEvents()
      Loop
    End With

  End Sub

  ''' <summary>
  ''' MainForm may be composed here on first read. Run does not call Initialize, and it blocks until
  ''' the application context exits its thread.
  ''' </summary>
  Public Overridable Sub Run() Implements IApplicationContext.Run
    If MainForm Is Nothing Then ThrowMainFormIsEmptyException()
    System.Windows.Forms.Application.Run(Me)
  End Sub

  Public Overridable Sub OnStarting()

    RaiseEvent Starting(Me, New EventArgs)

  End Sub

  ''' <summary>
  ''' The flag is set after the event, so Initialized handlers still see IsInitialized as False.
  ''' </summary>
  Public Overridable Sub OnInitialized()

    RaiseEvent Initialized(Me, New EventArgs)

    ContextApplicationIsInitialized = True

  End Sub

  Public Overridable Sub OnInitializing()

    RaiseEvent Initializing(Me, New EventArgs)

  End Sub

End Class
