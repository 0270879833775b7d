Imports System.Windows.Forms

Public NotInheritable Class SplashScreen

    Private Const TickInterval As Integer = 1000
    Const minimumDisplayTime As Integer = 3
    Private _LoadTime As Date = Now()
    Private _TickCount As Integer
    Private _CloseRequested As Boolean

    ReadOnly Property LoadTime() As Date
        Get
            Return _LoadTime
        End Get
    End Property

    Private Sub SplashScreen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is refused until three ticks, about three seconds, have passed. The request is
        ' remembered so the timer can close the form later.
        If _TickCount < minimumDisplayTime Then
            e.Cancel = True
            _CloseRequested = True
        Else
            e.Cancel = False
        End If
    End Sub


    Private Sub VALSAVIKSplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set up the dialog text at runtime according to the application's assembly information.  

        'Application title
        If My.Application.Info.ProductName <> "" Then
            ApplicationTitleLabel.Text = My.Application.Info.ProductName
        Else
            'If the application title is missing, use the application name, without the extension
            ApplicationTitleLabel.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        'Format the version information using the text set into the VersionLabel at design time as the format string.
        AppSubtitleLabel.Text = String.Empty
        VersionLabel.Text = System.String.Format(VersionLabel.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)

        CopyrightLabel.Text = My.Application.Info.Copyright

        CloseTimer.Interval = TickInterval
        CloseTimer.Enabled = True
        CloseTimer.Start()


    End Sub

    Private Sub CloseTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseTimer.Tick
        ' A close asked for at 1.5 s is retried on each tick and succeeds on the third.
        _TickCount += 1
        If _CloseRequested Then
            Me.Close()
        End If
    End Sub
End Class
