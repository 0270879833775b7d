' A WinForms view for editing one tree that hands its logic to a TreeEditPresenter built in the
' constructor. Button clicks, principal changes and checking the tree-number edit box are
' forwarded to the presenter. The edited tree, the edited flag and the view's identity are read
' back from the presenter. Keystrokes in the tree-number box are filtered so that only digits and
' backspace get through.
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms

Partial Public Class TreeEditView
    Inherits ViewBase

    Private Const _PanelLabel As String = "Tree Edit Panel"
    ''' <summary>
    ''' Set in the constructor; the properties and handlers all forward to it and depend on it being
    ''' non-null.
    ''' </summary>
    Private _Presenter As TreeEditPresenter = Nothing

    Public Overrides ReadOnly Property ViewTitle As String
        Get
            Return _PanelLabel
        End Get
    End Property


    ''' <summary>
    ''' The view's identity comes from the presenter, not from the view itself.
    ''' </summary>
    Protected Overrides Function GetIdValue() As Object
        Return _Presenter.GetIdValue
    End Function

    Public ReadOnly Property EditedTree As Business.Valsavik.Inventory.ITree
        Get
            Return _Presenter.EditedTree
        End Get
    End Property

    Public ReadOnly Property Edited As Boolean
        Get
            Return _Presenter.Edited
        End Get
    End Property

    Sub New(ByVal controller As IModuleController, ByVal atree As ITree)
        MyBase.New()
        InitializeComponent()

        ' Built after InitializeComponent, so the controls already exist when the presenter
        ' receives this view.
        _Presenter = New TreeEditPresenter(controller, Me, atree)

    End Sub

    Private Sub TreeEditView_CurrentPrincipalChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CurrentPrincipalChanged
        _Presenter.OnCurrentPrincipalChanged(sender, e)
    End Sub

    Public Overrides Sub CloseView()
        ' Closing is signalled by raising the view-closed notification to listeners.
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        _Presenter.OnOKClicked(sender, e)
    End Sub

    Private Sub CancelEntryButton_Click(sender As Object, e As EventArgs) Handles CancelEntryButton.Click
        _Presenter.OnCancelEntryClicked(sender, e)
    End Sub

    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
        _Presenter.OnApplyClicked(sender, e)
    End Sub

    ''' <summary>
    ''' Set in KeyDown and read in KeyPress, which follows it for the same keystroke, to decide
    ''' whether the typed character is dropped.
    ''' </summary>
    Dim nonNumberEntered As Boolean = False

    Private Sub TreeNumberTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TreeNumberTextBox.KeyDown
        ' Reset on every key so an earlier rejection does not carry over. For example, pressing A
        ' falls outside D0–D9 and NumPad0–NumPad9 and is not Back, so the flag is set.
        nonNumberEntered = False
        ' Determine whether the keystroke is a number from the top of the keyboard.
        If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then
            ' Determine whether the keystroke is a number from the keypad.
            If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then
                ' Determine whether the keystroke is a backspace.
                If e.KeyCode <> Keys.Back Then
                    nonNumberEntered = True

                End If
            End If
        End If

        'disallow SHIFT+numbers for the top numbers
        If ModifierKeys = Keys.Shift Then
            nonNumberEntered = True
        End If
    End Sub

    Private Sub TreeNumberTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TreeNumberTextBox.KeyPress
        ' Marking the event handled stops the rejected character from reaching the text box.
        If nonNumberEntered = True Then
            e.Handled = True
        End If
    End Sub

    Private Sub TreeNumberTextBox_KeyUp(sender As Object, e As KeyEventArgs) Handles TreeNumberTextBox.KeyUp
    End Sub

    Private Sub MeasurementsPanel_Paint(sender As Object, e As PaintEventArgs) Handles MeasurementsPanel.Paint

    End Sub

    Private Sub TreeNumberEditCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeNumberEditCheckBox.CheckedChanged
        ' Only the change to checked is forwarded; unchecking does nothing here.
        If TreeNumberEditCheckBox.Checked = True Then

            _Presenter.OnTreeNumberEditCheckBoxChecked(sender, e)
        End If
    End Sub
End Class
