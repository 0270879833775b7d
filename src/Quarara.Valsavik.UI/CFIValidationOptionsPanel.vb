' Shows the CFI validation rules held in the presenter's collection as two tree views, and passes
' the panel's add, edit, remove, save and reset actions to that presenter. The single-rule tree
' lists enabled rules that have no conditions. The complex-rule tree lists enabled top-level rules
' that carry conditions, and MakeChildNodes nests each condition rule beneath its parent
' recursively. Every rule node keeps its validation in Tag, which is how the edit and remove
' handlers recover the selected rule. Both trees are rebuilt from the presenter's collection after
' a save and the visible one after a removal.
Imports Quarara.Core.UI
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik

''' <summary>
''' Options panel of CFI data validation rules specification.
''' </summary>
''' <remarks>
''' The class is the view component of this form. It implements the <see cref="Quarara.Controls.OptionsWindow.OptionsPanel">OptionsPanel</see> class.
''' </remarks>
Public Class CFIValidationOptionsPanel

	''' <summary>
	''' Instance presenter class object.
	''' </summary>
	Private _Presenter As CFIValidationOptionsPanelPresenter

	''' <summary>
	''' The flag indicates whether the form now is loading.
	''' </summary>
	Private isLoading As Boolean

	''' <summary>
	''' Handles current form initializing, create instance presenter class object.
	''' </summary>
	''' <param name="Controller">To handle system resource reference object.</param>
	Public Sub New(ByVal Controller As IModuleController)
		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Me._Presenter = New CFIValidationOptionsPanelPresenter(Controller, Me)

		' Both trees read _Presenter._ValidCollection, so they can only be filled after the
		' presenter has been created on the line above.
		FillSingleValidationTree()
		FillComplexValidationTree()
	End Sub

	''' <summary>
	''' Runs the base saving logic first, then lets the presenter persist the rules, then rebuilds
	''' both trees so they show the saved collection.
	''' </summary>
	Protected Overrides Sub OptionsSaving(ByVal sender As Object, ByVal e As System.EventArgs)
		MyBase.OptionsSaving(sender, e)

		_Presenter.save()

		FillSingleValidationTree()
		FillComplexValidationTree()
	End Sub

	Protected Overrides Sub ResetForm(ByVal sender As Object, ByVal e As System.EventArgs)
		MyBase.ResetForm(sender, e)

		_Presenter.reset()
	End Sub

	''' <summary>
	''' Fills the single rule validation threshold tree.
	''' </summary>
	Friend Sub FillSingleValidationTree()
		' BeginUpdate and EndUpdate suspend repainting while the tree is cleared and rebuilt, so
		' each call replaces the whole tree rather than patching it.
		SingleRulesTreeView.BeginUpdate()
		SingleRulesTreeView.Nodes.Clear()

		Dim rootTableNode As TreeNode = SingleRulesTreeView.Nodes.Add("Rule Tables")
		For Each validation As ICFIValidation In _Presenter._ValidCollection
			Dim ruleCategoryNode As TreeNode = Nothing
			Dim ruleTypeNode As TreeNode = Nothing
			Dim strRuleValueNode As TreeNode = Nothing

			' A rule is shown here only when the presenter maps it to a category other than
			' TableNames.Non, it is enabled and it has no condition rules; rules with conditions
			' go to the complex tree instead.
			If Not _Presenter.setRuleCategory(validation).Equals(Quarara.Business.Validation.Valsavik.TableNames.Non) AndAlso _
            validation.Enabled AndAlso validation.ConditionCollection.Count.Equals(0) Then
				' Enum names serve as both node keys and captions, so a Category value named
				' Header yields a node keyed and labelled Header.
				Dim strCategory As String = [Enum].GetName(validation.Category.GetType, validation.Category)
				Dim strRuleType As String = [Enum].GetName(validation.TypeID.GetType, validation.TypeID)

				' Category nodes are looked up by key so that all rules of one category gather
				' under a single node instead of each rule creating its own.
				If Not rootTableNode.Nodes.ContainsKey(strCategory) Then
					ruleCategoryNode = rootTableNode.Nodes.Add(strCategory, strCategory)
				Else
					ruleCategoryNode = rootTableNode.Nodes.Item(strCategory)
				End If

				' The rule node is keyed by column name and captioned as "<number> column:
				' description; message", e.g. number 12 on column Amount gives "<12> Amount: "
				' followed by the description and message.
				ruleTypeNode = ruleCategoryNode.Nodes.Add(validation.ColumnName, String.Format("<{0}> {1}: {2}; {3}", validation.ValidationNumber, validation.ColumnName, validation.ValidationDescription, validation.CustomValidationMessage))
				' A single child node shows the rule type name followed by the check value, e.g.
				' "TypeName: 5".
				ruleTypeNode.Nodes.Add(strRuleType, strRuleType & ": " & validation.CheckValue)
				' Tag links the node back to its validation for the edit and remove handlers;
				' root, category and check-value nodes carry no Tag.
				ruleTypeNode.Tag = validation
			End If
		Next

		' Only the root is expanded, so the category nodes beneath it start collapsed.
		rootTableNode.Expand()

		SingleRulesTreeView.EndUpdate()
	End Sub

	''' <summary>
	''' Fills the complex validation tree.
	''' </summary>
	Friend Sub FillComplexValidationTree()
		ComplexRuleTreeView.BeginUpdate()
		ComplexRuleTreeView.Nodes.Clear()

		Dim rootTableNode As TreeNode = ComplexRuleTreeView.Nodes.Add("Rules Table")

		Dim ruleCategoryNode As TreeNode = Nothing
		Dim pRuleTypeNode As TreeNode = Nothing
		Dim cRuleTypeNode As TreeNode = Nothing

		For Each validation As ICFIValidation In _Presenter._ValidCollection
			' Only top-level rules, meaning those with an empty ParentRuleID, that are enabled and
			' have at least one condition start a branch here; their condition rules appear below
			' them rather than at category level.
			If validation.ParentRuleID.Equals(Guid.Empty) AndAlso _
				validation.ConditionCollection.Count > 0 AndAlso validation.Enabled Then
				If Not _Presenter.setRuleCategory(validation).Equals(Quarara.Business.Validation.Valsavik.TableNames.Non) Then
					Dim strRuleType As String = [Enum].GetName(validation.TypeID.GetType, validation.TypeID)
					Dim strCategory As String = [Enum].GetName(validation.Category.GetType, validation.Category)

					If Not rootTableNode.Nodes.ContainsKey(strCategory) Then
						ruleCategoryNode = rootTableNode.Nodes.Add(strCategory, strCategory)
					Else
						ruleCategoryNode = rootTableNode.Nodes.Item(strCategory)
					End If

					pRuleTypeNode = ruleCategoryNode.Nodes.Add(validation.ColumnName, String.Format("<{0}> {1}: {2}; {3}", validation.ValidationNumber, validation.ColumnName, validation.ValidationDescription, validation.CustomValidationMessage))
					pRuleTypeNode.Nodes.Add(strRuleType, strRuleType & ": " & validation.CheckValue)
					pRuleTypeNode.Tag = validation

					' Condition rules are walked recursively, so each nesting level of
					' ConditionCollection becomes one deeper level of nodes under this rule.
					If validation.ConditionCollection IsNot Nothing Then
						MakeChildNodes(validation.ConditionCollection, pRuleTypeNode, Nothing, Nothing)
					End If
				End If
			End If
		Next

		rootTableNode.Expand()

		ComplexRuleTreeView.EndUpdate()
	End Sub

	''' <summary>
	''' makes child nodes for complex rule tree
	''' </summary>
	Private Sub MakeChildNodes(ByVal ruleCollection As ICFIValidationCollection, ByVal root As TreeNode, ByVal pRule As TreeNode, ByVal child As TreeNode)
		Dim rootnode As TreeNode = root
		Dim pruleNode As TreeNode = pRule
		Dim childNode As TreeNode = child

		' Nested condition rules are filtered only by category; their Enabled flag is not checked,
		' so disabled conditions still appear under their parent.
		For Each rule As ICFIValidation In ruleCollection
			If Not _Presenter.setRuleCategory(rule).Equals(Quarara.Business.Validation.Valsavik.TableNames.Non) Then
				Dim strRuleType As String = [Enum].GetName(rule.TypeID.GetType, rule.TypeID)

				' Each condition gets the same caption, type child and Tag as a top-level rule, so
				' it can be selected for editing or removal in the same way.
				pruleNode = rootnode.Nodes.Add(rule.ColumnName, String.Format("<{0}> {1}: {2}; {3}", rule.ValidationNumber, rule.ColumnName, rule.ValidationDescription, rule.CustomValidationMessage))
				pruleNode.Nodes.Add(strRuleType, strRuleType & ": " & rule.CheckValue)
				pruleNode.Tag = rule

				' The node just added becomes the parent for the next level, and recursion stops
				' at rules whose ConditionCollection is Nothing.
				If Not rule.ConditionCollection Is Nothing Then
					MakeChildNodes(rule.ConditionCollection, pruleNode, childNode, Nothing)
				End If
			End If
		Next
	End Sub

    Private Sub AddValidationButton_Click(sender As Object, e As System.EventArgs) Handles AddValidationButton.Click
        Dim ExcistingPrompt As String = "Would you like to enable an existing validation?"
        Dim ExcistingCaption As String = "Existing Validation?"

        ' The dialog offers only Yes and No, so exactly one of the two presenter handlers below
        ' runs on each click.
        Dim ExcisitingResults As DialogResult = MessageBox.Show(ExcistingPrompt, _
                                                                ExcistingCaption, _
                                                                MessageBoxButtons.YesNo, _
                                                                MessageBoxIcon.Question)

        If ExcisitingResults = Windows.Forms.DialogResult.Yes Then
            _Presenter.OnEnableOptionYesClicked()

        Else
            _Presenter.OnEnableOptionNoClicked()

        End If

    End Sub

    ''' <summary>
    ''' Handles removing validation
    ''' </summary>
    Private Sub RemoveValidationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveValidationButton.Click

        ' The outer Try turns any failure while reading the selection into a "select a validation"
        ' message; a SelectedNode of Nothing makes the Tag access below throw.
        Try
            Dim selectedValidation As ICFIValidation

            If TreeTabControl.SelectedTab.Equals(SingleTabPage) Then
                ' CType yields Nothing when the selected node has no Tag, such as the root, a
                ' category or a check-value node, and the first use of selectedValidation in the
                ' prompt then throws into the outer Catch.
                selectedValidation = CType(SingleRulesTreeView.SelectedNode.Tag, ICFIValidation)
            Else
                selectedValidation = CType(ComplexRuleTreeView.SelectedNode.Tag, ICFIValidation)
            End If
            Dim promptMessage As String = String.Format("Remove Validation:{0}{0}Category Type: {1}{0}Field Name: {2}{0}Description: {3}{0}", _
                                                        Environment.NewLine, _
                                                        [Enum].GetName(selectedValidation.Category.GetType, selectedValidation.Category), _
                                                        selectedValidation.ColumnName, _
                                                        selectedValidation.ValidationDescription)
            Dim caption As String = "Removing Validation:"

            Dim results As DialogResult = MessageBox.Show(promptMessage, _
                                                          caption, _
                                                          MessageBoxButtons.OKCancel, _
                                                          MessageBoxIcon.Question)
            If results = Windows.Forms.DialogResult.OK Then
                ' The inner Try keeps presenter failures out of the outer handler, so they are
                ' reported with their own message under the removal caption instead of as a
                ' missing selection.
                Try
                    _Presenter.RemoveValidation(selectedValidation)
                    ' Only the tree on the visible tab is rebuilt after the removal.
                    If TreeTabControl.SelectedTab.Equals(SingleTabPage) Then
                        FillSingleValidationTree()
                    Else
                        FillComplexValidationTree()
                    End If
                Catch removeEx As Exception
                    MessageBox.Show(removeEx.Message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Catch ex As Exception
            Dim promptMessage As String = "Please select a validation to remove."
            Dim caption As String = "No Validation Selected:"
            MessageBox.Show(promptMessage, caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Handles editing validation
    ''' </summary>
    Private Sub EditValidationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditValidationButton.Click

        ' As with removal, a missing selection throws on SelectedNode.Tag and is reported by the
        ' Catch; a selected node without a Tag is passed to the presenter as Nothing.
        Try
            If TreeTabControl.SelectedTab.Equals(SingleTabPage) Then
                _Presenter.OnEditValidationClicked(CType(SingleRulesTreeView.SelectedNode.Tag, ICFIValidation))
            Else
                _Presenter.OnEditValidationClicked(CType(ComplexRuleTreeView.SelectedNode.Tag, ICFIValidation))
            End If
        Catch ex As Exception
            Dim promptMessage As String = "Please select a validation to edit."
            Dim caption As String = "No Validation Selected:"
            MessageBox.Show(promptMessage, caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
