' Drives the validation options panel for a project. It holds the project's validation collection
' and the app column list from the controller, and opens modal dialogs to enable, add or edit
' validations. Each dialog hooks FormClosing so that the panel's OptionsUpdated flag follows the
' collection's isDirty, and the handler is removed before the form is disposed. After a dialog the
' single and complex validation trees are refilled. save persists the collection, while reset
' fetches it again from the business facade and refills both trees.
#Region " Imports "

Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Validation.Core
Imports Quarara.Core.UI

#End Region

''' <summary>
''' Provides logic for viewing and modifying the options of validations for a CFIproject
''' </summary>
''' <remarks></remarks>
Public Class CFIValidationOptionsPanelPresenter
    Inherits PresenterBase

#Region " Fields "
    Private WithEvents _View As CFIValidationOptionsPanel
    Friend WithEvents _ValidCollection As ICFIValidationCollection
    ''' <summary>
    ''' Set once in the constructor from the controller, and read by setRuleCategory to find each
    ''' rule's column and whether that column is active.
    ''' </summary>
    Private _AppColumns As IAppColumns = Nothing

#End Region

#Region " Methods "

    Public Sub save()
        _ValidCollection.Save()
    End Sub

    Public Sub reset()
        ' Replaces the held collection with a fresh fetch instead of undoing changes on the
        ' current one, then refills both trees from it.
        _ValidCollection = Controller.BusinessFacade.ValidationList
        _View.FillComplexValidationTree()
        _View.FillSingleValidationTree()
    End Sub

#End Region

