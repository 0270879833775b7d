' Handles the enable action for the validations list. The view shows the disabled validations, and
' this presenter marks the selected ones as enabled in the shared validation collection, whose
' dirty flag it also exposes.
Option Explicit On
Option Strict On
Option Infer Off

Imports Quarara.Business.Valsavik
Imports Quarara.Core.UI
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Validation.Core

Public Class EnableValidationsPresenter
    Inherits Quarara.Core.UI.PresenterBase

    Private WithEvents _View As EnableValidationsView
    Private WithEvents _Collection As Quarara.Business.Validation.Valsavik.ICFIValidationCollection

    ''' <summary>
    ''' DirectCast throws InvalidCastException unless the module controller is a VALSAVIKController.
    ''' </summary>
    Private ReadOnly Property Controller() As VALSAVIKController
        Get
            Return DirectCast(ModuleController, VALSAVIKController)
        End Get
    End Property

    Public Overrides Function GetIdValue() As Object
        Return New System.Guid("{CFD8CB40-9300-4E79-B94D-1A0458301577}")
    End Function

    Friend ReadOnly Property IsDirty() As Boolean
        Get
            Return _Collection.isDirty
        End Get
    End Property

    Public Sub New(ByVal controller As IModuleController, ByVal view As EnableValidationsView, ByVal validCollection As ICFIValidationCollection)

        MyBase.New(controller)
        _View = view
        _Collection = validCollection

    End Sub
    Public Sub On_EnableButtonClicked()
        If Not _View.ValidationsListView.SelectedItems.Count.Equals(0) Then
            ' Each row's Tag holds the ICFIValidation stored by ValidationsListLoad, and its
            ' ConditionCollection must also be an IValidationCollection. Rows that were enabled
            ' stay in the list until it is reloaded.
            For Each validItem As ListViewItem In _View.ValidationsListView.SelectedItems
                DirectCast(validItem.Tag, ICFIValidation).Enabled = True
                DirectCast(DirectCast(validItem.Tag, ICFIValidation).ConditionCollection, IValidationCollection).ToEnable()
            Next
        End If
    End Sub

End Class
