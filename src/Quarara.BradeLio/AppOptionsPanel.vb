' Shows the application's modules as an options-window page and passes add, edit and remove
' requests to an AppOptionsPanelPresenter. The presenter holds the pending catalogue changes and
' calls FillPlugInListView again after each one. The window's save and reset hooks forward to the
' presenter's Save and Reset. The presenter is created before the first fill because the fill
' reads its catalogue.
Imports System.Windows.Forms

Public Class AppOptionsPanel : Inherits Quarara.Controls.OptionsWindow.OptionsPanel
    Private _Presenter As AppOptionsPanelPresenter

    Public Sub New(ByVal controller As Core.UI.IApplicationController)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _Presenter = New AppOptionsPanelPresenter(controller, Me)
        ' This cast only succeeds when the controller is a QuararaApplicationController.
        FillPlugInListView(CType(controller, QuararaApplicationController).ModuleLibrary)

    End Sub

    ''' <summary>
    ''' Rebuilds the list from nothing on each call. Each catalogue entry gets one row, with its
    ''' Name first and its Description as a second column. The entry itself is kept in Tag so the
    ''' button handlers can get it back.
    ''' </summary>
    Public Sub FillPlugInListView(plugIns As SortedDictionary(Of String, Core.UI.ApplicationModuleInfo))
        Dim Item As ListViewItem

        PlugInListView.Items.Clear()

        For Each Plugin As Core.UI.ModuleCatalogItem In _Presenter.ModuleCatalog(plugIns)
            ' Removed entries stay in the presenter's catalog until saved but are not listed.
            If Not Plugin.IsDeleted Then
                Item = New ListViewItem(Plugin.Name)
                Item.SubItems.Add(Plugin.Description)
                Item.Tag = Plugin
                PlugInListView.Items.Add(Item)
            End If
        Next Plugin

    End Sub

    Public Sub AddButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Using BrowseDialog As New OpenFileDialog

        If BrowseDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' The module ID is the file name up to its first dot; e.g. a path ending in
            ' Mods\Foo.Bar.dll gives Foo.Bar.dll, then Foo.
            Dim FilePath As String() = BrowseDialog.FileName.Split(IO.Path.DirectorySeparatorChar)
            Dim FileName As String() = FilePath(FilePath.Length - 1).Split(CChar("."))

            _Presenter.OnAddButtonClick(FileName(0))

        End If
        End Using

    End Sub

    Public Sub EditButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditButton.Click

        ' With several rows selected, only the first one is edited.
        If Not PlugInListView.SelectedItems.Count.Equals(0) Then
            _Presenter.OnEditButtonClick(CType(PlugInListView.SelectedItems(0).Tag, Quarara.Core.UI.ModuleCatalogItem))
        Else
            MessageBox.Show("Must pick a module to edit.", "Error: No Module Selected", MessageBoxButtons.OK)
        End If


    End Sub

    Public Sub RemoveButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        ' Removal needs exactly one selected row; none or several rows get the message below
        ' instead.
        If PlugInListView.SelectedItems.Count.Equals(1) Then
            If MessageBox.Show(String.Format("Are you sure you want to remove: {0}Name: {1}{0}Description: {2}", Environment.NewLine, CType(PlugInListView.SelectedItems(0).Tag, Quarara.Core.UI.ModuleCatalogItem).Name, CType(PlugInListView.SelectedItems(0).Tag, Quarara.Core.UI.ModuleCatalogItem).Description), "Removing Module:", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                _Presenter.OnRemoveButtonClick(CType(PlugInListView.SelectedItems(0).Tag, Quarara.Core.UI.ModuleCatalogItem))
            End If
        Else
            MessageBox.Show("Please select ONE module to remove.", "Error: Module removal", MessageBoxButtons.OK)
        End If

    End Sub

    ''' <summary>
    ''' The base handler runs first, then the presenter writes every catalogue entry it holds.
    ''' </summary>
    Protected Overrides Sub OptionsSaving(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OptionsSaving(sender, e)
        _Presenter.Save()

    End Sub

    Protected Overrides Sub ResetForm(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.ResetForm(sender, e)
        _Presenter.Reset()
    End Sub


End Class
