' Provides the WinForms panel for editing a project's connection and passes every user action to a
' ConnectionEditPresenter built in the constructor. The presenter is the only place button clicks
' and file-name edits are handled, and it reaches the data source label, change button and file
' name box through the Friend accessors. OK and Cancel first set and close the hosting form when
' there is one, then notify the presenter.
Imports Quarara.Core.UI

Public Class ConnectionEditView
    Inherits Core.UI.WinForms.ViewBase

    Const _PanelLabel As String = "Connection Edit Panel"

    Public Overrides ReadOnly Property ViewTitle As String
        Get
            Return _PanelLabel
        End Get
    End Property

    ''' <summary>
    ''' Friend scope lets the presenter, in the same assembly, read and update these designer
    ''' controls without exposing them publicly.
    ''' </summary>
    Friend ReadOnly Property DataSourceLabel As Label
        Get
            Return DBDataSourceLabel
        End Get
    End Property

    Friend ReadOnly Property DataSourceChangeButton As Button
        Get
            Return DBDataSourceChangeButton
        End Get
    End Property

    Friend ReadOnly Property DatabaseFilePath As TextBox
        Get
            Return DBFileNameTextBox
        End Get
    End Property

    Protected Overrides Function GetIdValue() As Object
        ' The view's identity comes from the presenter, so it is only valid once the constructor
        ' has assigned _Presenter.
        Return _Presenter.GetIdValue
    End Function

    Dim _Presenter As ConnectionEditPresenter = Nothing

    Sub New(controller As IModuleController, aprojnavitem As ProjectNavigatorItem)
        MyBase.New()
        InitializeComponent()
        ' InitializeComponent runs first so the designer controls already exist when the view is
        ' handed to the presenter.
        _Presenter = New ConnectionEditPresenter(controller, Me, aprojnavitem)

        ' These three controls start disabled, and nothing in this class enables them again.
        DBDataSourceChangeButton.Enabled = False
        DBLogonGroupBox.Enabled = False
        DBAdvancedButton.Enabled = False

    End Sub

    Private Sub ConnectionEditView_CurrentPrincipalChanged(sender As Object, e As EventArgs) Handles Me.CurrentPrincipalChanged
        _Presenter.OnCurrentPrincipalChanged(sender, e)
    End Sub

    Public Overrides Sub CloseView()
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        ' When the view is not hosted in a form, only the presenter notification runs.
        If ParentForm IsNot Nothing Then
            ParentForm.DialogResult = DialogResult.OK
            ParentForm.Close()
        End If
        ' The presenter is notified after the parent form has already been closed.
        _Presenter.OnOKButtonClicked()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        If ParentForm IsNot Nothing Then
            ParentForm.DialogResult = DialogResult.Cancel
            ParentForm.Close()
        End If
        _Presenter.OnCancelButtonClicked()
    End Sub

    Private Sub DBFileBrowseButton_Click(sender As Object, e As EventArgs) Handles DBFileBrowseButton.Click
        _Presenter.OnBrowseButtonClicked()
    End Sub

    Private Sub TestConnectionButton_Click(sender As Object, e As EventArgs) Handles TestConnectionButton.Click
        _Presenter.OnTestConnectionButtonClicked()
    End Sub

    Private Sub DBFileNameTextBox_Leave(sender As Object, e As EventArgs) Handles DBFileNameTextBox.Leave
        ' The presenter hears about file name edits only when focus leaves the box, not on each
        ' keystroke.
        _Presenter.OnDBFileNameTextBoxChanged()
    End Sub

End Class
