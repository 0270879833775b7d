' Backs the form that edits one validation. The constructor binds the view to one ICFIValidation
' and keeps the app columns that are active. The view then calls the On_ handlers, which write the
' user's choices straight into that validation, and any property change on it re-enables the
' view's OK button. Child conditions live in the validation's ConditionCollection and are added,
' edited or removed through modal dialogs built around nested views; after each dialog the view's
' condition tree is refilled. Field-name choices are filtered by the TableID range of the chosen
' category.
#Region " Imports "

Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Core
Imports Quarara.Core.UI

Imports System.ComponentModel

#End Region

Public Class CFIValidationEditPresenter
    Inherits PresenterBase

#Region " Fields "
    Private WithEvents _View As CFIValidationEditView
    ''' <summary>
    ''' Edits go straight into the object passed to the constructor, so undoing a cancelled edit is
    ''' left to whoever opened this form, through Reset or removal.
    ''' </summary>
    Friend WithEvents _Valid As ICFIValidation

    ''' <summary>
    ''' Filled once by setupForm and read by FieldNamesByCategory; it holds the app columns that
    ''' remain after inactive ones are removed.
    ''' </summary>
    Private _activeColumns As IAppColumns

    Private _controller As IModuleController


#End Region

    Public Overrides Function GetIdValue() As Object 'Return a unique object(Identifier for the UI subject)
        ' Identifies this presenter by the ValidationID of the rule being edited.
        Return CObj(_Valid.ValidationID)
    End Function


#Region " Constructors "

    Private ReadOnly Property Controller() As VALSAVIKController
        Get
            Return CType(MyBase.ModuleController, VALSAVIKController)
        End Get
    End Property

    Public Sub New(ByVal controller As IModuleController, ByVal view As CFIValidationEditView, ByVal validn As ICFIValidation)
        MyBase.New(controller)
        _View = view
        _Valid = validn
        ' setupForm must run after _View and _Valid are assigned, since it binds one to the other
        ' and fills the _activeColumns that FieldNamesByCategory reads.
        setupForm()
    End Sub