#Region " Constructors "

    Private ReadOnly Property Controller() As VALSAVIKController
        Get
            Return CType(MyBase.ModuleController, VALSAVIKController)
        End Get
    End Property


    Public Sub New(ByVal controller As IModuleController, ByVal theView As CFIValidationOptionsPanel)
        MyBase.New(controller)
        _View = theView

        _ValidCollection = Me.Controller.BusinessFacade.ValidationList
        _AppColumns = Me.Controller.AppColumns
    End Sub

    ''' <summary>
    ''' Maps TableID ranges to a category: 1–4 Plot, 5–7 Regen, 8–11 Tree, 12 and up Fuels. An
    ''' unknown or inactive column gives InActive and returns 0. With an active column and a
    ''' TableID of 0 or less, Category is left unchanged and TableID is returned. Example:
    ''' TableID 6 sets Regen and returns 6.
    ''' </summary>
    Public Function setRuleCategory(ByVal rule As ICFIValidation) As Integer 'get table id based on the column id, then set the category of the rule if needed
        ' The four range tests do not overlap, so at most one of them sets Category.
        If _AppColumns.ContainsKey(rule.ColumnID) AndAlso _AppColumns.ItemByKey(rule.ColumnID).Active Then
            If rule.TableID > 0 AndAlso rule.TableID < 5 Then rule.Category = SubjectType.Plot
            If rule.TableID > 4 AndAlso rule.TableID < 8 Then rule.Category = SubjectType.Regen
            If rule.TableID > 7 AndAlso rule.TableID < 12 Then rule.Category = SubjectType.Tree
            If rule.TableID > 11 Then rule.Category = SubjectType.Fuels
            Return rule.TableID
        Else
            rule.Category = SubjectType.InActive
            Return 0
        End If

    End Function

    Public Sub OnEnableOptionYesClicked()
        Dim newForm As New Form
        Dim thisView As Control = New EnableValidationsView(Controller, _ValidCollection)
        newForm.Width = thisView.Width + (newForm.Width - newForm.ClientRectangle.Width)

        newForm.Height = thisView.Height + (newForm.Height - newForm.ClientRectangle.Height)
        newForm.MinimumSize = New Drawing.Size(thisView.Width + (newForm.Width - newForm.ClientRectangle.Width), thisView.Height + (newForm.Height - newForm.ClientRectangle.Height))
        newForm.StartPosition = FormStartPosition.CenterScreen
        newForm.ShowInTaskbar = False
        newForm.Text = String.Format("Enable Validation")
        ' FormClosing fires while ShowDialog is still running, before the code after it, so the
        ' handler records isDirty as it stands when the dialog closes.
        AddHandler newForm.FormClosing, AddressOf ValidationFormClosing
        thisView.Dock = DockStyle.Fill
        newForm.Controls.Add(thisView)

        Dim editDiag As DialogResult = newForm.ShowDialog()
        ' Both trees are refilled only on OK; after any other result they are left as they were.
        If editDiag = DialogResult.OK Then
            _View.FillSingleValidationTree()
            _View.FillComplexValidationTree()
        Else

        End If
        RemoveHandler newForm.FormClosing, AddressOf ValidationFormClosing
        newForm.Dispose()


    End Sub

    ''' <summary>
    ''' displays the view for editing the validation, but it has already been added to the conditions list
    ''' </summary>
    Public Sub OnEnableOptionNoClicked()
        Dim newForm As New Form

        ' Guid.Empty is passed where the edit presenter passes the parent rule's ValidationID. The
        ' rule is added before the dialog opens so that the nested view edits a live entry.
        Dim thisNewRule As ICFIValidation = _ValidCollection.Add(Controller.CFIProject.ProjectID, Guid.Empty)

        Dim thisView As Control = New CFIValidationEditView(Controller, thisNewRule)
        newForm.Width = thisView.Width + (newForm.Width - newForm.ClientRectangle.Width)
        newForm.Height = thisView.Height + (newForm.Height - newForm.ClientRectangle.Height)
        newForm.MinimumSize = New Drawing.Size(thisView.Width + (newForm.Width - newForm.ClientRectangle.Width), thisView.Height + (newForm.Height - newForm.ClientRectangle.Height))
        newForm.StartPosition = FormStartPosition.CenterScreen
        newForm.ShowInTaskbar = False
        newForm.Text = String.Format("Enable Validation")
        AddHandler newForm.FormClosing, AddressOf ValidationFormClosing
        thisView.Dock = DockStyle.Fill
        newForm.Controls.Add(thisView)

        Dim editDiag As DialogResult = newForm.ShowDialog()
        If editDiag = DialogResult.Cancel Then

            _ValidCollection.Remove(thisNewRule.ValidationID)
            ' Set again here because FormClosing ran before the removal, so the flag it stored did
            ' not yet reflect it.
            _View.OptionsUpdated = _ValidCollection.isDirty

        Else
            ' On any result other than Cancel the rule is kept and SetOriginals is called on it;
            ' the Cancel path skips this because that rule has been discarded.
            thisNewRule.SetOriginals()
        End If
        _View.FillSingleValidationTree()
        _View.FillComplexValidationTree()
        RemoveHandler newForm.FormClosing, AddressOf ValidationFormClosing
        newForm.Dispose()

    End Sub

    Public Sub OnEditValidationClicked(ByVal rule As ICFIValidation)
        Dim newForm As New Form
        Dim thisView As Control = New CFIValidationEditView(Controller, rule)
        newForm.Width = thisView.Width + (newForm.Width - newForm.ClientRectangle.Width)
        newForm.Height = thisView.Height + (newForm.Height - newForm.ClientRectangle.Height)
        newForm.MinimumSize = New Drawing.Size(thisView.Width + (newForm.Width - newForm.ClientRectangle.Width), thisView.Height + (newForm.Height - newForm.ClientRectangle.Height))
        newForm.StartPosition = FormStartPosition.CenterScreen
        newForm.ShowInTaskbar = False
        newForm.Text = String.Format("Edit Validation")
        AddHandler newForm.FormClosing, AddressOf ValidationFormClosing
        thisView.Dock = DockStyle.Fill
        newForm.Controls.Add(thisView)

        Dim editDiag As DialogResult = newForm.ShowDialog()
        If editDiag = DialogResult.Cancel Then
            rule.Reset()
            ' Refreshed after Reset for the same reason as in OnEnableOptionNoClicked: FormClosing
            ' ran before the rule was reset.
            _View.OptionsUpdated = _ValidCollection.isDirty

        End If
        _View.FillSingleValidationTree()
        _View.FillComplexValidationTree()
        RemoveHandler newForm.FormClosing, AddressOf ValidationFormClosing
        newForm.Dispose()
    End Sub

    Public Sub RemoveValidation(ByVal rule As ICFIValidation)
        _ValidCollection.Remove(rule.ValidationID)
        ' The removal happens outside any dialog, so no FormClosing handler runs and the flag is
        ' updated here directly.
        _View.OptionsUpdated = _ValidCollection.isDirty
    End Sub

    ''' <summary>
    ''' Shared FormClosing handler for the three dialogs; it ignores the sender and the event data.
    ''' </summary>
    Private Sub ValidationFormClosing(sender As Object, e As EventArgs)
        _View.OptionsUpdated = _ValidCollection.isDirty
    End Sub
#End Region

End Class
