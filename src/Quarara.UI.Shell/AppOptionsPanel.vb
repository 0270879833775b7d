' Options panel that lists the modules in the controller's registered catalog. It passes Add, Edit
' and Remove clicks to an AppOptionsPanelPresenter, which changes the catalog and then calls
' FillPlugInListView again to redraw the list. Each row keeps its ModuleCatalogItem in Tag, so the
' handlers act on the item itself rather than on its displayed text. Saving the options also calls
' the presenter's Save.
Imports Quarara.Controls.OptionsWindow
Imports Quarara.UI.Core
Imports System.Windows.Forms
Public Class AppOptionsPanel
    Inherits Quarara.Controls.OptionsWindow.OptionsPanel

    Private _Presenter As AppOptionsPanelPresenter

    Sub New(controller As IApplicationController)
        InitializeComponent()
        _Presenter = New AppOptionsPanelPresenter(controller, Me)
        ' This cast accepts only a QuararaApplicationController; any other controller throws
        ' InvalidCastException here.
        FillPlugInListView(CType(controller, QuararaApplicationController).RegisteredAppModuleCatalog)
    End Sub

    ''' <summary>
    ''' Clears and rebuilds every row on each call. Items whose IsDeleted is True are skipped, so
    ''' they stay hidden even though the catalog still enumerates them.
    ''' </summary>
    Sub FillPlugInListView(plugIns As ApplicationModuleCatalog)

        PlugInListView.Items.Clear()

        For Each ModuleCatalog As ModuleCatalogItem In plugIns
            If ModuleCatalog.IsDeleted = False Then
                Dim PlugInListViewItem = New ListViewItem(ModuleCatalog.Name)
                PlugInListViewItem.SubItems.Add(ModuleCatalog.Description)
                PlugInListViewItem.Tag = ModuleCatalog
                PlugInListView.Items.Add(PlugInListViewItem)
            End If
        Next
    End Sub

    Sub AddButtonClick(sender As Object, e As EventArgs) Handles AddButton.Click
        Dim OpenFileDialog = New OpenFileDialog
        Dim file As String
        Dim splitFile As String()

        If OpenFileDialog.ShowDialog = DialogResult.OK Then
            file = OpenFileDialog.FileName
            ' Keeps only the text after the last backslash and before the first dot. For example,
            ' C:\mods\Sales.Report.dll gives Sales, which becomes the new module's name.
            splitFile = file.Split("\"c)
            file = splitFile(splitFile.Length - 1)
            splitFile = file.Split("."c)
            _Presenter.OnAddButtonClick(splitFile(0))
        End If
    End Sub

    Sub EditButtonClick(sender As Object, e As EventArgs) Handles EditButton.Click
        ' When several rows are selected, Edit uses only the first one.
        If Me.PlugInListView.SelectedItems.Count <> 0 Then
            _Presenter.OnEditButtonClick(CType(PlugInListView.SelectedItems(0).Tag, ModuleCatalogItem))
        Else
            MessageBox.Show("Must pick a module to edit.", "Error: No Module Selected", MessageBoxButtons.OK)
        End If
    End Sub

    Sub RemoveButtonClick(sender As Object, e As EventArgs) Handles RemoveButton.Click
        Dim RemovalMessage As String

        ' Unlike Edit, removal needs exactly one selected row, and it asks the user to confirm
        ' first.
        If PlugInListView.SelectedItems.Count.Equals(1) Then
            RemovalMessage = String.Format("Are you sure you want to remove: {0}Name: {1}{0}Description: {2}", Environment.NewLine, CType(PlugInListView.SelectedItems(0).Tag, ModuleCatalogItem).Name, CType(PlugInListView.SelectedItems(0).Tag, ModuleCatalogItem).Description)
            If MessageBox.Show(RemovalMessage, "Removing Module:", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                _Presenter.OnRemoveButtonClick(CType(PlugInListView.SelectedItems(0).Tag, ModuleCatalogItem))
            End If
        Else
            MessageBox.Show("Please select ONE module to remove.", "Error: Module removal", MessageBoxButtons.OK)
        End If
    End Sub

    Protected Overrides Sub OptionsSaving(sender As Object, e As EventArgs)
        MyBase.OptionsSaving(sender, e)
        _Presenter.Save()
    End Sub

End Class