#End Region
    'Populates the fieldname dropdown based on the validation type selected by the user.
    Public Sub FieldNamesByCategory(selectedCategory As SubjectType)

        ' Uses the same TableID ranges as the options panel's setRuleCategory. Fuels, InActive
        ' and other categories match no case here, so the combo box gets an empty list. Only
        ' active columns are considered.
        Dim thisList As SortedBindingList(Of IAppColumn) = New SortedBindingList(Of IAppColumn)(New List(Of IAppColumn))
        For Each col As IAppColumn In _activeColumns
            Select Case selectedCategory
                Case SubjectType.Plot
                    If col.TableID > 0 And col.TableID < 5 Then thisList.Add(col)
                Case SubjectType.Tree
                    If col.TableID > 7 And col.TableID < 12 Then thisList.Add(col)
                Case SubjectType.Regen
                    If col.TableID > 4 And col.TableID < 8 Then thisList.Add(col)
            End Select
        Next
        ' Sorting by ColumnName makes the drop-down list fields alphabetically. For example, with
        ' Tree chosen, a column with TableID 9 is listed and one with TableID 5 is not.
        thisList.ApplySort("ColumnName", System.ComponentModel.ListSortDirection.Ascending)
        _View.PopulateFieldNameComboBox(thisList)

    End Sub
    ''' <summary>
    ''' Fills periodList, passed ByRef, with every period of the current project. It returns the
    ''' rule's applicable periods as strings split from the comma-separated ApplicablePeriods, for
    ''' the view to tick. For example "1,3" gives {"1","3"}; entries are not trimmed, so "1, 3"
    ''' gives "1" and " 3".
    ''' </summary>
    Public Function PeriodChecklist(ByRef periodList As IPeriods) As IList(Of String)
        periodList = Controller.BusinessFacade.GetPeriodsForProject(Controller.ProjectID) 'Retrieves full list of annual-year periods

        Dim year As List(Of String) = New List(Of String)
        Dim applicableYears() As String = _Valid.ApplicablePeriods.Split(","c)
        For Each i As String In applicableYears 'Populate a list of Integer based on the current _Valid.ApplicablePeriods
            year.Add(i)
        Next
        Return year 'returns a list of applicable years to set as checked
    End Function
    ''' <summary>
    ''' Returns the rule's TableID when its ColumnID is among the app columns, and 0 otherwise.
    ''' Unlike the options panel version, it neither checks Active nor changes Category.
    ''' </summary>
    Public Function setRuleCategory(ByVal rule As ICFIValidation) As Integer
        Dim columnRef As IAppColumns = Controller.BusinessFacade.NewAppColumns

        If Not columnRef.ContainsKey(rule.ColumnID) Then
            Return 0
        Else
            Return rule.TableID
        End If

    End Function

    Public Sub On_EnableCheckBoxChanged(ByVal enable As Boolean)
        _Valid.Enabled = enable
    End Sub
    Public Sub On_CategoryChanged(ByVal newCategory As SubjectType)
        _Valid.Category = newCategory 'this fires the property change monitor which changes view
    End Sub
    Public Sub On_FieldNameChanged(ByVal newFieldName As KeyValuePair(Of Guid, String))
        Dim colRef As IAppColumns = Controller.BusinessFacade.NewAppColumns
        ' ColumnID is set first because the TableID lookup below reads it back from _Valid.
        _Valid.ColumnID = newFieldName.Key
        _Valid.ColumnName = newFieldName.Value
        _Valid.TableID = colRef.ItemByKey(_Valid.ColumnID).TableID
    End Sub
    Public Sub APeriodCheckedListChanged(ByVal yearString As String)
        ' Stores the comma-separated string as given; PeriodChecklist splits the same format apart
        ' again.
        _Valid.ApplicablePeriods = yearString
    End Sub
    Public Sub On_CheckTypeChanged(ByVal newType As ValidationType)
        _Valid.TypeID = newType
    End Sub

    Public Sub OnEnableOptionYesClicked()
        Dim newForm As New Form
        Dim thisView As Control = New EnableValidationsView(Controller, _Valid.ConditionCollection)
        ' Sizes the form so that its client area matches the view, with the border taken as form
        ' width minus client width. For example, a 400-wide view on a form 300 wide with a
        ' 284-wide client area gives a width of 416.
        newForm.Width = thisView.Width + (newForm.Width - newForm.ClientRectangle.Width)

        newForm.Height = thisView.Height + (newForm.Height - newForm.ClientRectangle.Height)
        newForm.MinimumSize = New Drawing.Size(thisView.Width + (newForm.Width - newForm.ClientRectangle.Width), thisView.Height + (newForm.Height - newForm.ClientRectangle.Height))
        newForm.StartPosition = FormStartPosition.CenterScreen
        newForm.ShowInTaskbar = False
        newForm.Text = String.Format("Enable Validation")
        thisView.Dock = DockStyle.Fill
        newForm.Controls.Add(thisView)

        ' ShowDialog blocks until the dialog closes. The tree is refilled only on OK, and the form
        ' is disposed by hand because a form shown modally is not disposed when it closes.
        Dim editDiag As DialogResult = newForm.ShowDialog()
        If editDiag = DialogResult.OK Then
            _View.FillComplexValidationTree()
        Else

        End If
        newForm.Dispose()


    End Sub

    ''' <summary>
    ''' displays the view for editing the validation, but it has already been added to the conditions list
    ''' </summary>
    Public Sub OnEnableOptionNoClicked()
        Dim newForm As New Form

        ' The new condition is added under this rule's ValidationID before the dialog opens, so
        ' the nested view edits a live entry; on Cancel it is removed again by its own
        ' ValidationID.
        Dim thisNewRule As ICFIValidation = _Valid.ConditionCollection.Add(Controller.CFIProject.ProjectID, _Valid.ValidationID)

        Dim thisView As Control = New CFIValidationEditView(Controller, thisNewRule)
        newForm.Width = thisView.Width + (newForm.Width - newForm.ClientRectangle.Width)
        newForm.Height = thisView.Height + (newForm.Height - newForm.ClientRectangle.Height)
        newForm.MinimumSize = New Drawing.Size(thisView.Width + (newForm.Width - newForm.ClientRectangle.Width), thisView.Height + (newForm.Height - newForm.ClientRectangle.Height))
        newForm.StartPosition = FormStartPosition.CenterScreen
        newForm.ShowInTaskbar = False
        newForm.Text = String.Format("Enable Validation")
        thisView.Dock = DockStyle.Fill
        newForm.Controls.Add(thisView)

        Dim editDiag As DialogResult = newForm.ShowDialog()
        If editDiag = DialogResult.Cancel Then

            _Valid.ConditionCollection.Remove(thisNewRule.ValidationID)

        End If
        newForm.Dispose()
        ' Refilled after either outcome, so the tree shows either the added condition or its
        ' removal.
        _View.FillComplexValidationTree()
    End Sub

    Public Sub RemoveValidation(ByVal rule As ICFIValidation)
        _Valid.ConditionCollection.Remove(rule.ValidationID)
    End Sub

    Public Sub OnEditValidationClicked(ByVal rule As ICFIValidation)
        Dim newForm As New Form
        ' The nested view writes straight into rule, so Cancel calls Reset on it; the tree is
        ' refilled whatever the result.
        Dim thisView As Control = New CFIValidationEditView(Controller, rule)
        newForm.Width = thisView.Width + (newForm.Width - newForm.ClientRectangle.Width)
        newForm.Height = thisView.Height + (newForm.Height - newForm.ClientRectangle.Height)
        newForm.MinimumSize = New Drawing.Size(thisView.Width + (newForm.Width - newForm.ClientRectangle.Width), thisView.Height + (newForm.Height - newForm.ClientRectangle.Height))
        newForm.StartPosition = FormStartPosition.CenterScreen
        newForm.ShowInTaskbar = False
        newForm.Text = String.Format("Edit Validation")
        thisView.Dock = DockStyle.Fill
        newForm.Controls.Add(thisView)

        Dim editDiag As DialogResult = newForm.ShowDialog()
        If editDiag = DialogResult.Cancel Then
            rule.Reset()

        End If
        newForm.Dispose()
        _View.FillComplexValidationTree()
    End Sub

    Private Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Valid.PropertyChanged
        ' A change to any property of _Valid, including changes from the On_ handlers, enables the
        ' OK button; nothing here disables it again.
        _View.EnableOkButton()
    End Sub
    Private Sub setupForm()
        _View.IValidationBindingSource.DataSource = _Valid 'This is where the bindings are initiated
        Dim columns As IAppColumns = Controller.BusinessFacade.NewAppColumns
        _activeColumns = Controller.BusinessFacade.NewAppColumns
        For Each col As IAppColumn In columns 'only adds active columns to a local variable
            ' Enumerates columns and removes each inactive entry from _activeColumns, a separately
            ' fetched collection, through its IList.Remove.
            If Not col.Active Then CType(_activeColumns, IList).Remove(col)
        Next


    End Sub
End Class
