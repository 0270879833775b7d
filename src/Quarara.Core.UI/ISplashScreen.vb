''' <summary>
''' The texts a splash form shows; the splash screen manager shows and closes it.
''' </summary>
Public Interface ISplashScreen
    Property ApplicationTitle As String
    Property ApplicationSubtitle As String
    Property ApplicationDescription As String
    Property ApplicationVersion As Version
    Property ApplicationCopyRight As String
End Interface
