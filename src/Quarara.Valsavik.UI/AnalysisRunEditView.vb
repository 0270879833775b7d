Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.Analysis


Partial Public Class AnalysisRunEditView
    Inherits ViewBase
    Private Const _PanelLabel As String = "Analysis Run Edit"

#Region " Windows Form Designer generated code "
    Private _Presenter As AnalysisRunEditPresenter = Nothing

    Public Overrides ReadOnly Property ViewTitle() As String
        Get
            ' This depends on _Presenter, which exists only after the constructor has run.
            Return _Presenter.ToString
        End Get
    End Property

    Protected Overrides Function GetIdValue() As Object
        Return _Presenter.GetIdValue
    End Function

    Public ReadOnly Property RunSpecificationList() As ListView
        Get
            Return SpecificationsListView
        End Get
    End Property

    Public ReadOnly Property MainButtonPanel() As OkCancelApplyButtonPanel
        Get
            Return MainOKCancelApplyButtonPanel
        End Get
    End Property

#End Region
    ''' <summary>
    ''' The constructor for the new run view.
    ''' </summary>
    ''' <param name="controller">The parent controller.</param>
    ''' <param name="arun">The new IAnalysisRun object created in the controller.</param>
    ''' <remarks>
    ''' called from the controller 
    ''' </remarks>
    Public Sub New(ByVal controller As IModuleController, ByVal arun As IAnalysisRun)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Instantiate the new presenter
        ' and pass the new run object
        ' as well as the controller and this view.
        _Presenter = New AnalysisRunEditPresenter(controller, Me, arun)


        ' Make sure the OK/Apply/Cancel buttons are
        ' correctly enabled/disabled
        Me.EnableOKApplyButtons(Me._Presenter.IsDirty)

        ' set the radio buttons correctly to their default states
        If arun.IsNew Then
            GrossButton.Checked = True
            AllRadioButton.Checked = True
            ' A new run gets the presenter's setup explicitly because the Checked assignments
            ' above do not reach it.
            _Presenter.NewRun()
        Else
            ' Setting Checked in code does not raise the Click handlers below, so the presenter is
            ' not told about these restored choices. GrossRadio 1 means Gross and 2 means Net. Any
            ' other value leaves both buttons unchecked.
            Select Case _Presenter.GrossRadio
                Case 1
                    GrossButton.Checked = True
                Case 2
                    NetButton.Checked = True
            End Select

            ' AllRadio 1 means All, 2 means Inclusive and 3 means Exclusive. Any other value
            ' leaves no plot basis button checked.
            Select Case _Presenter.AllRadio
                Case 1
                    AllRadioButton.Checked = True
                Case 2
                    InclusiveRadioButton.Checked = True
                Case 3
                    ExclusiveRadioButton.Checked = True
            End Select
        End If

    End Sub
    'Handles when gross radio button is clicked
    Private Sub GrossButton_Click(sender As Object, e As EventArgs) Handles GrossButton.Click
        _Presenter.OnGrossButtonClicked()
    End Sub
    'Handles when the net radio button is clicked
    Private Sub NetButton_Click(sender As Object, e As EventArgs) Handles NetButton.Click
        _Presenter.OnNetButtonClicked()
    End Sub
    'Handles when the All plots button is clicked
    Private Sub AllButton_Click(sender As Object, e As EventArgs) Handles AllRadioButton.Click
        _Presenter.OnAllButtonClicked()
    End Sub
    'Handles when the inclusive button is clicked
    Private Sub InclusiveButton_Click(sender As Object, e As EventArgs) Handles InclusiveRadioButton.Click
        _Presenter.OnInclusiveButtonClicked()
    End Sub
    'Handles when the exclusive button is clicked
    Private Sub ExclusiveButton_Click(sender As Object, e As EventArgs) Handles ExclusiveRadioButton.Click
        _Presenter.OnExclusiveButtonClicked()
    End Sub
    ''' <summary>
    ''' If the current principal changes, then pass the change on to the presenter
    ''' </summary>
    ''' <param name="sender">The System Supplied Object</param>
    ''' <param name="e">A system supplied Windows.Forms event</param>
    Private Sub AnalysisRunEditView_CurrentPrincipalChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CurrentPrincipalChanged
        _Presenter.OnCurrentPrincipalChanged(sender, e)
    End Sub
    ''' <summary>
    ''' The view must be able to close itself at the request of the presenter.
    ''' </summary>
    ''' <remarks>
    ''' This function raises the OnViewClosed event
    ''' and requests that the current View be closed.
    ''' </remarks>
    Public Overrides Sub CloseView()
        ' This only raises the closed event. The hosting form is closed separately by the caller.
        OnViewClosed(Me, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' enables the OK and Apply buttons
    ''' </summary>
    ''' <param name="enable">If True, enables the OK and Apply buttons</param>
    ''' <remarks></remarks>
    Friend Sub EnableOKApplyButtons(ByVal enable As Boolean)
        MainButtonPanel.EnableOKApplyButtons(enable)
    End Sub

    Friend Sub PlotListInformation(ByVal plotlist As IPlotNumberList, ByVal listvaluemember As String, ByVal listdisplaymember As String)
        ' The plot list must also implement IList, or this cast fails.
        PlotListSelectorPanel.SourceListDataSource = CType(plotlist, System.Collections.IList)
        PlotListSelectorPanel.UseAutoComplete = True
        PlotListSelectorPanel.ValueMember = listvaluemember
        PlotListSelectorPanel.DisplayMember = listdisplaymember
        PlotListSelectorPanel.UpdatePanel()
    End Sub

    ''' <summary>
    ''' Each entry must parse as an integer, or CInt throws. Matching items move from the source
    ''' list to the selected list. This must run after PlotListInformation has filled the source
    ''' list; with an empty source list nothing moves.
    ''' </summary>
    Friend Sub OldPlotListInformation(ByVal plotlist As System.Collections.IList)
        Dim newplotlist As System.Collections.IList = PlotListSelectorPanel.SourceList

        For Each item As String In plotlist
            If PlotListSelectorPanel.SourceList.Count > 0 Then
                For Each i As IPlotNumberListItem In PlotListSelectorPanel.SourceList
                    If CInt(item) = i.PlotNumber Then
                        PlotListSelectorPanel.SelectedList.Add(i)
                    End If
                Next
                ' Once an item leaves the source list, a repeated plot number in plotlist finds no
                ' match, so the item is never selected twice.
                For Each i As IPlotNumberListItem In PlotListSelectorPanel.SelectedList
                    If PlotListSelectorPanel.SourceList.Contains(i) Then
                        PlotListSelectorPanel.SourceList.Remove(i)
                    End If
                Next

            End If

        Next
        PlotListSelectorPanel.UpdatePanel()
    End Sub

    ''' <summary>
    ''' This joins the selected plot numbers in list order with commas and no spaces. For example,
    ''' plots 12, 7 and 30 become "12,7,30", and an empty selection sends an empty string. The flag
    ''' b keeps a separator off the front.
    ''' </summary>
    Private Sub SourceListChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlotListSelectorPanel.ListChanged
        Dim b As Boolean = True
        Dim selectedlist As System.Collections.IList = PlotListSelectorPanel.SelectedList

        Dim info As String = String.Empty
        For Each pl As Quarara.Business.Valsavik.Inventory.IPlotNumberListItem In selectedlist
            If b Then
                info = CStr(pl.PlotNumber)
            Else
                info = info & "," & CStr(pl.PlotNumber)
            End If
            b = False
        Next

        _Presenter.OnSourceListChanged(info)
    End Sub
    ''' <summary>
    ''' The list is rebuilt from scratch each time. Each row's Tag holds its specification, and the
    ''' edit, remove and double-click handlers read the specification back from there. The
    ''' comparator column shows the raw ComparisonTypeID.
    ''' </summary>
    Friend Sub SpecificationsListLoad( _
    ByVal specList As Quarara.Business.Valsavik.Analysis.IAnalysisRunSpecifications)
        SpecificationsListView.Items.Clear()
        Dim listViewItem As ListViewItem

        For Each runSpecification As Quarara.Business.Valsavik.Analysis.IAnalysisRunSpecification In specList
            listViewItem = New ListViewItem(runSpecification.MeasurementYear.ToString)
            listViewItem.SubItems.Add(runSpecification.FieldName)
            listViewItem.SubItems.Add(runSpecification.ComparisonTypeID.ToString)
            listViewItem.SubItems.Add(runSpecification.ValueSet.ToString)
            listViewItem.Tag = runSpecification
            SpecificationsListView.Items.Add(listViewItem)
        Next
        SpecificationListCount()
    End Sub

    Private Sub SpecificationListCount()
        ' Exactly one item gives "1 Specification"; zero or several give, for example, "0
        ' Specifications".
        If SpecificationsListView.Items.Count.Equals(1) Then
            ' One item only
            SpecificationCount.Text = _
            SpecificationsListView.Items.Count & " Specification"
        Else
            ' Anything but one item
            SpecificationCount.Text = _
            SpecificationsListView.Items.Count & " Specifications"
        End If
    End Sub

    Private Sub MainButtonPanel_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles MainOKCancelApplyButtonPanel.ButtonClick
        ' This gets a boolean saying whether
        ' this view is in the context of a dialog.
        ' If it's not,
        ' then we do not attempt to close it or alter the
        ' dialog result.
        Dim IsInDialog As Boolean = _
            TypeOf Me.Parent Is Form

        ' Each button acts only when the view is hosted directly in a Form. In any other host, OK,
        ' Cancel and Apply do nothing, and that includes not saving.
        Select Case CType(sender, OkCancelApplyButtonPanel).ButtonPressed
            Case OkCancelApplyButtonPanel.PressedButton.OK
                If IsInDialog Then
                    ' The run is saved before the dialog result is set: under Mono, setting it
                    ' raises FormClosing at once, and that reloads the run list.
                    _Presenter.SaveRun()
                    ParentForm.DialogResult = DialogResult.OK
                    CloseView()
                    CType(Parent, Form).Close()

                End If
            Case OkCancelApplyButtonPanel.PressedButton.Cancel
                If IsInDialog Then
                    ParentForm.DialogResult = DialogResult.Cancel

                    CloseView()
                    CType(Parent, Form).Close()
                End If
            Case OkCancelApplyButtonPanel.PressedButton.Apply
                If IsInDialog Then
                    ' Resetting the result to None keeps a modal parent open after Apply.
                    ' Afterwards the OK and Apply buttons follow whatever dirty state the
                    ' presenter reports after saving.
                    ParentForm.DialogResult = DialogResult.None
                    _Presenter.SaveRun()
                    EnableOKApplyButtons(_Presenter.IsDirty)
                End If
        End Select
    End Sub

    Private Sub SpecificationAddButton_Click(sender As Object, e As EventArgs) Handles SpecificationAddButton.Click
        _Presenter.OnSpecificationAddButtonClicked()
    End Sub

    Private Sub SpecificationEditButton_Click(sender As Object, e As EventArgs) Handles SpecificationEditButton.Click
        ' MultiSelect is off, so the count is 0 or 1, and 0 means nothing is picked.
        If RunSpecificationList.SelectedItems.Count.Equals(1) Then
            _Presenter.OnListItemSelected(CType(RunSpecificationList.SelectedItems(0).Tag, Business.Valsavik.Analysis.IAnalysisRunSpecification))
        Else
            MessageBox.Show("Must pick a specification to edit.", _
                "Editing Specification: Error", _
                MessageBoxButtons.OK)
        End If
    End Sub

    Private Sub SpecificationRemoveButton_Click(sender As Object, e As EventArgs) Handles SpecificationRemoveButton.Click
        Dim msgText As String = String.Empty
        Dim noItemText As String = String.Empty
        Dim captionText As String = "Removing Analysis Specification"
        If RunSpecificationList.SelectedItems.Count.Equals(1) Then
            msgText = String.Format( _
                "Remove specification:{0}Period Year: {1}{0}Field Name: {2}{0}", _
                Environment.NewLine, _
                CType(RunSpecificationList.SelectedItems(0).Tag, Business.Valsavik.Analysis.IAnalysisRunSpecification).MeasurementYear, _
                CType(RunSpecificationList.SelectedItems(0).Tag, Business.Valsavik.Analysis.IAnalysisRunSpecification).FieldName)
            'pops message asking if the user is sure they want to remove the specification
            'if they hit ok, the presenter removes it
            If MessageBox.Show(msgText, _
                captionText, _
                MessageBoxButtons.OKCancel, _
                MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                _Presenter.OnSpecificationRemoveButtonClicked(CType(RunSpecificationList.SelectedItems(0).Tag, Business.Valsavik.Analysis.IAnalysisRunSpecification))
            End If
        Else
            MessageBox.Show("Must pick a specification to remove.", _
                "Specification Removal: Error", _
                MessageBoxButtons.OK)
        End If
    End Sub

    Private Sub SpecificationsListView_DoubleClick(sender As Object, e As EventArgs) Handles SpecificationsListView.DoubleClick
        If CType(sender, Windows.Forms.ListView).SelectedItems.Count > 0 Then
            _Presenter.OnListItemSelected(CType(CType(sender, Windows.Forms.ListView).SelectedItems(0).Tag, Business.Valsavik.Analysis.IAnalysisRunSpecification))
        End If
    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click

    End Sub

    Private Sub Label7_Click(sender As Object, e As EventArgs) Handles Label7.Click

    End Sub

    Private Sub Label8_Click(sender As Object, e As EventArgs) Handles Label8.Click

    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

    End Sub
End Class
