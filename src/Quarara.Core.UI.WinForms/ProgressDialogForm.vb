''' <summary>
''' Dialog with two progress bars that both start at zero and a cancel button whose click only sets
''' the read-only Canceled flag; the form never closes itself or clears that flag.
''' </summary>
Public Class ProgressDialogForm
    Dim _Canceled As Boolean = False
    Public ReadOnly Property Canceled As Boolean
        Get
            Return _Canceled
        End Get
    End Property
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        StartPosition = FormStartPosition.CenterParent

        PrimaryProgressBar.Minimum = 0
        PrimaryProgressBar.Value = 0
        PrimaryProgressBar.Minimum = 0
        SecondaryProgressBar.Minimum = 0
        SecondaryProgressBar.Value = 0
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub CancelProcessButton_Click(sender As Object, e As EventArgs) Handles CancelProcessButton.Click
        ' Once set, this stays true for the life of the form.
        _Canceled = True
    End Sub
End Class
