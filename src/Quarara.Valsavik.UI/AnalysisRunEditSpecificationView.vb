' Lets a user build an analysis run specification by picking a column from a tree of tables, a
' measurement period and a comparator type, then saving or cancelling. Each user choice is
' forwarded to the presenter, and the comparator panel is rebuilt with a sub-view that matches the
' chosen comparator type. The constructor fills all controls first and then restores the
' selections of an existing or partly filled specification, or pushes the default period for a
' blank one. The isLoading flag keeps the combo box handlers quiet until construction finishes. OK
' saves through the presenter and closes the hosting form, while Cancel only closes it.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Analysis
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Core
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms

Public Class AnalysisRunEditSpecificationView
    Inherits Quarara.Core.UI.WinForms.ViewBase

    ''' <summary>
    ''' Created in the constructor; ViewTitle, GetIdValue, the handlers and the comparator sub-views
    ''' all read through it.
    ''' </summary>
    Dim _Presenter As AnalysisRunEditSpecificationPresenter


    Public Overrides ReadOnly Property ViewTitle As String
        Get
            Return _Presenter.ToString()
        End Get
    End Property

    Protected Overrides Function GetIdValue() As Object
        Return _Presenter.GetIdValue()
    End Function

    ''' <summary>
    ''' Stays True until the constructor ends, so SelectedValueChanged events raised by binding
    ''' DataSource and setting SelectedItem reach neither the presenter nor SetComparatorPanel.
    ''' </summary>
    Dim isLoading As Boolean = True

    Public Sub New(controller As IModuleController, specification As IAnalysisRunSpecification)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _Presenter = New AnalysisRunEditSpecificationPresenter(controller, Me, specification)

        ' The combo boxes must be filled before the branches below assign SelectedItem from the
        ' specification.
        FillSpecificationTreeView(specification.ACollection)
        FillMeasurementYearComboBox(controller)
        FillComparatorTypeComboBox()

        If Not specification.IsNew Then
            MeasurementPeriodComboBox.Enabled = True
            ComparatorTypeComboBox.Enabled = True
            ComparatorPanel.Enabled = True

            ComparatorTypeComboBox.SelectedItem = specification.ComparisonTypeID

            ' Selects the period whose year matches; when several periods share that year the last
            ' one wins, and when none match the bound default selection stays.
            For Each period As IPeriod In MeasurementPeriodComboBox.Items
                If period.PeriodYear = specification.MeasurementYear Then
                    MeasurementPeriodComboBox.SelectedItem = period
                End If
            Next
        ElseIf (Not specification.FieldName Is String.Empty) Then
            specification.SetOriginals()

            MeasurementPeriodComboBox.Enabled = True
            ComparatorTypeComboBox.Enabled = True
            ComparatorPanel.Enabled = True

            ComparatorTypeComboBox.SelectedItem = specification.ComparisonTypeID

            For Each period As IPeriod In MeasurementPeriodComboBox.Items
                If period.PeriodYear = specification.MeasurementYear Then
                    MeasurementPeriodComboBox.SelectedItem = period
                End If
            Next
        ElseIf (specification.IsNew) Then
            ' After binding, the selected item is the first in the descending sort, so the latest
            ' period; it is pushed explicitly because isLoading suppressed the change event.
            Dim defaultPeriod As IPeriod = DirectCast(MeasurementPeriodComboBox.SelectedItem, IPeriod)
            _Presenter.OnMeasurementPeriodComboBox_SelectedValueChanged(defaultPeriod)
        End If

        ' Runs in every case, so the panel holds a sub-view even while it is still disabled.
        SetComparatorPanel()

        isLoading = False
    End Sub

    ' Implements ViewBase close operation.
    Public Overrides Sub CloseView()
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Builds a Tables &gt; table &gt; column tree from active columns with TableID of 4 or less;
    ''' tables are keyed by TableName and columns by ColumnName, so a repeated column name within a
    ''' table keeps the first column.
    ''' </summary>
    Friend Sub FillSpecificationTreeView(list As IAppColumns)
        SpecificationTreeView.BeginUpdate()
        SpecificationTreeView.Nodes.Clear()
        Dim tablesNode As TreeNode = SpecificationTreeView.Nodes.Add("Tables")

        For Each column As IAppColumn In list
            Dim tableNode As TreeNode = Nothing
            Dim columnNode As TreeNode = Nothing
            If (column.TableID <= 4) Then
                If column.Active Then
                    If (Not tablesNode.Nodes.ContainsKey(column.TableName)) Then
                        tableNode = tablesNode.Nodes.Add(column.TableName, column.TableName)
                    Else
                        tableNode = tablesNode.Nodes(column.TableName)
                    End If
                    If (Not tableNode.Nodes.ContainsKey(column.ColumnName)) Then
                        columnNode = tableNode.Nodes.Add(column.ColumnName, column.ColumnName)
                        ' Only column nodes carry a Tag, which AfterSelect uses to tell them apart
                        ' from the root and table nodes.
                        columnNode.Tag = column
                    End If
                End If
            End If
        Next

        ' Sorts nodes at every level by their text.
        SpecificationTreeView.Sort()
        tablesNode.Expand()
        SpecificationTreeView.EndUpdate()
    End Sub

    Friend Sub FillMeasurementYearComboBox(controller As IModuleController)
        ' The controller must be a VALSAVIKController; any other IModuleController makes this cast
        ' throw.
        Dim periods As IPeriods = DirectCast(controller, VALSAVIKController).BusinessFacade.GetPeriodsForProject(DirectCast(controller, VALSAVIKController).ProjectID)
        ' Sorted on PeriodYear with the latest year first, so the first item, selected by default
        ' after binding, is the most recent period.
        Dim sortedPeriods As New SortedBindingList(Of IPeriod)(DirectCast(periods, IList(Of IPeriod)))
        sortedPeriods.ApplySort("PeriodYear", System.ComponentModel.ListSortDirection.Descending)
        MeasurementPeriodComboBox.DataSource = sortedPeriods
        MeasurementPeriodComboBox.ValueMember = "PeriodID"
        MeasurementPeriodComboBox.DisplayMember = "PeriodYear"
    End Sub

    Friend Sub FillComparatorTypeComboBox()
        ' Items are the ComparatorType values in declaration order, and the first one becomes the
        ' initial selection.
        ComparatorTypeComboBox.DataSource = [Enum].GetValues(GetType(ComparatorType))
    End Sub

    Private Sub SpecificationTreeView_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles SpecificationTreeView.AfterSelect
        If (Not e.Node.Tag Is Nothing) Then
            FieldNameLabel2.Text = DirectCast(e.Node.Tag, IAppColumn).ColumnName
            ' The label's Tag keeps the AppColumnID alongside the displayed column name.
            FieldNameLabel2.Tag = DirectCast(e.Node.Tag, IAppColumn).AppColumnID
            _Presenter.OnFieldNameSelected(DirectCast(e.Node.Tag, IAppColumn))
            MeasurementPeriodComboBox.Enabled = True
            ComparatorTypeComboBox.Enabled = True
            ComparatorPanel.Enabled = True
            SetComparatorPanel()
        End If
    End Sub

    Private Sub SetComparatorPanel()
        Dim comparatorType As ComparatorType = CType(ComparatorTypeComboBox.SelectedItem, ComparatorType)
        Dim comparatorView As IView = Nothing
        ' The upper bound is Count - 1, so an empty panel gives a zero-length array.
        Dim oldViews(ComparatorPanel.Controls.Count - 1) As Control
        ' Copying first allows Clear to run before disposal; Clear does not dispose the removed
        ' controls, so the loop below does.
        ComparatorPanel.Controls.CopyTo(oldViews, 0)
        ComparatorPanel.Controls.Clear()
        For Each oldView As Control In oldViews
            oldView.Dispose()
        Next
        ' Chooses the sub-view by comparator group: single-value comparisons, range checks and
        ' list checks, each bound to the presenter's Specification.
        Select Case comparatorType
            Case ComparatorType.NotEqualTo,
                ComparatorType.EqualTo,
                ComparatorType.GreaterThan,
                ComparatorType.GreaterThanOrEqualTo,
                ComparatorType.LessThan,
                ComparatorType.LessThanOrEqualTo
                comparatorView = New ValueComparatorTypeView(_Presenter.Specification)
            Case ComparatorType.InRange,
                ComparatorType.NotInRange
                comparatorView = New TextRangeValueComparatorTypeView(_Presenter.Specification)
            Case ComparatorType.InList,
                ComparatorType.NotInList
                comparatorView = New ListComparatorTypeView(_Presenter.Specification)

        End Select

        CType(comparatorView, Control).Dock = DockStyle.Fill
        ComparatorPanel.Controls.Add(CType(comparatorView, Control))
    End Sub

    Friend Sub EnableOkButton()
        OkayButton.Enabled = True
    End Sub

    Private Sub ComparatorTypeComboBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComparatorTypeComboBox.SelectedValueChanged
        If Not isLoading Then
            ' The presenter is updated before the panel is rebuilt, so the new sub-view is built
            ' from the already changed Specification.
            Dim comparatorType As ComparatorType = CType(DirectCast(sender, ComboBox).SelectedItem, ComparatorType)
            _Presenter.OnComparatorTypeComboBox_SelectedValueChanged(comparatorType)
            SetComparatorPanel()
        End If
    End Sub

    Private Sub MeasurementPeriodComboBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles MeasurementPeriodComboBox.SelectedValueChanged
        If Not isLoading Then
            Dim yearMeasured As IPeriod = DirectCast(DirectCast(sender, ComboBox).SelectedItem, IPeriod)
            _Presenter.OnMeasurementPeriodComboBox_SelectedValueChanged(yearMeasured)
        End If
    End Sub

    Private Sub OkayButton_Click(sender As Object, e As EventArgs) Handles OkayButton.Click
        ' OK only acts when the view's direct parent is a Form; otherwise the click does nothing.
        ' It saves first, then raises ViewClosed, then closes the form.
        Dim isWrappedInForm As Boolean = TypeOf Me.Parent Is Form
        If isWrappedInForm Then
            _Presenter.SaveSpecification()
            Me.CloseView()
            DirectCast(Me.Parent, Form).Close()
        End If
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Same parent rule as OK, but it closes without saving the specification.
        Dim isWrappedInForm As Boolean = TypeOf Me.Parent Is Form
        If isWrappedInForm Then
            Me.CloseView()
            DirectCast(Me.Parent, Form).Close()
        End If
    End Sub
End Class
