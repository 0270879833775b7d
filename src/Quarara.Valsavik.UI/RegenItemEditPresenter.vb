' Binds one regen inventory item to an edit view so its log elements can be edited and saved. The
' constructor builds one label and one masked text box per log element. Leaving a box writes its
' text into the item through ChangeElement. The item's DataChanged event then copies its dirty
' flag into _Edited and the OK/Apply buttons. OK and Apply call the shared save routine, and
' closing the view with unsaved changes asks whether to save.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory

Public Class RegenItemEditPresenter
    Inherits Core.UI.PresenterBase

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on OnClosePanel and OnInventoryItemDataChanged
    ''' bind to the view and to the item.
    ''' </summary>
    Private WithEvents _View As RegenItemEditView = Nothing
    Private WithEvents _RegenItem As IInventoryItem = Nothing
    Private _BusObjectService As IValsavikBusinessFacade = Nothing
    Private _ViewIsLoading As Boolean = False
    ''' <summary>
    ''' Mirrors the item's IsDirty on each DataChanged and is set back to False when a save throws.
    ''' </summary>
    Private _Edited As Boolean = False

    Private Logger As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Overrides Function GetIdValue() As Object
        ' Goes through EditedRegen, so the id is the item's RegenKey read through the IRegen
        ' interface.
        Return EditedRegen.RegenKey
    End Function

    Public Overrides Function ToString() As String
        Return _RegenItem.RecordType.ToString() & " Item"
    End Function

    Friend ReadOnly Property EditedRegen() As IRegen
        Get
            Return DirectCast(_RegenItem, IRegen)
        End Get
    End Property

    Friend ReadOnly Property Edited() As Boolean
        Get
            Return _Edited
        End Get
    End Property

    Public Sub OnClosePanel() Handles _View.ViewClosed
        ' The prompt appears only when the item reports unsaved changes; a clean item closes
        ' silently.
        If _RegenItem.IsDirty Then
            UnsavedDataWarning()
        End If
    End Sub

    Private Sub OnInventoryItemDataChanged() Handles _RegenItem.DataChanged
        _Edited = _RegenItem.IsDirty
        EnableOKApplyButtons(_RegenItem.IsDirty)
    End Sub

    ''' <summary>
    ''' The item must be assigned before CreateDetailSection, because the layout reads its
    ''' LogElements. The buttons then start enabled only if the item is already dirty.
    ''' </summary>
    Public Sub New(controller As Core.UI.IModuleController, view As RegenItemEditView, regenitem As IRegen)
        MyBase.New(controller)
        _View = view
        _BusObjectService = CType(ModuleController, VALSAVIKController).BusinessFacade
        _RegenItem = regenitem
        _ViewIsLoading = True
        _View.PlotNumberValueLabel.Text = CType(_RegenItem.PlotNumber, String)

        CreateDetailSection()

        _ViewIsLoading = False
        EnableOKApplyButtons(_RegenItem.IsDirty)
    End Sub

    Friend Sub OnCurrentPrincipalChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' SaveRegenItem catches its own exceptions, so the view closes even when the save fails.
    ''' </summary>
    Friend Sub OnOKClicked(sender As Object, e As EventArgs)
        SaveRegenItem()
        _View.CloseView()
    End Sub

    Friend Sub OnCancelEntryClicked(sender As Object, e As EventArgs)
        _View.CloseView()
    End Sub

    Friend Sub OnApplyClicked(sender As Object, e As EventArgs)
        SaveRegenItem()
        ' The view stays open, and the buttons follow whatever dirty state remains after the save
        ' attempt.
        EnableOKApplyButtons(_RegenItem.IsDirty)
    End Sub

    Private Sub EnableOKApplyButtons(enable As Boolean)
        _View.OKButton.Enabled = enable
        _View.ApplyButton.Enabled = enable
    End Sub

    ''' <summary>
    ''' Lays out one row per element, 23 pixels apart, with each top at 23*i+3. Row 0 sits at 3 and
    ''' row 1 at 26. The value panel is 100+6+17 = 123 wide.
    ''' </summary>
    Private Sub CreateDetailSection()
        Const ValueStringFixedWidth As Integer = 17
        Const ControlIntervalSpacing As Integer = 3
        Const ControlHeight As Integer = 20
        Const OverallHeightIntervalSpacing As Integer = ControlHeight + ControlIntervalSpacing
        Dim containerPanelWidth As Integer = _View.ElementItemNameContainerPanel.Width
        Dim elementLabelWidth As Integer = containerPanelWidth - 2 * ControlIntervalSpacing
        Const MaskedTextBoxWidth = 100
        Const MaskedTextBoxIntervalSpacing = MaskedTextBoxWidth + (2 * ControlIntervalSpacing)
        Dim containerPanelHeight = 0
        Dim ValueStringWidth As Integer = 0

        ValueStringWidth = MaskedTextBoxIntervalSpacing + ValueStringFixedWidth
        _View.ElementValueContainerPanel.Width = ValueStringWidth
        If containerPanelHeight = 0 Then
            ' Each element adds 26 pixels (23 + 3), so four elements give a height of 104.
            containerPanelHeight = _RegenItem.LogElements.Keys.Count * OverallHeightIntervalSpacing + _RegenItem.LogElements.Keys.Count * ControlIntervalSpacing
        End If
        _View.ElementItemNameContainerPanel.Height = containerPanelHeight
        _View.ElementValueContainerPanel.Height = containerPanelHeight

        Dim tabIndex As Integer = 0
        For Each element As String In _RegenItem.LogElements.Keys()
            Dim elementLabel As New Label
            ' The names carry the element key plus a fixed suffix. OnLeaveElementMaskedTextBox
            ' relies on the "MaskedTextBox" suffix to recover the key.
            elementLabel.Name = element & "Label"
            ' Underscores in keys are shown as spaces, but the control names keep the raw key.
            elementLabel.Text = element.Replace("_", " ")
            elementLabel.Top = ((OverallHeightIntervalSpacing) * tabIndex) + ControlIntervalSpacing
            elementLabel.Left = 0 + ControlIntervalSpacing
            elementLabel.Height = ControlHeight
            elementLabel.Width = elementLabelWidth
            elementLabel.BorderStyle = BorderStyle.Fixed3D
            _View.ElementItemNameContainerPanel.Controls.Add(elementLabel)

            Dim mtb As New MaskedTextBox
            mtb.Name = element & "MaskedTextBox"
            mtb.Text = _RegenItem.LogElements(element)
            mtb.Top = ((OverallHeightIntervalSpacing) * tabIndex) + ControlIntervalSpacing
            mtb.Left = ControlIntervalSpacing
            mtb.Height = ControlHeight
            mtb.Width = MaskedTextBoxWidth
            mtb.BorderStyle = BorderStyle.Fixed3D
            ' Tab order follows the enumeration order of the LogElements keys.
            mtb.TabIndex = tabIndex
            AddHandler mtb.Leave, AddressOf OnLeaveElementMaskedTextBox
            AddHandler mtb.Enter, AddressOf OnEnterElementMaskedTextBox
            AddHandler mtb.KeyPress, AddressOf OnKeyPressInElementMaskedTextBox
            _View.ElementValueContainerPanel.Controls.Add(mtb)
            tabIndex = tabIndex + 1
        Next

    End Sub

    Private Sub UnsavedDataWarning()
        If MessageBox.Show("Data for Regen Item changed but not saved. Do you want to save?", "Save Regen Item Changes", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            SaveRegenItem()
        End If
    End Sub

    Private Sub SaveRegenItem()
        Try
            ' Errors are logged and shown to the user, not rethrown, so callers continue after a
            ' failed save.
            _RegenItem.Save()
        Catch ex As Exception
            Dim msg As String = String.Format("Error saving regen item ID {0}.", _RegenItem.ItemKey)
            Logger.Error(msg, ex)
            MessageBox.Show(String.Format("{1}{0}{0}See log for details.", Environment.NewLine, msg), "Regen Record Save Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            _Edited = False
        End Try
    End Sub

    Private Sub OnLeaveElementMaskedTextBox(sender As Object, e As EventArgs)
        Dim ctrl As Control = CType(sender, Control)
        If TypeOf sender Is MaskedTextBox Then
            ' Strips the 13-character "MaskedTextBox" suffix, so "SeedlingsMaskedTextBox" gives
            ' the key "Seedlings".
            Dim element As String = ctrl.Name.Substring(0, ctrl.Name.Length - 13)
            Try
                _RegenItem.ChangeElement(element, ctrl.Text)
            Catch ex As Exception
                Dim msg As String = String.Format("Error changing {0} to '{1}'.", element, ctrl.Text)
                Logger.Error(msg, ex)
            End Try
            ' Runs whether or not the change succeeded, so the box shows the item's stored value
            ' and rejected input reverts.
            ctrl.Text = _RegenItem.LogElements(element)
        End If
    End Sub

    Private Sub OnEnterElementMaskedTextBox(sender As Object, e As EventArgs)
        Dim ctrl As Control = CType(sender, Control)
        If TypeOf sender Is MaskedTextBox Then
            Dim rtb As MaskedTextBox = CType(ctrl, MaskedTextBox)
            ' Selecting all on entry makes typing replace the old value.
            rtb.SelectAll()
        End If
    End Sub

    Friend Sub OnKeyPressInElementMaskedTextBox(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar = ChrW(Keys.Enter) Then
            ' Enter moves focus to the next control, which raises Leave and commits the value.
            ' Handled keeps the key out of the box.
            _View.GetNextControl(CType(sender, Control), True).Select()
            e.Handled = True
        End If

    End Sub

    Friend Sub OnUpdateElementItemNameContainerPanelView()
        ' Keeps the name panel's top equal to the value panel's top so labels line up with their
        ' boxes.
        _View.ElementItemNameContainerPanel.Top = _View.ElementValueContainerPanel.Top
    End Sub

End Class
