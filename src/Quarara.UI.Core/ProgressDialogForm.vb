Public Class ProgressDialogForm
  ''' <summary>
  ''' Never reset once set, so a reused form keeps reporting Canceled.
  ''' </summary>
  Private _Canceled As Boolean = False

  'Class constructor
  Public Sub New()

    ' This call is required by the Windows Form Designer.
    Me.InitializeComponent()


    ' Add any initialization after the InitializeComponent() call.
    Me.StartPosition = FormStartPosition.CenterParent

    'Initialize the property bars and labels
    Me.PrimaryProgressBar.Minimum = 0
    Me.PrimaryProgressBar.Value = 0
    Me.PrimaryProgressBar.Minimum = 0
    Me.SecondaryProgressBar.Minimum = 0
    Me.SecondaryProgressBar.Value = 0
  End Sub

  ''' <summary>
  '''   Indicates if the Cancel button was clicked in the ProgressForm
  ''' </summary>
  ''' <value>True if Cancel button was clicked.</value>
  Public ReadOnly Property Canceled() As Boolean
    Get
      Return _Canceled
    End Get
  End Property

  'A handler for the cancel button to set the property to True and return a dialog result of Cancel.
  Private Sub CancelProcessButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelProcessButton.Click
    ' The designer gives this button DialogResult Cancel, so a form shown with ShowDialog also
    ' closes on this click; the flag stays readable afterwards.
    _Canceled = True
  End Sub
End Class
