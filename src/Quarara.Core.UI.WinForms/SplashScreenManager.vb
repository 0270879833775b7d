''' <summary>
''' This class is a default Splash Screen Manager which will handle the way splash screens behave at runtime. It is 
''' defined as a utility object which helps the runtime application context decide on how to treat splash
''' screens. It is not a surface service like the status bar service. However, it is here that you should specify and/or modify 
''' how the splash screens are shown to your application audience
''' </summary>
Public Class SplashScreenManager
  Implements IDisposable
  Implements ISplashScreenManager

  ''' <summary>
  ''' In seconds. It sets both the tick interval and the default minimum.
  ''' </summary>
  Private Const DefaultDisplayTime As Integer = 1

  Private ManagedSplashScreen As Form = Nothing

  Private WithEvents SplashShowTimer As Timer
  Private MinimumSplashDisplaySeconds As Integer
  Private SplashDisplaySecondsCount As Integer

  Private CloseSplashRequested As Boolean

  ''' <summary>
  ''' This contructor will use the passed in splashScreen interfaced object as the implementation for a
  ''' splash screen to be used by the default splash screen manager.
  ''' </summary>
  ''' <param name="splashScreen"></param>
  Public Sub New(splashScreen As ISplashScreen)
    Me.New()
    If Not TypeOf splashScreen Is Form Then ThrowSplashScreenConstructorParamaterIsNotCastableToForm(splashScreen)
    ManagedSplashScreen = CType(splashScreen, Form)
  End Sub

  ''' <summary>
  ''' This is the default constructor. Since the logic is quite simple, you can either provide a form that implements ISplashScreen
  ''' or just declare the default contructor and assign a form to the splash screen property.
  ''' </summary>
  Public Sub New()
    ' Each Tick counts one second. For example, 1000 * 1 gives a 1000 ms interval.
    SplashShowTimer = New Timer With {.Interval = 1000 * DefaultDisplayTime}
    MinimumSplashDisplaySeconds = DefaultDisplayTime
  End Sub

  Private Sub ThrowSplashScreenConstructorParamaterIsNotCastableToForm(splashScreen As ISplashScreen)
    Throw New ArgumentException($"{splashScreen.GetType.Name} can not be cast as a System.Windows.Forms.Form implementing ISplashScreen.", NameOf(splashScreen))
  End Sub

  ''' <summary>
  ''' This is the minimum amount of time which should display the splash screen. 
  ''' </summary>
  Public WriteOnly Property MinimumSecondsSplashShown As Integer Implements ISplashScreenManager.MinimumSecondsSplashShown
    Set(value As Integer)

      ' Closing waits until the tick count reaches this value. With 3, a close requested at 1.5 s
      ' happens on the third tick, at about 3 s. With 0 or less, it happens on the first tick
      ' after the request.
      MinimumSplashDisplaySeconds = value

    End Set
  End Property

  ''' <summary>
  ''' This is the splash screen form to be used
  ''' </summary>
  Public Property SplashForm As ISplashScreen Implements ISplashScreenManager.SplashForm
    Get
      Return ManagedSplashScreen
    End Get
    Set(value As ISplashScreen)
      If Not TypeOf Value Is Form Then ThrowSplashScreenPropertyAssignmentIsNotCastableToForm(Value)
      ManagedSplashScreen = CType(Value, Form)
    End Set
  End Property
  Private Sub ThrowSplashScreenPropertyAssignmentIsNotCastableToForm(splashScreen As ISplashScreen)
    Throw New InvalidCastException($"{splashScreen.GetType.Name} can not be cast as a System.Windows.Forms.Form implementing ISplashScreen.")
  End Sub

  ''' <summary>
  ''' This flag determines if the splash screen has shown enough
  ''' </summary>
  ReadOnly Property SplashReadyToClose As Boolean Implements ISplashScreenManager.SplashReadyToClose
    Get
      Return SplashDisplaySecondsCount >= MinimumSplashDisplaySeconds
    End Get
  End Property

  ''' <summary>
  ''' This flag determines if the splash screen is currently shown in the application
  ''' </summary>
  ReadOnly Property SplashVisible As Boolean Implements ISplashScreenManager.SplashVisible
    Get
      If SplashForm Is Nothing Then Return False
      Return ManagedSplashScreen.Visible
    End Get
  End Property

  ''' <summary>
  ''' Show the splash screen
  ''' </summary>
  Public Sub ShowSplashScreen() Implements ISplashScreenManager.ShowSplashScreen
    If SplashForm Is Nothing Then ThrowSplashScreenIsEmptyException()

    ' Showing while already visible neither resets the count nor the close request.
    If Not SplashVisible Then
      SplashDisplaySecondsCount = 0
      CloseSplashRequested = False
      SplashShowTimer.Enabled = True
      ManagedSplashScreen.Show()
      ' Lets the form paint before the caller blocks the UI thread with startup work.
      Application.DoEvents()
    End If

  End Sub

  Private Sub ThrowSplashScreenIsEmptyException()
    Throw New NullReferenceException("SplashScreen has not been assigned an ISplashScreen instance.")
  End Sub

  ''' <summary>
  ''' Close the splash screen
  ''' </summary>
  Public Sub CloseSplashScreen() Implements ISplashScreenManager.CloseSplashScreen

    ' Only a request. The Tick handler closes the form once SplashReadyToClose is True.
    CloseSplashRequested = True

  End Sub

  Private Sub SplashShowTimer_Tick(sender As Object, e As EventArgs) Handles SplashShowTimer.Tick

    ' Counted before the null check, so time passes even with no form assigned.
    SplashDisplaySecondsCount += 1
    If SplashForm Is Nothing Then Exit Sub

    If CloseSplashRequested Then
      If SplashReadyToClose Then ManagedSplashScreen.Close()
    End If

  End Sub

#Region "IDisposable Support"
  Private disposedValue As Boolean ' To detect redundant calls

  ' IDisposable
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        If ManagedSplashScreen IsNot Nothing Then
          ManagedSplashScreen.Dispose()
          ManagedSplashScreen = Nothing
        End If
        If SplashShowTimer IsNot Nothing Then
          SplashShowTimer.Dispose()
          SplashShowTimer = Nothing
        End If
      End If
    End If
    ' Set even when disposing is False, so repeated calls do nothing.
    Me.disposedValue = True
  End Sub

  ' This code added by Visual Basic to correctly implement the disposable pattern.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Dispose(True)
  End Sub
#End Region

End Class
