' Holds the module catalogue read from the Modules table of the application catalogue database,
' together with the entries added, edited or removed on the panel since then. It merges this
' catalogue with the loaded module library for display. Add and Edit open a modal form around an
' AppEditView: on Cancel the new entry is dropped or the edited entry's Reset undoes it, otherwise
' SetOrig keeps the values. Nothing reaches the database until Save writes each held entry over
' one connection. Each action ends by refilling the panel's list.
Imports System.Data.Common
Imports System.Windows.Forms
Imports Quarara.Core.UI.WinForms

Public Class AppOptionsPanelPresenter

    Private PresenterView As AppOptionsPanel

    Private PresenterApplicationController As Core.UI.IApplicationController

    ''' <summary>
    ''' The rows of the catalogue's Modules table, and the entries edited, removed or added since
    ''' they were read. Save writes each of them.
    ''' </summary>
    Private PresenterModuleCatalog As New List(Of Core.UI.ModuleCatalogItem)

    Public ReadOnly Property Controller() As Core.UI.IApplicationController
        Get
            Return PresenterApplicationController
        End Get
    End Property

    Public Sub New(controller As Quarara.Core.UI.IApplicationController, view As AppOptionsPanel)
        PresenterApplicationController = controller
        PresenterView = view
        LoadModuleCatalog()
    End Sub

    ''' <summary>
    ''' One entry per loaded module, keyed by its ID: its catalogue row, or else a new entry made from
    ''' the module, which joins the catalogue only once edited or removed. The rows of added module
    ''' files follow.
    ''' </summary>
    Public Function ModuleCatalog(plugIns As SortedDictionary(Of String, Core.UI.ApplicationModuleInfo)) As List(Of Core.UI.ModuleCatalogItem)
        Dim catalog As New List(Of Core.UI.ModuleCatalogItem)
        For Each Plugin As Core.UI.ApplicationModuleInfo In plugIns.Values
            ' A loaded module's catalogue row, when one exists, wins over the module's own name,
            ' description and entry point.
            Dim appModule As Core.UI.ModuleCatalogItem = PresenterModuleCatalog.Find(Function(item) item.ID = Plugin.ID)
            If appModule Is Nothing Then
                appModule = New Core.UI.ModuleCatalogItem(Plugin.ID) With {.Name = Plugin.Name, .Description = Plugin.Description, .EntryPoint = Plugin.EntryPoint}
                ' Recording these values as the original means a cancelled edit returns the entry
                ' to what the module reported.
                appModule.SetOrig()
            End If
            catalog.Add(appModule)
        Next
        ' Entries whose upper-cased ID is not a key of plugIns, such as rows for added files, go
        ' last. For example, rows A and X with only key A loaded give A's row, then X.
        catalog.AddRange(PresenterModuleCatalog.Where(Function(item) Not plugIns.ContainsKey(item.ID.ToUpper)))
        Return catalog
    End Function

    Public Sub OnAddButtonClick(ByVal file As String)

        Dim dia As New Form
        Dim cont As AppEditView
        ' Listed before the dialog opens; a Cancel below takes it out again, leaving the catalogue
        ' as it was.
        Dim appModule As New Quarara.Core.UI.ModuleCatalogItem(file)
        PresenterModuleCatalog.Add(appModule)
        ' The busy status covers only building the form, because the Using block ends before
        ' ShowDialog.
        Using stat As New StatusBusy(String.Format("Creating Application Module"), CType(CType(Controller, QuararaApplicationController).GetUISiteByName("MainStatusStripLabel"), Windows.Forms.ToolStripStatusLabel))
            cont = New AppEditView(Controller, appModule)
            dia.Width = 400
            dia.Height = 200
            dia.StartPosition = FormStartPosition.CenterScreen
            dia.ShowInTaskbar = False
            dia.Text = String.Format("Creating Application Module - [NEW]")
            cont.Dock = DockStyle.Fill
            dia.Controls.Add(cont)
        End Using
        dia.ShowDialog()
        If dia.DialogResult = Windows.Forms.DialogResult.Cancel Then
            PresenterModuleCatalog.Remove(appModule)
        Else
            appModule.SetOrig()
        End If
        ' A form shown with ShowDialog is not disposed by closing it, so it is disposed here.
        dia.Dispose()
        PresenterView.FillPlugInListView(CType(Controller, QuararaApplicationController).ModuleLibrary)

    End Sub

    Public Sub OnEditButtonClick(ByVal appModule As Quarara.Core.UI.ModuleCatalogItem)

        Dim dia As New Form
        Dim cont As AppEditView
        Using stat As New StatusBusy(String.Format("Editing Application Module"), CType(CType(Controller, QuararaApplicationController).GetUISiteByName("MainStatusStripLabel"), Windows.Forms.ToolStripStatusLabel))
            cont = New AppEditView(Controller, appModule)
            dia.Width = 400
            dia.Height = 200
            dia.StartPosition = FormStartPosition.CenterScreen
            dia.ShowInTaskbar = False
            dia.Text = String.Format("Editing Application Module" & " - [Edit]")
            cont.Dock = DockStyle.Fill
            dia.Controls.Add(cont)
        End Using
        dia.ShowDialog()
        ' Closing from the title bar also gives Cancel, and Reset undoes edits already written
        ' through the binding.
        ' Kept values become the ones a later Cancel returns to.
        If dia.DialogResult = Windows.Forms.DialogResult.Cancel Then
            appModule.Reset()
        Else
            appModule.SetOrig()
            ' A module shown only from the library joins the held catalogue here, so Save will
            ' write it.
            If Not PresenterModuleCatalog.Contains(appModule) Then PresenterModuleCatalog.Add(appModule)
        End If
        dia.Dispose()


        PresenterView.FillPlugInListView(CType(Controller, QuararaApplicationController).ModuleLibrary)

    End Sub

    Public Sub OnRemoveButtonClick(ByVal appModule As Quarara.Core.UI.ModuleCatalogItem)
        appModule.Remove()
        ' Same joining as after an edit, so the removal reaches the database on Save.
        If Not PresenterModuleCatalog.Contains(appModule) Then PresenterModuleCatalog.Add(appModule)
        PresenterView.FillPlugInListView(CType(Controller, QuararaApplicationController).ModuleLibrary)

    End Sub

    Public Sub Save()
        ' One connection serves every entry's Save; an exception from any entry ends the loop, and
        ' the Using still closes the connection.
        Using cn As DbConnection = QuararaApplicationContext.OpenApplicationCatalog()
            For Each appModule As Core.UI.ModuleCatalogItem In PresenterModuleCatalog
                appModule.Save(cn)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Drops the changes not saved by reading the catalogue again.
    ''' </summary>
    Public Sub Reset()
        LoadModuleCatalog()
        PresenterView.FillPlugInListView(CType(Controller, QuararaApplicationController).ModuleLibrary)
    End Sub

    Private Sub LoadModuleCatalog()
        ' Clearing first makes a reload replace the list instead of appending duplicates, and it
        ' drops entries added since the last read.
        PresenterModuleCatalog.Clear()
        Using cn As DbConnection = QuararaApplicationContext.OpenApplicationCatalog()
            Using cm As DbCommand = cn.CreateCommand
                cm.CommandText = "SELECT ID, Name, Description, EntryPoint FROM Modules"
                Using dr As DbDataReader = cm.ExecuteReader
                    While dr.Read
                        ' Each reader row becomes one entry, from the columns ID, Name,
                        ' Description and EntryPoint in that order.
                        PresenterModuleCatalog.Add(New Core.UI.ModuleCatalogItem(dr))
                    End While
                End Using
            End Using
        End Using
    End Sub
End Class
