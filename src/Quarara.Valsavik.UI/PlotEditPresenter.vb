''' <summary>
''' Binds one inventory plot to its edit view and hosts child editors for the plot's trees and regen
''' items in side panels. The constructor wires the bindings and list views, adds the measurement
''' tab, and then sets the OK and Apply buttons from the plot's dirty flag. The plot's DataChanged
''' event keeps those buttons in step after that. Each child editor is docked into a data panel, and
''' its ViewClosed event merges the edited item back into the plot's collection, rebuilds the list
''' and disposes the panel. Saving goes through SavePlot, whose failure flag lets OK keep the view
''' open, and closing a dirty view prompts the user to save.
''' </summary>
Public Class PlotEditPresenter
    Inherits Quarara.Core.UI.PresenterBase


#Region " Variable Definitions "
    ''' <summary>
    ''' Declared WithEvents so OnClosePanel can handle the view's ViewClosed event through a Handles
    ''' clause.
    ''' </summary>
    Private WithEvents _View As PlotEditView = Nothing
    ''' <summary>
    ''' Declared WithEvents so that every DataChanged raised by the plot reaches OnPlotDataChanged;
    ''' this same object is also exposed as MeasurementRecord.
    ''' </summary>
    Private WithEvents _Plot As Business.Valsavik.Inventory.IPlot = Nothing
    Private _BusObjectService As Business.Valsavik.IValsavikBusinessFacade = Nothing
    Private _ViewIsLoading As Boolean = False
    ''' <summary>
    ''' Set by SavePlot when the database rejects a save, and read by OnOKClicked to decide whether
    ''' the view may close.
    ''' </summary>
    Private _LastSaveFailed As Boolean = False
    ''' <summary>
    ''' The logger is named after this class, so regen retrieval, creation and deletion errors are
    ''' logged under the presenter's type.
    ''' </summary>
    Private Logger As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
#End Region

#Region " Public Functions & Properties "
    Public ReadOnly Property MeasurementRecord As Business.Valsavik.IMeasurementRecord
        Get
            ' Returns the plot object itself, seen as a measurement record, and not a separate
            ' record.
            Return _Plot
        End Get
    End Property

    Public Overrides Function GetIdValue() As Object
        ' The presenter takes its identity from the plot ID, so two presenters for the same plot
        ' report the same ID.
        Return _Plot.PlotID
    End Function

    Public Sub OnClosePanel() Handles _View.ViewClosed
        ' Only a dirty plot triggers the save prompt; a clean plot closes silently.
        If _Plot.IsDirty Then
            UnsavedDataWarning()
        End If
    End Sub

    Private Sub OnPlotDataChanged() Handles _Plot.DataChanged
        ' Each change re-reads IsDirty, so editing a bound field that marks the plot dirty enables
        ' both OK and Apply.
        EnableOKApplyButtons(_Plot.IsDirty)
    End Sub

    Public Sub New(ByVal controller As Core.UI.IModuleController, ByVal view As PlotEditView, ByVal aPlot As Business.Valsavik.Inventory.IPlot)
        ' The base constructor must run first because it supplies ModuleController, which the cast
        ' below and every child view depend on.
        MyBase.New(controller)
        _View = view
        ' The module controller must be a VALSAVIKController, or this cast throws and the presenter
        ' cannot be built.
        _BusObjectService = CType(ModuleController, VALSAVIKController).BusinessFacade
        _Plot = aPlot
        _ViewIsLoading = True

        ' Bindings and lists are set up before the measurement tab, and the buttons are set only
        ' afterwards, so their first state reflects the plot after binding.
        SetupForm()
        CreateMeasurementSection()

        _ViewIsLoading = False

        EnableOKApplyButtons(_Plot.IsDirty)
    End Sub

    Public Overrides Function ToString() As String
        ' A plot whose PlotNumber is 12 displays as "Plot Number 12".
        Return String.Format("Plot Number {0}", _Plot.PlotNumber)
    End Function

    Friend Sub OnCurrentPrincipalChanged(sender As Object, e As EventArgs)

    End Sub
#End Region

#Region "Subview management"
    Private Sub AddTreeDataPanel(treepanel As Quarara.Core.UI.IView)
        ' The close handler is attached before the panel is shown, so closing the editor always
        ' merges its tree back. The panel must be a UserControl, or the casts below throw.
        AddHandler treepanel.ViewClosed, AddressOf CloseTreeDataPanel
        ' The editor takes the host panel's background so it blends into the view.
        CType(treepanel, System.Windows.Forms.UserControl).BackColor = _View.TreeDataPanel.BackColor
        _View.TreeDataPanel.Controls.Add(CType(treepanel, System.Windows.Forms.Control))
        ShowTreeDataPanel(treepanel)
    End Sub

    Private Sub ShowTreeDataPanel(treepanel As Quarara.Core.UI.IView)
        ' Fill docking plus BringToFront makes the newest editor cover any other control still in
        ' the panel.
        CType(treepanel, System.Windows.Forms.UserControl).Dock = DockStyle.Fill
        CType(treepanel, System.Windows.Forms.UserControl).Visible = True
        CType(treepanel, System.Windows.Forms.UserControl).BringToFront()
    End Sub

    Private Sub CloseTreeDataPanel(sender As Object, e As EventArgs)
        ' The sender must be a TreeEditView; the casts below throw for any other view.
        Dim ctrl As Quarara.Core.UI.IView = CType(sender, Quarara.Core.UI.IView)

        ' The handler is detached first, so a later close of the same control cannot run the merge
        ' twice.
        RemoveHandler ctrl.ViewClosed, AddressOf CloseTreeDataPanel
        CType(ctrl, System.Windows.Forms.UserControl).Visible = False
        ' A tree still flagged new is not merged, so an added tree that was never saved does not
        ' appear in the list. A saved tree that is missing from PlotTrees is added, an existing
        ' one is updated only if the editor reports edits, and otherwise nothing changes.
        If Not CType(CType(ctrl, TreeEditView).EditedTree, Business.Valsavik.IMeasurementRecord).IsNew Then
            If Not _Plot.PlotTrees.ContainsKey(CType(ctrl, TreeEditView).EditedTree.TreeID) Then
                _Plot.PlotTrees.AddPlotTree(CType(ctrl, TreeEditView).EditedTree)
            ElseIf CType(ctrl, TreeEditView).Edited Then
                _Plot.PlotTrees.UpdatePlotTree(CType(ctrl, TreeEditView).EditedTree)
            End If
        End If
        ' The list is rebuilt from PlotTrees before the editor is removed and disposed, so it
        ' already shows the merged tree.
        RefreshListView(_View.TreeListView, _Plot.PlotTrees)
        _View.TreeDataPanel.Controls.Remove(CType(ctrl, System.Windows.Forms.Control))
        CType(ctrl, System.Windows.Forms.UserControl).Dispose()
        _View.TreeDataGroupBox.Text = ""
    End Sub

    Private Sub addFuelsDataPanel()
        ShowFuelsDataPanel()
    End Sub

    Private Sub ShowFuelsDataPanel()


    End Sub

    Private Sub CloseFuelsDataPanel(sender As Object, e As EventArgs)

    End Sub

    Private Sub AddRegenDataPanel(regenpanel As Quarara.Core.UI.IView)
        ' Mirrors AddTreeDataPanel for regen editors hosted in the regen panel.
        AddHandler regenpanel.ViewClosed, AddressOf CloseRegenDataPanel
        CType(regenpanel, System.Windows.Forms.UserControl).BackColor = _View.RegenDataPanel.BackColor
        _View.RegenDataPanel.Controls.Add(CType(regenpanel, System.Windows.Forms.Control))
        ShowRegenDataPanel(regenpanel)

    End Sub

    Private Sub ShowRegenDataPanel(regenpanel As Quarara.Core.UI.IView)
        CType(regenpanel, System.Windows.Forms.UserControl).Dock = DockStyle.Fill
        CType(regenpanel, System.Windows.Forms.UserControl).Visible = True
        CType(regenpanel, System.Windows.Forms.UserControl).BringToFront()
    End Sub

    Private Sub CloseRegenDataPanel(sender As Object, e As EventArgs)
        Dim ctrl As Quarara.Core.UI.IView = CType(sender, Quarara.Core.UI.IView)

        RemoveHandler ctrl.ViewClosed, AddressOf CloseRegenDataPanel
        CType(ctrl, System.Windows.Forms.UserControl).Visible = False
        ' Follows the same merge rule as trees, except that regen items are keyed by RegenKey and
        ' the list is rebuilt with grouping by period year.
        If Not CType(CType(ctrl, RegenItemEditView).EditedRegen, Business.Valsavik.IInventoryItem).IsNew Then
            If Not _Plot.PlotRegen.ContainsKey(CType(ctrl, RegenItemEditView).EditedRegen.RegenKey) Then
                _Plot.PlotRegen.AddPlotRegenListItem(CType(ctrl, RegenItemEditView).EditedRegen)
            ElseIf CType(ctrl, RegenItemEditView).Edited Then
                _Plot.PlotRegen.UpdatePlotRegenListItem(CType(ctrl, RegenItemEditView).EditedRegen)
            End If
        End If
        RefreshListView(_View.RegenListView, _Plot.PlotRegen, True)
        _View.RegenDataPanel.Controls.Remove(CType(ctrl, System.Windows.Forms.Control))
        CType(ctrl, System.Windows.Forms.UserControl).Dispose()
        _View.RegenDataGroupBox.Text = ""
    End Sub

#End Region

#Region "Control Button Functions"
    Friend Sub OnOKClicked(sender As Object, e As EventArgs)
        ' A database failure leaves the view open so the user can correct the data. Any other
        ' exception escapes SavePlot, so the view does not close in that case either.
        SavePlot()
        If _LastSaveFailed Then
            Return
        End If
        _View.CloseView()
        ' Only a hosting Form gets a dialog result and is closed; when the view is embedded
        ' elsewhere, CloseView alone applies.
        If TypeOf (_View.Parent) Is Windows.Forms.Form Then
            CType(_View.Parent, Windows.Forms.Form).DialogResult = DialogResult.OK
            CType(_View.Parent, Windows.Forms.Form).Close()
        End If
    End Sub

    Friend Sub OnCancelEntryClicked(sender As Object, e As EventArgs)
        ' Nothing is saved here; edits held by the plot object stay unsaved.
        _View.CloseView()
        If TypeOf (_View.Parent) Is Windows.Forms.Form Then
            CType(_View.Parent, Windows.Forms.Form).DialogResult = DialogResult.Cancel
            CType(_View.Parent, Windows.Forms.Form).Close()
        End If
    End Sub

    Friend Sub OnApplyClicked(sender As Object, e As EventArgs)
        SavePlot()
        ' After the save the buttons follow whatever dirty state Save left the plot in.
        EnableOKApplyButtons(_Plot.IsDirty)
    End Sub

    Friend Sub OnTreeEditClicked(sender As Object, e As EventArgs)
        ' The selection check matters because ShowSelectedTree reads the first selected item
        ' without checking for it.
        If _View.TreeListView.SelectedItems.Count > 0 Then
            ShowSelectedTree()
        End If
    End Sub

    Friend Sub OnTreeAddClicked(sender As Object, e As EventArgs)
        AddNewTree()
    End Sub

    Private Sub ShowSelectedTree()
        ' The tree is fetched fresh from the facade by the Guid stored in the list item's Tag. If
        ' the fetch fails, the error is shown and no editor opens.
        Dim selectedtreeid As Guid = Guid.Empty
        Dim selectedtree As Business.Valsavik.Inventory.ITree = Nothing
        Dim treeeditpanel As Quarara.Core.UI.IView = Nothing

        ' The Tag holds the LookupKey that RefreshListView stored, and it must be a Guid or this
        ' cast throws.
        selectedtreeid = CType(_View.TreeListView.SelectedItems.Item(0).Tag, Guid)
        selectedtree = Nothing
        treeeditpanel = Nothing
        Try
            selectedtree = _BusObjectService.GetTree(selectedtreeid)
        Catch ex As Exception
            MessageBox.Show(String.Format("Encountered the following error retrieving selected tree:{0}{1}{2}{0}{0}Unable to retrieve tree.", Environment.NewLine, Space(3), ex.Message), "Tree Retrieval Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        If selectedtree IsNot Nothing Then
            treeeditpanel = New TreeEditView(ModuleController, selectedtree)
            ' CloseView is called on each tree editor already in the panel before the new one is
            ' added.
            If _View.TreeDataPanel.Controls.Count > 0 Then
                For Each itm As Windows.Forms.Control In _View.TreeDataPanel.Controls
                    If TypeOf (itm) Is TreeEditView Then
                        CType(itm, TreeEditView).CloseView()
                    End If
                Next
            End If
            _View.TreeDataGroupBox.Text = String.Format("Edit Tree - Tree Number {0}", selectedtree.TreeNumber)
            AddTreeDataPanel(treeeditpanel)
        End If
    End Sub

    Private Sub AddNewTree()
        Dim treetodetailed As Business.Valsavik.Inventory.ITree = Nothing
        Dim treeeditpanel As Quarara.Core.UI.IView = Nothing

        Try
            ' The facade creates the tree for this plot. It only enters PlotTrees when its editor
            ' closes and the tree is no longer new.
            treetodetailed = _BusObjectService.NewTree(_Plot)
        Catch ex As Exception
            MessageBox.Show(String.Format("Encountered the following error adding new tree:{0}{1}{2}{0}{0}Unable to add new tree.", Environment.NewLine, Space(3), ex.Message), "Add Tree Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        If treetodetailed IsNot Nothing Then
            treeeditpanel = New TreeEditView(ModuleController, treetodetailed)
            _View.TreeDataGroupBox.Text = String.Format("New Tree - Tree Number {0}", treetodetailed.TreeNumber)
            AddTreeDataPanel(treeeditpanel)
        End If
    End Sub

    Friend Sub OnTreeListDoubleClicked(sender As Object, e As EventArgs)
        If _View.TreeListView.SelectedItems.Count > 0 Then
            ShowSelectedTree()
        End If
    End Sub

    Friend Sub OnRegenAddClicked(sender As Object, e As EventArgs)
        AddNewRegen()
    End Sub

    Friend Sub OnRegenEditClicked(sender As Object, e As EventArgs)
        If _View.RegenListView.SelectedItems.Count > 0 Then
            ShowSelectedRegen()
        End If
    End Sub

    Friend Sub OnRegenDeleteClicked(sender As Object, e As EventArgs)
        ' The selection check matters because DeleteSelectedRegen reads the first selected item
        ' without checking for it.
        If _View.RegenListView.SelectedItems.Count > 0 Then
            DeleteSelectedRegen()
        End If
    End Sub

    Private Sub DeleteSelectedRegen()
        Dim selectedregenid As Guid = Guid.Empty
        Dim selectedregen As Business.Valsavik.Inventory.IRegen = Nothing

        ' No confirmation is asked. The record is fetched fresh, then deleted and persisted, then
        ' removed from memory.
        selectedregenid = CType(_View.RegenListView.SelectedItems.Item(0).Tag, Guid)
        selectedregen = Nothing
        Try
            selectedregen = _BusObjectService.GetRegen(selectedregenid)
        Catch ex As Exception
            Dim msg As String = $"Unable to retrieve regen record ID {selectedregenid.ToString()} for deletion."
            Logger.Error(msg, ex)
            MessageBox.Show($"{msg}{Environment.NewLine}{Environment.NewLine}See log for details.", "Delete Regen Record Retrieval Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        If selectedregen IsNot Nothing Then
            Try
                ' Remove marks the record for deletion and Save persists it. If either step
                ' throws, the in-memory list and the list view keep the item.
                selectedregen.Remove()
                selectedregen.Save()
                ' The in-memory entry is found by RegenKey rather than by object identity, because
                ' the fetched record is a separate instance.
                _Plot.PlotRegen.Remove(_Plot.PlotRegen.ItemByKey(selectedregen.RegenKey))
                RefreshListView(_View.RegenListView, _Plot.PlotRegen, True)
            Catch ex As Exception
                Dim msg As String = $"Unable to delete regen record ID {selectedregen.RegenKey.ToString()}."
                Logger.Error(msg, ex)
                MessageBox.Show($"{msg}{Environment.NewLine}{Environment.NewLine}See log for details.", "Regen Record Deletion Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If

    End Sub

    Private Sub ShowSelectedRegen()
        Dim selectedregenid As Guid = Guid.Empty
        Dim selectedregen As Business.Valsavik.Inventory.IRegen = Nothing
        Dim regeneditpanel As RegenItemEditView = Nothing

        ' The Tag is a Guid, as with trees, and a failed fetch is logged and shown, so no editor
        ' opens.
        selectedregenid = CType(_View.RegenListView.SelectedItems.Item(0).Tag, Guid)
        selectedregen = Nothing
        regeneditpanel = Nothing
        Try
            selectedregen = _BusObjectService.GetRegen(selectedregenid)
        Catch ex As Exception
            Dim msg As String = $"Unable to retrieve regen record ID {selectedregenid.ToString}."
            Logger.Error(msg, ex)
            MessageBox.Show($"{msg}{Environment.NewLine}{Environment.NewLine}See log for details.", "Regen Record Retrieval Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        If selectedregen IsNot Nothing Then
            regeneditpanel = New RegenItemEditView(ModuleController, selectedregen)
            If _View.RegenDataPanel.Controls.Count > 0 Then
                For Each itm As Windows.Forms.Control In _View.RegenDataPanel.Controls
                    If TypeOf (itm) Is RegenItemEditView Then
                        CType(itm, RegenItemEditView).CloseView()
                    End If
                Next
            End If
            ' The caption reads the SpeciesCode and IDBH log elements of the regen record.
            _View.RegenDataGroupBox.Text = $"Edit Regen - Species: {selectedregen.LogElements("SpeciesCode")} IDBH: {selectedregen.LogElements("IDBH")}"
            AddRegenDataPanel(regeneditpanel)
        End If
    End Sub

    Private Sub AddNewRegen()
        Dim newregentodetail As Business.Valsavik.Inventory.IRegen = Nothing
        Dim regeneditpanel As RegenItemEditView = Nothing

        Try
            ' The new regen record is created by the facade for this plot and is merged into
            ' PlotRegen only by CloseRegenDataPanel.
            newregentodetail = _BusObjectService.NewRegen(_Plot)
        Catch ex As Exception
            Dim msg As String = "Unable to create new regen record."
            Logger.Error(msg, ex)
            MessageBox.Show($"{msg}{Environment.NewLine}{Environment.NewLine}See log for details.", "Regen Record Creation Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        If newregentodetail IsNot Nothing Then
            regeneditpanel = Nothing
            regeneditpanel = New RegenItemEditView(ModuleController, newregentodetail)
            _View.RegenDataGroupBox.Text = $"New Regen - Species: {newregentodetail.LogElements("SpeciesCode")} IDBH: {newregentodetail.LogElements("IDBH")}"
            AddRegenDataPanel(regeneditpanel)
        End If

    End Sub

    Friend Sub OnRegenListDoubleClicked(sender As Object, e As EventArgs)
        If _View.RegenListView.SelectedItems.Count > 0 Then
            ShowSelectedRegen()
        End If
    End Sub
#End Region

#Region " Private Functions & Properties "

    Private Sub EnableOKApplyButtons(enable As Boolean)
        ' OK and Apply are always enabled or disabled together.
        _View.OKButton.Enabled = enable
        _View.ApplyButton.Enabled = enable
    End Sub

    Private Sub SetupForm()
        ' The form binds to the plot, and its tree grid binds directly to the plot's PlotTrees
        ' collection.
        _View.PlotBindingSource.DataSource = _Plot
        _View.PlotTreesBindingSource.DataSource = _Plot.PlotTrees
        ' A new plot skips list loading, so its tree and regen lists start empty.
        If Not _Plot.IsNew Then
            RefreshListView(_View.TreeListView, _Plot.PlotTrees)
            RefreshListView(_View.RegenListView, _Plot.PlotRegen, True)
        End If

        Dim _plottypelist As IList(Of Business.Valsavik.PlotTypeListItem) = _BusObjectService.GetPlotTypes
        _View.PlotTypeComboBox.DataSource = _plottypelist
        _View.PlotTypeComboBox.ValueMember = "PlotTypeID"
        ' Both the value and the display member are PlotTypeID, so the combo shows the ID itself.
        ' Its Text is bound to the plot's PlotTypeID with formatting enabled.
        _View.PlotTypeComboBox.DisplayMember = "PlotTypeID"
        _View.PlotTypeComboBox.DataBindings.Add(New Binding("Text", _View.PlotBindingSource, "PlotTypeID", True))

    End Sub

    Private Sub CreateMeasurementSection()
        ' The measurement editor works on this same plot object, so its changes affect the plot's
        ' dirty state and a plot save.
        Dim _measview As MeasurementRecordView = New MeasurementRecordView(ModuleController, _Plot)
        _View.PlotMeasurementsTabPage.Controls.Add(_measview)
        _measview.Dock = DockStyle.Fill
    End Sub

    Private Sub UnsavedDataWarning()
        Dim plotdescr As String = String.Format("Plot #{0}", _Plot.PlotNumber)
        ' Yes saves, and No leaves the changes unsaved. A failed save only shows its error,
        ' because nothing here reads the failure flag.
        If MessageBox.Show(String.Format("Data for {0} changed but not saved. Do you want to save?", plotdescr), String.Format("Save {0} Changes", plotdescr), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            SavePlot()
        End If
    End Sub

    Private Sub RefreshListView(ByVal ctrl As ListView, list As System.Collections.IList, Optional ByVal showgroups As Boolean = False)
        Dim lvitem As ListViewItem
        Dim lvgroup As ListViewGroup

        ' BeginUpdate and EndUpdate suppress redraws while the items are rebuilt. Items are
        ' cleared, but the groups are not, so groups persist across refreshes.
        ctrl.BeginUpdate()
        ctrl.Items.Clear()
        ' Every element must implement IInventoryListItem, or the loop's cast throws. Each item's
        ' Tag is the LookupKey that the show and delete routines later cast to a Guid.
        For Each itm As Business.Valsavik.IInventoryListItem In list
            lvitem = New ListViewItem(itm.Description)
            lvitem.Tag = itm.LookupKey
            If showgroups Then
                ' PeriodYear is read late-bound through CObj, so it must exist on the item at run
                ' time. The year's text serves as both the group name and the group header.
                lvgroup = New ListViewGroup(CObj(itm).PeriodYear.ToString, CObj(itm).PeriodYear.ToString)
                If Not ctrl.Groups.Contains(lvgroup) Then
                    ctrl.Groups.Add(lvgroup)
                End If
                ' The item joins the group found by name, using the same year text.
                lvitem.Group = ctrl.Groups.Item(CObj(itm).PeriodYear.ToString)
            End If

            ctrl.Items.Add(lvitem)
        Next
        ' Ascending sorting orders the items by their text, which is each item's Description.
        ctrl.Sorting = SortOrder.Ascending
        ctrl.Sort()
        ctrl.EndUpdate()
    End Sub

    ''' <summary>
    ''' OleDb failures are shown and not rethrown; they are recorded in _LastSaveFailed, so OK
    ''' keeps the view open. Any other exception propagates to the caller.
    ''' </summary>
    Private Sub SavePlot()
        ' The flag is cleared at the start of each attempt, so an earlier failure cannot keep a
        ' later OK from closing the view.
        _LastSaveFailed = False
        Try
            _Plot.Save()
        Catch ex As System.Data.OleDb.OleDbException
            _LastSaveFailed = True
            MessageBox.Show(String.Format("Encountered the following error attempting to save plot:{0}{1}{2}", Environment.NewLine, Space(3), ex.Message), "Data Save Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region


End Class
