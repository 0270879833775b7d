Imports Quarara.UI.Core

''' <summary>
''' Display Dialog for creating or editing database connection strings.
''' </summary>
''' <remarks></remarks>
Partial Public Class ConnectionEditView
    Inherits ViewBase

#Region "Variables"
    ''' <summary>
    ''' Panel title
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _PanelLabel As String = "Connection Edit Panel"

    ''' <summary>
    ''' Presenter attached to this view.
    ''' </summary>
    ''' <remarks></remarks>
    Private _Presenter As ConnectionEditPresenter = Nothing
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns the view's title.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property ViewTitle() As String
        Get
            ' This is only the panel title; GetIdValue returns the presenter's ID.
            Return _PanelLabel
        End Get
    End Property

    ''' <summary>
    ''' returns the Database Source label
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property DataSourceLabel() As Label
        Get
            ' Friend so the presenter in this assembly can read and set the control.
            Return DBDataSourceLabel
        End Get
    End Property

    ''' <summary>
    ''' returns the Database Source Change button
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property DataSourceChangeButton() As Button
        Get
            Return DBDataSourceChangeButton
        End Get
    End Property

    ''' <summary>
    ''' returns the DB File Name Textbox
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property DatabaseFilePath() As TextBox
        Get
            Return DBFileNameTextBox
        End Get
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Get the Project Navigator Item's ID.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetIdValue() As Object
        ' _Presenter is assigned only after the presenter constructor returns, so a call made
        ' during that constructor finds Nothing.
        Return Me._Presenter.GetIdValue
    End Function

#Region "Constructor"

    ''' <summary>
    ''' InitializeComponent runs before the presenter is created because the presenter is given this
    ''' view and may use its controls.
    ''' </summary>
    Public Sub New(ByVal controller As IModuleController, ByVal aprojnavitem As ProjectNavigatorItem)

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me._Presenter = New ConnectionEditPresenter(controller, Me, aprojnavitem)

        '' FOR NOW - disable options until enabled
        Me.DBDataSourceChangeButton.Enabled = False
        ' Disabling the group box also disables the user name, password and save-password controls
        ' inside it.
        Me.DBLogonGroupBox.Enabled = False
        ' These three stay disabled whatever the presenter does in its constructor, since they are
        ' set after it.
        Me.DBAdvancedButton.Enabled = False

    End Sub

    ''' <summary>
    ''' Event handler for a change of the current principal.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ConnectionEditView_CurrentPrincipalChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CurrentPrincipalChanged
        ' Principal changes are passed straight to the presenter.
        Me._Presenter.OnCurrentPrincipalChanged(sender, e)
    End Sub
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Close the view instance
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CloseView()
        ' This only raises ViewClosed; it does not close the parent form.
        MyBase.OnViewClosed(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Event handler for OK button clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        '' Close the form
        If (Me.ParentForm IsNot Nothing) Then
            ' DialogResult is set before Close so a caller of ShowDialog reads OK.
            Me.ParentForm.DialogResult = Windows.Forms.DialogResult.OK
            Me.ParentForm.Close()
        End If

        ' The presenter is called after the close request, and also when the view has no parent
        ' form.
        Me._Presenter.OnOKButtonClicked()
    End Sub

    ''' <summary>
    ''' Event handler for cancel button click.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        '' Close the form
        If (Me.ParentForm IsNot Nothing) Then
            ' DialogResult is set before Close so a caller of ShowDialog reads Cancel.
            Me.ParentForm.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.ParentForm.Close()
        End If

        ' The presenter is told of the cancel even when there is no parent form to close.
        Me._Presenter.OnCancelButtonClicked()
    End Sub

    ''' <summary>
    ''' Event handler for Browse button click.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DBFileBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DBFileBrowseButton.Click
        Me._Presenter.OnBrowseButtonClicked()
    End Sub

    ''' <summary>
    ''' Event handler for Test Connection button click.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TestConnectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestConnectionButton.Click
        Me._Presenter.OnTestConnectionButtonClicked()
    End Sub

    ''' <summary>
    ''' Event handler for the File Name Textbox view change.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DBFileNameTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DBFileNameTextBox.Leave
        ' This is raised on Leave, not on every keystroke, so the presenter sees the path once,
        ' when focus moves away.
        Me._Presenter.OnDBFileNameTextBoxChanged()
    End Sub
#End Region

#End Region

End Class
