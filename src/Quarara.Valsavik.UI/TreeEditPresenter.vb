' Coordinates a tree edit panel by binding an ITree business object to the view's binding source
' and embedding a measurement record view for the same tree. Tree data changes toggle the OK and
' Apply buttons and the tree number box, and TreeNumber property changes refresh that box's error
' indicator. The view forwards its handlers here: OK saves then closes, Apply saves and stays
' open, Cancel closes. Every close offers to save if the tree is still dirty. The _Edited flag,
' exposed to callers, records whether the tree was changed or saved.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI

Public Class TreeEditPresenter
    Inherits PresenterBase

    Private WithEvents _View As TreeEditView = Nothing
    Private WithEvents _Tree As ITree = Nothing
    Private _BusObjectService As IValsavikBusinessFacade = Nothing
    ''' <summary>
    ''' True only while the constructor binds the tree and builds the measurement section.
    ''' </summary>
    Private _ViewIsLoading As Boolean = False
    ''' <summary>
    ''' Follows IsDirty on each data change, is cleared by Cancel and is set when the close prompt
    ''' saves.
    ''' </summary>
    Private _Edited As Boolean = False

    Public Overrides Function GetIdValue() As Object
        Return _Tree.TreeID
    End Function

    Friend ReadOnly Property EditedTree As ITree
        Get
            Return _Tree
        End Get
    End Property

    Friend ReadOnly Property Edited As Boolean
        Get
            Return _Edited
        End Get
    End Property

    ''' <summary>
    ''' Runs on every close, including after Cancel, so cancelling with unsaved changes still
    ''' prompts to save.
    ''' </summary>
    Public Sub OnClosePanel() Handles _View.ViewClosed
        If _Tree.IsDirty Then
            UnsavedDataWarning()
        End If
    End Sub

    Private Sub OnTreeDataChanged() Handles _Tree.DataChanged
        _Edited = _Tree.IsDirty
        EnableOKApplyButtons(_Tree.IsSavable)
        ' The number box is enabled automatically only for new trees; existing trees go through
        ' the checkbox warning.
        EnableTreeNumber(_Tree.IsNew)
    End Sub

    Private Sub OnTreePropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _Tree.PropertyChanged
        ' Only TreeNumber errors are shown; an empty string clears the error provider's indicator.
        If e.PropertyName.Equals("TreeNumber") Then
            If _Tree.BrokenErrorChecks.GetFirstBrokenCheck(e.PropertyName) IsNot Nothing Then
                _View.TreeNumberErrorProvider.SetError(_View.TreeNumberTextBox, _Tree.BrokenErrorChecks.GetFirstBrokenCheck(e.PropertyName).Description)
            Else
                _View.TreeNumberErrorProvider.SetError(_View.TreeNumberTextBox, String.Empty)
            End If
        End If
    End Sub

    Public Sub New(ByVal controller As IModuleController, ByVal view As TreeEditView, ByVal atree As ITree)

        MyBase.New(controller)

        _View = view
        ' DirectCast throws if the controller is not a VALSAVIKController.
        _BusObjectService = DirectCast(Me.ModuleController, VALSAVIKController).BusinessFacade

        _Tree = atree
        _ViewIsLoading = True
        _View.TreeBindingSource.DataSource =  _Tree
        CreateMeasurementSection()
        _ViewIsLoading = False
        ' Set once here from the tree's current state; later updates come from OnTreeDataChanged.
        EnableOKApplyButtons(_Tree.IsSavable)
        EnableTreeNumber(_Tree.IsNew)

        'Set indicators for existing errors
        For Each err As Quarara.Business.Validation.Core.IBrokenErrorCheck In _Tree.BrokenErrorChecks
            ' Errors on fields other than TreeNumber have no indicator in this view and are
            ' skipped.
            If _Tree.BrokenErrorChecks.GetFirstBrokenCheck(err.FieldName) IsNot Nothing Then
                Select Case err.FieldName
                    Case "TreeNumber"
                        _View.TreeNumberErrorProvider.SetError(_View.TreeNumberTextBox, _Tree.BrokenErrorChecks.GetFirstBrokenCheck(err.FieldName).Description)
                End Select
            End If
        Next


    End Sub

    Friend Sub OnCurrentPrincipalChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub


    Friend Sub OnOKClicked(ByVal sender As Object, ByVal e As EventArgs)
        ' Closing afterwards triggers OnClosePanel, which prompts again only if the tree is still
        ' dirty.
        _Tree.Save()
        _View.CloseView()
    End Sub

    Friend Sub OnCancelEntryClicked(ByVal sender As Object, ByVal e As EventArgs)
        ' Tree changes are not undone, and the close handler may still offer to save.
        _Edited = False
        _View.CloseView()
    End Sub

    Friend Sub OnApplyClicked(ByVal sender As Object, ByVal e As EventArgs)
        _Tree.Save()
        ' The panel stays open, and the buttons follow IsSavable after the save.
        EnableOKApplyButtons(_Tree.IsSavable)
    End Sub

    Friend Sub OnTreeNumberEditCheckBoxChecked(ByVal sender As Object, ByVal e As EventArgs)
        Dim messageResp As Integer = MessageBox.Show("Proceed Cautiously!  This will allow you to change the Tree Number " & vbCrLf & _
                                                     "designation of a tree with historical measurement records." & vbCrLf & vbCrLf & _
                                                     "Do you wish to proceed?", "CFI Warning", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
        ' No and Cancel leave the number box as it was.
        If messageResp = vbYes Then
            EnableTreeNumber(True)
            _View.TreeNumberTextBox.Focus()
        End If

        ' Always unchecked again, so the checkbox acts as a one-shot trigger.
        _View.TreeNumberEditCheckBox.Checked = False
    End Sub

    Private Sub EnableTreeNumber(ByVal enable As Boolean)
        _View.TreeNumberTextBox.Enabled = enable
    End Sub

    Private Sub EnableOKApplyButtons(ByVal enable As Boolean)
        _View.OKButton.Enabled = enable
        _View.ApplyButton.Enabled = enable
    End Sub

    Private Sub CreateMeasurementSection()
        ' The measurement view edits the same tree object and fills the panel.
        Dim measurementsview As New MeasurementRecordView(Me.ModuleController, _Tree)
        _View.MeasurementsPanel.Controls.Add(measurementsview)
        measurementsview.Dock = DockStyle.Fill
    End Sub

    Private Sub UnsavedDataWarning()
        Dim banswer As MsgBoxResult = MessageBox.Show(String.Format("Data for Tree {0} changed but not saved. Do you want to save?", _Tree.TreeNumber), String.Format("Save Tree {0} Changes", _Tree.TreeNumber), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' On No the changes stay unsaved and _Edited is left unchanged.
        If banswer = vbYes Then
            _Tree.Save()
            _Edited = True
        End If
    End Sub
End Class
