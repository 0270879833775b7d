Imports Quarara.Core.UI

''' <summary>
''' Splash form that copies the values callers put in its ISplashScreen properties into its labels
''' when it loads.
''' </summary>
Public NotInheritable Class SplashScreen
    Implements ISplashScreen

    Public Property ApplicationTitle As String Implements ISplashScreen.ApplicationTitle

    Public Property ApplicationSubtitle As String Implements ISplashScreen.ApplicationSubtitle

    Public Property ApplicationDescription As String Implements ISplashScreen.ApplicationDescription

    ''' <summary>
    ''' Its four parts fill the version label's text.
    ''' </summary>
    Public Property ApplicationVersion As Version Implements ISplashScreen.ApplicationVersion

    Public Property ApplicationCopyRight As String Implements ISplashScreen.ApplicationCopyRight

    Private Sub VALSAVIKSplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' All properties must be set before the form loads; the title always shows in capitals.
        ApplicationTitleLabel.Text = ApplicationTitle.ToUpper
        AppSubtitleLabel.Text = ApplicationSubtitle
        VersionLabel.Text = String.Format(VersionLabel.Text, ApplicationVersion.Major, ApplicationVersion.Minor, ApplicationVersion.Build, ApplicationVersion.Revision)
        CopyrightLabel.Text = ApplicationCopyRight
    End Sub
End Class
