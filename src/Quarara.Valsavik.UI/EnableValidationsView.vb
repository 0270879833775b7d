' Shows the disabled validations of a collection, one row each, and lets the user enable the
' selected rows. The constructor creates the presenter with the same collection and then fills the
' list. The Enable button's click goes to the presenter, which changes the validations held in the
' row tags.
Option Explicit On
Option Strict On
Option Infer Off

Imports Quarara.Core.UI
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik

Public Class EnableValidationsView
    Inherits Quarara.Core.UI.WinForms.ViewBase

    Private Const _PanelLael As String = "Enable Validation"

    Private _Presenter As EnableValidationsPresenter

    Public Overrides ReadOnly Property ViewTitle() As String
        Get
            Return _Presenter.ToString()
        End Get
    End Property
    Protected Overrides Function GetIdValue() As Object
        Return _Presenter.GetIdValue()
    End Function
    ''' <summary>
    ''' Returns the same ListView that the presenter reads as ValidationsListView.
    ''' </summary>
    Public ReadOnly Property RunSpecificationList() As ListView
        Get
            Return ValidationsListView
        End Get
    End Property

    Public Sub New(ByVal controller As IModuleController, ByVal validCollection As Quarara.Business.Validation.Valsavik.ICFIValidationCollection)
        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        _Presenter = New EnableValidationsPresenter(controller, Me, validCollection)
        Call ValidationsListLoad(validCollection)

    End Sub
    ''' <summary>
    ''' Clears first, so calling it again rebuilds the list instead of appending duplicate rows.
    ''' </summary>
    Friend Sub ValidationsListLoad(ByVal validCollection As ICFIValidationCollection)

        ValidationsListView.Items.Clear()

        For Each validItem As ICFIValidation In validCollection
            ' InActive-category validations are never listed, even when disabled.
            If Not validItem.Enabled AndAlso Not validItem.Category.Equals(SubjectType.InActive) Then

                ' The columns are the category's enum name, then the column name, description and
                ' custom message. The validation object goes in Tag so the presenter can change it
                ' directly.
                Dim validListItem As New ListViewItem(System.Enum.GetName(validItem.Category.GetType(), validItem.Category))
                validListItem.SubItems.Add(validItem.ColumnName)
                validListItem.SubItems.Add(validItem.ValidationDescription)
                validListItem.SubItems.Add(validItem.CustomValidationMessage)
                validListItem.Tag = validItem
                ValidationsListView.Items.Add(validListItem)
            End If
        Next

    End Sub
    Friend Sub EnableButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnableButton.Click
        _Presenter.On_EnableButtonClicked()
    End Sub
    Public Overrides Sub CloseView()
        OnViewClosed(Me, EventArgs.Empty)
    End Sub
End Class
