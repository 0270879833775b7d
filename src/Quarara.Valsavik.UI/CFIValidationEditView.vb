' Shows a WinForms editor for one validation rule. It fills the category, check-type and period
' lists, loads an existing rule's values, and draws the rule's nested conditions as a tree. The
' constructor creates a CFIValidationEditPresenter and hands it this view and the rule. User
' changes go to the presenter, and the presenter has public methods such as
' PopulateFieldNameComboBox, FillComplexValidationTree and EnableOkButton to call back into. The
' isLoading flag stays True until the constructor ends, so most selection handlers ignore the
' initial fills.
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik

Public Class CFIValidationEditView
    Inherits Core.UI.WinForms.ViewBase

    Private Const _PanelLabel As String = "Edit Validation"
    ''' <summary>
    ''' Assigned in the constructor after InitializeComponent. ViewTitle and GetIdValue both
    ''' delegate to it, so they fail if read before it is set.
    ''' </summary>
    Private _Presenter As CFIValidationEditPresenter

    Public Overrides ReadOnly Property ViewTitle As String
        Get
            Return _Presenter.ToString
        End Get
    End Property

    Protected Overrides Function GetIdValue() As Object
        Return _Presenter.GetIdValue()
    End Function

    ' Basic constructor to initialize the view.
    Public Sub New(ByVal controller As Core.UI.IModuleController, ByVal valid As ICFIValidation)
        ' This call is required by the designer.
        InitializeComponent()
        ' Mono leaves FormattingEnabled False whatever the designer passes; set as the designer has
        ' it, so a value a control cannot show or parse is left as it was instead of throwing.
        For Each boundControl As Control In {CustomValidationMessageTextBox, CategoryComboBox, FieldNameComboBox, CheckTypeComboBox, DescriptionTextBox, CheckValueTextBox, TextBox1, TextBox2, EnableCheckBox}
            For Each controlBinding As Binding In boundControl.DataBindings
                controlBinding.FormattingEnabled = True
            Next
        Next
        ' Must come before the Fill calls below, because FillAPeriodCheckedListPeriod and
        ' FillFieldNameComboBox read from the presenter.
        _Presenter = New CFIValidationEditPresenter(controller, Me, valid)
        ' Add any initialization after the InitializeComponent() call.
        FillCategoryComboBox()
        FillCheckTypeComboBox()
        FillAPeriodCheckedListPeriod()


        ' The handler for this event does not check isLoading. If the state actually changes here,
        ' the presenter gets On_EnableCheckBoxChanged during construction.
        EnableCheckBox.CheckState = CheckState.Checked
        ' Uses Or, so both sides are evaluated. The block runs for a saved rule, or for a new rule
        ' that already has a column. Otherwise the inputs stay as the designer left them until a
        ' category is picked.
        If valid.IsNew = False Or valid.ColumnID.Equals(Guid.Empty) = False Then

            CategoryComboBox.SelectedItem = valid.Category
            ' The field list must be loaded for the category before SelectedValue can match
            ' ColumnID. FillFieldNameComboBox returns nothing, so this relies on the presenter
            ' filling the list.
            FillFieldNameComboBox()
            FieldNameComboBox.SelectedValue = valid.ColumnID
            CheckTypeComboBox.SelectedItem = valid.TypeID
            CheckValueTextBox.Text = valid.CheckValue
            DescriptionTextBox.Text = valid.ValidationDescription
            CustomValidationMessageTextBox.Text = valid.CustomValidationMessage

            If valid.Enabled = False Then
                EnableCheckBox.CheckState = CheckState.Unchecked
            End If
            FillComplexValidationTree()
            FieldNameComboBox.Enabled = True
            CheckTypeComboBox.Enabled = True
            APeriodCheckedListBox.Enabled = True
            CheckValueTextBox.Enabled = True
            DescriptionTextBox.Enabled = True
            EnableCheckBox.Enabled = True
        End If
        ' From here on, the guarded handlers report changes to the presenter and EnableOkButton
        ' takes effect.
        isLoading = False
    End Sub

    ''' <summary>
    ''' A field initializer runs before the constructor body, so this is True for all of the setup
    ''' above.
    ''' </summary>
    Private isLoading As Boolean = True

    Public Sub FillCategoryComboBox()
        ' The items are enum values, so SelectedItem is the enum value itself; that is what the
        ' presenter receives.
        CategoryComboBox.DataSource = [Enum].GetValues(GetType(Business.Validation.Valsavik.SubjectType))
    End Sub

    Public Sub FillCheckTypeComboBox()
        CheckTypeComboBox.DataSource = [Enum].GetValues(GetType(Business.Validation.Core.ValidationType))
    End Sub

    Private Sub FillFieldNameComboBox()
        _Presenter.FieldNamesByCategory(CategoryComboBox.SelectedItem)
    End Sub

    ''' <summary>
    ''' ValueMember AppColumnID lets the constructor select the entry whose Guid equals the rule's
    ''' ColumnID.
    ''' </summary>
    Public Sub PopulateFieldNameComboBox(ByVal columns As IList(Of IAppColumn))
        FieldNameComboBox.DataSource = columns
        FieldNameComboBox.DisplayMember = "ColumnName"
        FieldNameComboBox.ValueMember = "AppColumnID"
    End Sub

    Private Sub FillAPeriodCheckedListPeriod()
        ' Starts as Nothing. The loop below relies on PeriodChecklist assigning it through the
        ' argument, while the returned list names the years to tick.
        Dim periodList As IPeriods = Nothing
        Dim checkList As IList(Of String) = _Presenter.PeriodChecklist(periodList)
        ' Example: periods 2019 and 2020 with checklist {"2020"}. 2020 is added ticked in the
        ' inner loop, and 2019 is added unticked by the check after it. The Contains tests keep
        ' each year to one entry.
        For Each year As IPeriod In periodList
            For Each checked As String In checkList
                If CStr(year.PeriodYear).Equals(checked) And Me.APeriodCheckedListBox.Items.Contains(CStr(year.PeriodYear)) = False Then
                    Me.APeriodCheckedListBox.Items.Add(CStr(year.PeriodYear), True)
                End If
            Next
            If Me.APeriodCheckedListBox.Items.Contains(CStr(year.PeriodYear)) = False Then

                Me.APeriodCheckedListBox.Items.Add(CStr(year.PeriodYear), False)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the presenter's rule. At the top level it shows only enabled
    ''' conditions whose setRuleCategory is not 0. Each rule node keeps its validation in Tag for
    ''' Edit and Remove, and its first child node shows the check type and value. It ends by
    ''' enabling OK, which is skipped while loading.
    ''' </summary>
    Friend Sub FillComplexValidationTree()
        ConditionCollectionTreeView.BeginUpdate()
        ConditionCollectionTreeView.Nodes.Clear()
        Dim treeRoot As TreeNode = ConditionCollectionTreeView.Nodes.Add("Conditions Table")
        Dim pRuleNode As TreeNode = Nothing
        Dim childNode As TreeNode = Nothing
        For Each c As ICFIValidation In _Presenter._Valid.ConditionCollection
            If c.Enabled = True Then
                If Not _Presenter.setRuleCategory(c).Equals(0) Then
                    Dim ruleTypeStr As String = [Enum].GetName(c.TypeID.GetType, c.TypeID)
                    ' The node key is the column name. The text reads "<number> column:
                    ' description; message".
                    pRuleNode = treeRoot.Nodes.Add(c.ColumnName, String.Format("<{0}> {1}: {2}; {3}", c.ValidationNumber, c.ColumnName, c.ValidationDescription, c.CustomValidationMessage))
                    pRuleNode.Nodes.Add(ruleTypeStr, ruleTypeStr & ": " & c.CheckValue)
                    pRuleNode.Tag = c
                    If c.ConditionCollection IsNot Nothing Then
                        MakeChildNodes(c.ConditionCollection, pRuleNode, Nothing, Nothing)
                    End If
                End If
            End If
        Next
        treeRoot.Expand()
        ConditionCollectionTreeView.EndUpdate()
        EnableOkButton()
    End Sub

    ''' <summary>
    ''' Recursion adds each nested rule under the given node, as deep as the collections nest.
    ''' Unlike the top level, it does not filter on Enabled. The pRule and child arguments are only
    ''' passed along.
    ''' </summary>
    Private Sub MakeChildNodes(ByVal ruleCollection As ICFIValidationCollection, ByVal root As TreeNode, ByVal pRule As TreeNode, ByVal child As TreeNode)
        Dim treeRoot = root
        Dim parentRule = pRule
        Dim childNode = child
        For Each c As ICFIValidation In ruleCollection
            If Not _Presenter.setRuleCategory(c).Equals(0) Then
                Dim ruleTypeStr As String = [Enum].GetName(c.TypeID.GetType, c.TypeID)
                parentRule = treeRoot.Nodes.Add(c.ColumnName, String.Format("<{0}> {1}: {2}; {3}", c.ValidationNumber, c.ColumnName, c.ValidationDescription, c.CustomValidationMessage))
                parentRule.Nodes.Add(ruleTypeStr, ruleTypeStr & ": " & c.CheckValue)
                parentRule.Tag = c
                If c.ConditionCollection IsNot Nothing Then
                    MakeChildNodes(c.ConditionCollection, parentRule, childNode, Nothing)
                End If
            End If
        Next
    End Sub

    Private Sub EnableCheckBox_StateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EnableCheckBox.CheckStateChanged
        _Presenter.On_EnableCheckBoxChanged(EnableCheckBox.Checked)
    End Sub

    ''' <summary>
    ''' A new category reloads the field names and enables the inputs before the presenter is told.
    ''' </summary>
    Private Sub CategoryComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CategoryComboBox.SelectedValueChanged
        If Not isLoading Then
            FieldNameComboBox.Enabled = True
            FillFieldNameComboBox()
            CheckTypeComboBox.Enabled = True
            APeriodCheckedListBox.Enabled = True
            CheckValueTextBox.Enabled = True
            DescriptionTextBox.Enabled = True
            EnableCheckBox.Enabled = True

            _Presenter.On_CategoryChanged(CategoryComboBox.SelectedItem)
        End If

    End Sub

    Private Sub FieldNameComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FieldNameComboBox.SelectedValueChanged
        If Not isLoading Then
            ' CType of Nothing yields Nothing, so nothing is sent while the list is empty or being
            ' rebound.
            If CType(FieldNameComboBox.SelectedItem, IAppColumn) IsNot Nothing Then
                _Presenter.On_FieldNameChanged(New KeyValuePair(Of Guid, String)(CType(FieldNameComboBox.SelectedItem, IAppColumn).AppColumnID, CType(FieldNameComboBox.SelectedItem, IAppColumn).ColumnName))
            End If
        End If
    End Sub

    Private Sub CheckTypeComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckTypeComboBox.SelectedValueChanged
        If Not isLoading Then

            _Presenter.On_CheckTypeChanged(CheckTypeComboBox.SelectedItem)
        End If

    End Sub

    ''' <summary>
    ''' Any click on the period list enables OK, even one that leaves the ticks unchanged.
    ''' </summary>
    Private Sub APeriodCheckedListPeriod_checks(ByVal sender As Object, ByVal e As EventArgs) Handles APeriodCheckedListBox.Click
        OkayButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Reports the ticked years only when focus leaves the list. For example, ticked "2019" and
    ''' "2021" give "2019,2021", and no ticks give an empty string.
    ''' </summary>
    Private Sub APeriodCheckedListPeriod_writer(ByVal sender As Object, ByVal e As EventArgs) Handles APeriodCheckedListBox.LostFocus
        If Not isLoading Then
            Dim periodsSelected As String = String.Empty
            Dim first As Boolean = True
            For Each yr As String In APeriodCheckedListBox.CheckedItems
                If first Then
                    periodsSelected = yr
                Else
                    periodsSelected += "," & yr
                End If
                first = False
            Next
            _Presenter.APeriodCheckedListChanged(periodsSelected)
        End If

    End Sub
    ''' <summary>
    ''' Calls made during construction, such as the tree fill for an existing rule, leave the OK
    ''' button as the designer set it.
    ''' </summary>
    Public Sub EnableOkButton()
        If Not isLoading Then
            OkayButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Yes reuses an existing validation and No creates a new one; both are handled by the
    ''' presenter.
    ''' </summary>
    Public Sub AddButton_Clicked(sender As Object, e As EventArgs) Handles AddButton.Click
        Dim msg As String = "Would you like to enable an existing validation?"
        Dim title As String = "Existing Validation?"
        If MessageBox.Show(msg, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            _Presenter.OnEnableOptionYesClicked()
        Else
            _Presenter.OnEnableOptionNoClicked()
        End If
    End Sub


    Public Sub EditButton_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles EditButton.Click
        Try
            ' With no selected node this throws, and the message is shown. The root node and the
            ' type/value child nodes have no Tag, so selecting one of them passes Nothing to the
            ' presenter.
            _Presenter.OnEditValidationClicked(CType(ConditionCollectionTreeView.SelectedNode.Tag, ICFIValidation))
        Catch ex As Exception
            Dim msg As String = ex.Message
            Dim title As String = "Validation Error:"
            MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try

    End Sub

    Public Sub RemoveButton_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        Try
            ' Removal only happens while the child tab is showing; otherwise the click does
            ' nothing.
            If EditTabControl.SelectedTab.Equals(ChildTabPage) Then
                ' With no selection, or a node without a Tag, this line or valid.Category throws.
                ' The outer handler then asks the user to select a validation.
                Dim valid As ICFIValidation = CType(ConditionCollectionTreeView.SelectedNode.Tag, ICFIValidation)
                Dim msg As String = String.Format("Remove Validation:{0}{0}Category Type: {1}{0}Field Name: {2}{0}Description: {3}{0}Custom Message: {4}{0}", Environment.NewLine,
                                                  [Enum].GetName(valid.Category.GetType, valid.Category), valid.ColumnName, valid.ValidationDescription, valid.CustomValidationMessage)
                Dim title As String = "Removing Validation:"
                If MessageBox.Show(msg, title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                    ' A separate Try lets a failed removal show its own message instead of the
                    ' selection prompt.
                    Try
                        _Presenter.RemoveValidation(valid)
                        ' Redraws the tree without the removed rule, which also enables OK.
                        FillComplexValidationTree()
                    Catch removeEx As Exception
                        MessageBox.Show(removeEx.Message, "Validation Error:", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    End Try
                End If
            End If
        Catch ex As Exception
            Dim msg As String = "Please select a validation to remove."
            Dim title As String = "No Validation Selected:"
            MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    Public Overrides Sub CloseView()
        MyBase.OnViewClosed(Me, EventArgs.Empty)
    End Sub
    ' Close the containing ViewContainer.
    Private Sub OkayButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkayButton.Click
        ' Closes only when hosted directly in a Form, and raises the view-closed event before the
        ' form closes. Nothing is saved here; edits reach the presenter through the handlers
        ' above.
        Dim isForm As Boolean = TypeOf Parent Is Form
        If isForm Then ' Form Logic
            CloseView()
            CType(Parent, Form).Close()
        End If


    End Sub

    ''' <summary>
    ''' Does the same as OK, so Cancel does not undo anything the presenter has already received.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click

        Dim isForm As Boolean = TypeOf Parent Is Form
        If isForm Then ' Form Logic
            CloseView()
            CType(Parent, Form).Close()
        End If


    End Sub

    Private Sub CustomValidationMessageTextBox_TextChanged(sender As Object, e As EventArgs) Handles CustomValidationMessageTextBox.TextChanged

    End Sub
End Class
