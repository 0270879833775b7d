''' <summary>
''' A two-list picker control that moves items between a source list and a selected list, using
''' buttons, double-clicks or an item's display text typed into a text box. Three ArrayLists hold
''' the state: a reference to the list given as data source (kept for Restore), the items still
''' available, and the items chosen. Each move handler edits these lists, then calls UpdatePanel to
''' rebind both list boxes, refresh autocomplete and recompute which buttons are enabled, and only
''' then raises ListChanged, and only if something moved. Focus, selection and text events keep each
''' side's typed text and list-box selection from applying at once, and re-evaluate the buttons.
''' DisplayMember and ValueMember must be set before UpdatePanel shows any items.
''' </summary>
Public Class ListSelectorPanel

    ''' <summary>
    ''' Raised after the panel has been redrawn, so handlers already see the updated SourceList and
    ''' SelectedList.
    ''' </summary>
    Public Event ListChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Property SourceLabelText() As String
        Get
            Return SourceListLabel.Text
        End Get
        Set(value As String)
            SourceListLabel.Text = value
        End Set
    End Property

    Public Property SelectedLabelText() As String
        Get
            Return SelectedListLabel.Text
        End Get
        Set(value As String)
            SelectedListLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Snapshot used by Restore, the items still available, and the items chosen; the constructor
    ''' replaces all three with empty ArrayLists.
    ''' </summary>
    Private _OriginalList As IList = Nothing
    Private _SourceList As IList = Nothing
    Private _SelectedList As IList = Nothing

    ''' <summary>
    ''' The getter reads the list box binding, which after UpdatePanel is the internal source list,
    ''' not the list that was assigned.
    ''' </summary>
    Public Property SourceListDataSource() As IList
        Get
            Return DirectCast(SourceListListBox.DataSource, IList)
        End Get
        Set(value As IList)
            ' Nothing leaves every list unchanged.
            If value Is Nothing Then
                Return
            Else
                ' Keeps the caller's list object itself, so Restore reloads whatever that list
                ' holds when Restore is clicked.
                _OriginalList = value

                Dim aObject As Object
                ' Items are appended to whatever the source list already holds, and nothing is
                ' redrawn until UpdatePanel is called.
                For Each aObject In value
                    _SourceList.Add(aObject)
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property name read on each item for its value binding; while it or DisplayMember is empty,
    ''' UpdatePanel does not rebind either list box.
    ''' </summary>
    Private _ValueMember As String = String.Empty
    Public Property ValueMember() As String
        Get
            Return _ValueMember
        End Get
        Set(value As String)
            _ValueMember = value
        End Set
    End Property

    ''' <summary>
    ''' Property name read on each item through CallByName, both for the list box text and for
    ''' matching typed text, so every item must expose a readable property of this name.
    ''' </summary>
    Private _DisplayMember As String = String.Empty
    Public Property DisplayMember() As String
        Get
            Return _DisplayMember
        End Get
        Set(value As String)
            _DisplayMember = value
        End Set
    End Property

    ''' <summary>
    ''' Takes effect at the next UpdatePanel or button update, because setting it refreshes nothing
    ''' by itself.
    ''' </summary>
    Private _UseAutoComplete As Boolean = False
    Public Property UseAutoComplete() As Boolean
        Set(value As Boolean)
            _UseAutoComplete = value
        End Set
        Get
            Return _UseAutoComplete
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list the handlers edit, so changes made through it show only after the next
    ''' UpdatePanel.
    ''' </summary>
    Public ReadOnly Property SourceList() As IList
        Get
            Return _SourceList
        End Get
    End Property

    Public ReadOnly Property SelectedList() As IList
        Get
            Return _SelectedList
        End Get
    End Property

    Public Property MoveAllRightButtonImage() As Image
        Get
            Return MoveAllRightButton.Image
        End Get
        Set(value As Image)
            MoveAllRightButton.Image = value
        End Set
    End Property

    Public Property MoveSelectedRightButtonImage() As Image
        Get
            Return MoveSelectedRightButton.Image
        End Get
        Set(value As Image)
            MoveSelectedRightButton.Image = value
        End Set
    End Property

    Public Property MoveSelectedLeftButtonImage() As Image
        Get
            Return MoveSelectedLeftButton.Image
        End Get
        Set(value As Image)
            MoveSelectedLeftButton.Image = value
        End Set
    End Property

    Public Property MoveAllLeftButtonImage() As Image
        Get
            Return MoveAllLeftButton.Image
        End Get
        Set(value As Image)
            MoveAllLeftButton.Image = value
        End Set
    End Property

    Public Property RestoreButtonImage() As Image
        Get
            Return RestoreButton.Image
        End Get
        Set(value As Image)
            RestoreButton.Image = value
        End Set
    End Property

    ''' <summary>
    ''' The lists must exist before UpdateTransferButtons runs, because it reads SourceList.Count
    ''' and SelectedList.Count.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        'Instantiate Lists
        _OriginalList = New ArrayList
        _SourceList = New ArrayList
        _SelectedList = New ArrayList

        ' The selected list starts empty, so its list box and remove text box start disabled until
        ' UpdateSelectedListListBox enables them.
        SingleRemoveTextBox.Enabled = False
        SelectedListListBox.Enabled = False

        SourceListListBox.SelectedItem = Nothing
        SelectedListListBox.SelectedItem = Nothing

        UpdateTransferButtons()
    End Sub

    Public Sub UpdatePanel()
        ' Autocomplete entries are rebuilt before the list box is rebound; both need
        ' DisplayMember, and the source side also needs a source list.
        If Not SourceList Is Nothing AndAlso Not String.IsNullOrEmpty(ValueMember) AndAlso Not String.IsNullOrEmpty(DisplayMember) Then UpdateSingleAddTextBoxAutoComplete() : UpdateSourceListListBox()
        ' Button states are recomputed even when the members are unset and the list boxes were
        ' left unbound.
        If Not String.IsNullOrEmpty(ValueMember) AndAlso Not String.IsNullOrEmpty(DisplayMember) Then UpdateSingleRemoveTextBoxAutoComplete() : UpdateSelectedListListBox()
        UpdateTransferButtons()
    End Sub

    Private Sub UpdateSourceListListBox()
        SourceListListBox.BeginUpdate()
        ' An empty list unbinds the list box and disables it together with its text box, so there
        ' is nothing to pick or type.
        If _SourceList.Count > 0 Then
            ' Clearing first forces a rebind; assigning the same list again would not show items
            ' added or removed since the last binding. Refreshing the list's binding first clears
            ' the selected position Mono would otherwise select again, which may be past the end.
            CType(SourceListListBox.BindingContext(SourceList), CurrencyManager).Refresh()
            SourceListListBox.DataSource = Nothing
            SourceListListBox.DataSource = SourceList
            SourceListListBox.DisplayMember = DisplayMember
            SourceListListBox.ValueMember = ValueMember
            SourceListListBox.Enabled = True
            SingleAddTextBox.Enabled = True
        Else
            SourceListListBox.DataSource = Nothing
            SourceListListBox.Enabled = False
            SingleAddTextBox.Enabled = False
        End If

        ' Clears the selection the rebind may leave behind, so after every update no item starts
        ' selected and the move-selected button stays off until the user picks one.
        SourceListListBox.SelectedItem = Nothing
        SourceListListBox.EndUpdate()
    End Sub

    ''' <summary>
    ''' Same steps as UpdateSourceListListBox for the selected side; the same clearing and
    ''' refreshing order applies here.
    ''' </summary>
    Private Sub UpdateSelectedListListBox()
        SelectedListListBox.BeginUpdate()
        If _SelectedList.Count > 0 Then
            CType(SelectedListListBox.BindingContext(_SelectedList), CurrencyManager).Refresh()
            SelectedListListBox.DataSource = Nothing
            SelectedListListBox.DataSource = _SelectedList
            SelectedListListBox.DisplayMember = _DisplayMember
            SelectedListListBox.ValueMember = _ValueMember
            SelectedListListBox.Enabled = True
            SingleRemoveTextBox.Enabled = True
        Else
            SelectedListListBox.DataSource = Nothing
            SelectedListListBox.Enabled = False
            SingleRemoveTextBox.Enabled = False
        End If

        SelectedListListBox.SelectedItem = Nothing
        SelectedListListBox.EndUpdate()
    End Sub

    ''' <summary>
    ''' Clearing before adding keeps entries for items that have since moved out of the list from
    ''' being offered again.
    ''' </summary>
    Private Sub UpdateSingleAddTextBoxAutoComplete()
        If _UseAutoComplete Then
            SingleAddTextBox.AutoCompleteCustomSource.Clear()
            SingleAddTextBox.AutoCompleteCustomSource.AddRange(BuildAutoCompleteList(SourceList))
        End If
    End Sub

    Private Sub UpdateSingleRemoveTextBoxAutoComplete()
        If UseAutoComplete Then
            SingleRemoveTextBox.AutoCompleteCustomSource.Clear()
            SingleRemoveTextBox.AutoCompleteCustomSource.AddRange(BuildAutoCompleteList(SelectedList))
        End If
    End Sub

    ''' <summary>
    ''' Called after every list change, focus change, selection change and keystroke.
    ''' </summary>
    Private Sub UpdateTransferButtons()
        ' Move-all needs a non-empty list, no focus in that side's text box and fewer than two
        ' selected items; for example, with three items and two selected, move-all is off while
        ' move-selected is on.
        MoveAllRightButton.Enabled = SourceList.Count > 0 AndAlso Not SingleAddTextBox.ContainsFocus AndAlso SourceListListBox.SelectedItems.Count() < 2
        MoveAllLeftButton.Enabled = SelectedList.Count > 0 AndAlso Not SingleRemoveTextBox.ContainsFocus AndAlso SelectedListListBox.SelectedItems.Count() < 2

        ' While a text box has focus, its move button is enabled only when the typed text exactly
        ' equals one item's display text; otherwise, only when one to Count items are selected in
        ' the list box.
        If UseAutoComplete Then
            If SingleAddTextBox.ContainsFocus Then
                ' Relies on the custom source being current, which UpdatePanel keeps it.
                MoveSelectedRightButton.Enabled = SingleAddTextBox.AutoCompleteCustomSource.Contains(SingleAddTextBox.Text)
            Else
                MoveSelectedRightButton.Enabled = SourceListListBox.SelectedItems.Count() <= SourceList.Count AndAlso SourceListListBox.SelectedItems.Count() > 0
            End If
            If SingleRemoveTextBox.ContainsFocus Then
                MoveSelectedLeftButton.Enabled = SingleRemoveTextBox.AutoCompleteCustomSource.Contains(SingleRemoveTextBox.Text)
            Else
                MoveSelectedLeftButton.Enabled = SelectedListListBox.SelectedItems.Count() <= SelectedList.Count AndAlso SelectedListListBox.SelectedItems.Count() > 0
            End If
        Else
            If SingleAddTextBox.ContainsFocus Then
                ' Without autocomplete the typed text is compared with the display text of the
                ' items, as the move itself does.
                MoveSelectedRightButton.Enabled = BuildAutoCompleteList(SourceList).Contains(SingleAddTextBox.Text)
            Else
                MoveSelectedRightButton.Enabled = SourceListListBox.SelectedItems.Count() <= SourceList.Count AndAlso SourceListListBox.SelectedItems.Count() > 0
            End If
            If SingleRemoveTextBox.ContainsFocus Then
                MoveSelectedLeftButton.Enabled = BuildAutoCompleteList(SelectedList).Contains(SingleRemoveTextBox.Text)
            Else
                MoveSelectedLeftButton.Enabled = SelectedListListBox.SelectedItems.Count() <= SelectedList.Count AndAlso SelectedListListBox.SelectedItems.Count() > 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the DisplayMember property of each item in list order; items whose Name values are
    ''' "Red" and "Blue", with DisplayMember "Name", give {"Red", "Blue"}.
    ''' </summary>
    Private Function BuildAutoCompleteList(ByVal items As IList) As String()
        Dim Builder As New List(Of String)
        ' With no DisplayMember the result is empty, so typed text matches nothing and the move
        ' buttons stay off while a text box has focus.
        If Not String.IsNullOrEmpty(DisplayMember) Then
            For I As Integer = 0 To items.Count - 1
                ' Each display value is one entry, also one that contains a comma.
                Builder.Add(CStr(CallByName(items(I), DisplayMember, Microsoft.VisualBasic.CallType.Get)))
            Next
        End If

        Return Builder.ToArray
    End Function

    Private Sub AddAllButton_Click(sender As Object, e As EventArgs) Handles MoveAllRightButton.Click
        Dim anObject As Object
        Dim notify As Boolean = False
        For Each anObject In _SourceList
            ' Items already chosen are not added twice, yet the source is cleared afterward, so
            ' they leave the source all the same.
            If Not _SelectedList.Contains(anObject) Then
                _SelectedList.Add(anObject)
                notify = True
            End If
        Next
        _SourceList.Clear()
        UpdatePanel()
        ' ListChanged is raised only when at least one item was actually added.
        If notify Then OnListChanged()
    End Sub

    Private Sub AddSelectedButton_Click(sender As Object, e As EventArgs) Handles MoveSelectedRightButton.Click
        Dim notify As Boolean = False
        If SingleAddTextBox.TextLength > 0 Then
            Dim anObject As Object
            For Each anObject In _SourceList
                ' Only the first item whose display text equals the typed text moves; the
                ' comparison is case-sensitive.
                If CallByName(anObject, DisplayMember, Microsoft.VisualBasic.CallType.Get).ToString.Equals(SingleAddTextBox.Text) Then
                    _SelectedList.Add(anObject)
                    _SourceList.Remove(anObject)
                    SingleAddTextBox.Text = String.Empty
                    notify = True
                    ' Leaving the loop straight after the Remove is needed because an ArrayList
                    ' enumerator throws once its list is modified.
                    Exit For
                End If
            Next
        Else
            Dim anObject As Object
            ' Selected items already in the chosen list are neither added again nor taken out of
            ' the source.
            For Each anObject In SourceListListBox.SelectedItems
                If Not _SelectedList.Contains(anObject) Then
                    _SelectedList.Add(anObject)
                    _SourceList.Remove(anObject)
                    notify = True
                End If
            Next
        End If

        UpdatePanel()
        If notify Then OnListChanged()
    End Sub

    Private Sub SourceListListBox_DoubleClick(sender As Object, e As EventArgs) Handles SourceListListBox.DoubleClick
        Dim notify As Boolean = False
        ' If text has been typed, a double-click only clears it and moves nothing; a second
        ' double-click then moves the selected items.
        If SingleAddTextBox.TextLength > 0 Then
            SingleAddTextBox.Text = String.Empty
        Else
            Dim selectedObject As Object
            For Each selectedObject In SourceListListBox.SelectedItems
                If Not _SelectedList.Contains(selectedObject) Then
                    _SelectedList.Add(selectedObject)
                    _SourceList.Remove(selectedObject)
                    notify = True
                End If
            Next
        End If

        UpdatePanel()
        If notify Then OnListChanged()
    End Sub

    Private Sub RemoveSelectedButton_Click(sender As Object, e As EventArgs) Handles MoveSelectedLeftButton.Click
        Dim notify As Boolean = False
        ' Mirror of AddSelectedButton_Click for the chosen side, and the same first-match and
        ' leave-the-loop rules apply.
        If SingleRemoveTextBox.TextLength > 0 Then
            Dim anObject As Object
            For Each anObject In _SelectedList
                If CallByName(anObject, DisplayMember, Microsoft.VisualBasic.CallType.Get).ToString.Equals(SingleRemoveTextBox.Text) Then
                    _SourceList.Add(anObject)
                    _SelectedList.Remove(anObject)
                    SingleRemoveTextBox.Text = String.Empty
                    notify = True
                    Exit For
                End If
            Next
        Else
            Dim anObject As Object
            ' Every selected item moves without a Contains check, so notify is set whenever
            ' anything is selected.
            For Each anObject In SelectedListListBox.SelectedItems
                _SourceList.Add(anObject)
                _SelectedList.Remove(anObject)
                notify = True
            Next
        End If

        UpdatePanel()
        If notify Then OnListChanged()
    End Sub

    Private Sub SelectedListListBox_DoubleClick(sender As Object, e As EventArgs) Handles SelectedListListBox.DoubleClick
        Dim notify As Boolean = False
        ' As with the source side, typed text is cleared first and nothing moves on that
        ' double-click.
        If SingleRemoveTextBox.TextLength > 0 Then
            SingleRemoveTextBox.Text = String.Empty
        Else
            Dim anObject As Object
            For Each anObject In SelectedListListBox.SelectedItems
                _SourceList.Add(anObject)
                _SelectedList.Remove(anObject)
                notify = True
            Next
        End If

        UpdatePanel()
        If notify Then OnListChanged()
    End Sub

    Private Sub RemoveAllButton_Click(sender As Object, e As EventArgs) Handles MoveAllLeftButton.Click
        Dim notify As Boolean = False
        Dim anObject As Object
        For Each anObject In _SelectedList
            ' Items the source already holds are skipped, but the chosen list is still cleared in
            ' full.
            If Not _SourceList.Contains(anObject) Then
                _SourceList.Add(anObject)
                notify = True
            End If
        Next
        _SelectedList.Clear()
        UpdatePanel()
        If notify Then OnListChanged()
    End Sub

    Private Sub RestoreButton_Click(sender As Object, e As EventArgs) Handles RestoreButton.Click
        ' Both lists are emptied before the snapshot is copied back, so afterward every original
        ' item is in the source and nothing is chosen; with three original items and one chosen,
        ' the result is three in the source and none chosen.
        _SelectedList.Clear()
        _SourceList.Clear()

        Dim notify As Boolean = False
        Dim anObject As Object
        ' ListChanged is raised whenever the snapshot has at least one item, even if the lists
        ' already matched it; with no data source ever set, Restore empties both lists and raises
        ' nothing.
        For Each anObject In _OriginalList
            _SourceList.Add(anObject)
            notify = True
        Next

        UpdatePanel()
        If notify Then OnListChanged()
    End Sub

    ''' <summary>
    ''' Clearing the list box selection makes a move act on the typed text rather than on selected
    ''' items.
    ''' </summary>
    Private Sub SingleAddTextBox_GotFocus(sender As Object, e As EventArgs) Handles SingleAddTextBox.GotFocus
        SourceListListBox.SelectedItem = Nothing
        UpdateTransferButtons()
    End Sub

    Private Sub SingleRemoveTextBox_GotFocus(sender As Object, e As EventArgs) Handles SingleRemoveTextBox.GotFocus
        SelectedListListBox.SelectedItem = Nothing
        UpdateTransferButtons()
    End Sub
    ''' <summary>
    ''' Re-evaluates the move buttons on each keystroke, so the typed text is matched against the
    ''' items as it changes.
    ''' </summary>
    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SingleAddTextBox.TextChanged, SingleRemoveTextBox.TextChanged
        UpdateTransferButtons()
    End Sub

    ''' <summary>
    ''' Clears the other side's selection, so only one list box has items selected at a time.
    ''' </summary>
    Private Sub SourceListListBox_GotFocus(sender As Object, e As EventArgs) Handles SourceListListBox.GotFocus
        SelectedListListBox.SelectedItem = Nothing
        UpdateTransferButtons()
    End Sub

    ''' <summary>
    ''' Picking in the list box clears typed text, so the selection, not the text, decides what
    ''' moves.
    ''' </summary>
    Private Sub SourceListListBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles SourceListListBox.SelectedValueChanged
        If SingleAddTextBox.TextLength > 0 Then SingleAddTextBox.Text = String.Empty
        UpdateTransferButtons()
    End Sub

    Private Sub SelectedListListBox_GotFocus(sender As Object, e As EventArgs) Handles SelectedListListBox.GotFocus
        SourceListListBox.SelectedItem = Nothing
        UpdateTransferButtons()
    End Sub

    Private Sub SelectedListListBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles SelectedListListBox.SelectedValueChanged
        If SingleRemoveTextBox.TextLength > 0 Then SingleRemoveTextBox.Text = String.Empty
        UpdateTransferButtons()
    End Sub

    ''' <summary>
    ''' Always passes this panel as the sender, with empty event arguments.
    ''' </summary>
    Private Sub OnListChanged()
        RaiseEvent ListChanged(Me, New EventArgs)
    End Sub

End Class
