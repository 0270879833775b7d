''' <summary>
''' Shows and closes a splash form, with a minimum display time and readiness and visibility flags.
''' </summary>
Public Interface ISplashScreenManager
    Shadows WriteOnly Property MinimumSecondsSplashShown As Integer
    Shadows ReadOnly Property SplashReadyToClose As Boolean
    Shadows ReadOnly Property SplashVisible As Boolean
    Property SplashForm As ISplashScreen

    Sub CloseSplashScreen()
    Sub ShowSplashScreen()

End Interface
