''' <summary>
''' Tracks which of the OK, Cancel or Apply buttons was clicked last and reports it through a single
''' ButtonClick event. Each click handler clears the other two flags, sets its own and updates
''' ButtonPressed before raising the event, so a listener can read either form of the state.
''' </summary>
Public Class OkCancelApplyButtonPanel

    Public Enum PressedButton
        Cancel
        Apply
        OK
    End Enum

    Public Event ButtonClick(sender As Object, e As EventArgs)

    Public ReadOnly Property OKPressed As Boolean
        Get
            Return _OKPressed
        End Get
    End Property

    Public ReadOnly Property CancelPressed As Boolean
        Get
            Return _CancelPressed
        End Get
    End Property

    Public ReadOnly Property ApplyPressed As Boolean
        Get
            Return _ApplyPressed
        End Get
    End Property

    Public ReadOnly Property ButtonPressed As PressedButton
        Get
            Return _ButtonPressed
        End Get
    End Property

    Private _OKPressed As Boolean = False
    Private _CancelPressed As Boolean = False
    Private _ApplyPressed As Boolean = False
    ''' <summary>
    ''' Before any click, ButtonPressed reads Cancel while all three Boolean flags are False.
    ''' </summary>
    Private _ButtonPressed As PressedButton = PressedButton.Cancel

    ''' <summary>
    ''' Cancel is left untouched, so it keeps whatever enabled state it already had.
    ''' </summary>
    Public Sub EnableOKApplyButtons(ByVal enable As Boolean)
        OKButton.Enabled = enable
        ApplyButton.Enabled = enable
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        _OKPressed = True
        _CancelPressed = False
        _ApplyPressed = False
        _ButtonPressed = PressedButton.OK
        ' Raised after the state changes, with the panel as sender rather than the button, so
        ' listeners read ButtonPressed to tell which one was clicked.
        RaiseEvent ButtonClick(Me, New EventArgs)
    End Sub

    Private Sub CancelEntryButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelEntryButton.Click
        _OKPressed = False
        _CancelPressed = True
        _ApplyPressed = False
        _ButtonPressed = PressedButton.Cancel
        RaiseEvent ButtonClick(Me, New EventArgs)
    End Sub

    Private Sub ApplyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        _OKPressed = False
        _CancelPressed = False
        _ApplyPressed = True
        _ButtonPressed = PressedButton.Apply
        RaiseEvent ButtonClick(Me, New EventArgs)
    End Sub

End Class
