' Carries out AppOptionsPanel's Add, Edit and Remove actions against the controller's
' RegisteredAppModuleCatalog. Add and Edit each host a new AppEditView in a throwaway modal Form
' and undo the change if that Form closes with Cancel. Every action ends by refilling the panel's
' list from the catalog.
Imports Quarara.Controls.OptionsWindow
Imports Quarara.UI.Core
Imports System.Windows.Forms

Public Class AppOptionsPanelPresenter
    Private _View As AppOptionsPanel
    Private _Controller As IApplicationController

    Public ReadOnly Property Controller As IApplicationController
        Get
            Return _Controller
        End Get
    End Property

    Sub New(controller As IApplicationController, view As AppOptionsPanel)
        _Controller = controller
        _View = view
    End Sub

    Sub OnAddButtonClick(file As String)
        Dim appModule As ModuleCatalogItem
        Dim Form As Form = New Form
        Dim EditView As AppEditView

        appModule = New ModuleCatalogItem(file)
        ' The item joins the catalog before the dialog opens, so a cancel must take it out again
        ' below.
        Controller.RegisteredAppModuleCatalog.Add(appModule)


        ' The busy status covers only building the form; the Using block ends before ShowDialog.
        Using New StatusBusy(String.Format("Creating Application Module"), Controller.GetUISiteByName("MainStatusStripLabel"))
            EditView = New AppEditView(Controller, appModule)

            Form.Width = 400
            Form.Height = 200
            Form.StartPosition = FormStartPosition.CenterScreen
            Form.ShowInTaskbar = False
            Form.Text = String.Format("Creating Application Module - [NEW]")
            EditView.Dock = DockStyle.Fill
            Form.Controls.Add(EditView)
        End Using

        Form.ShowDialog()
        ' Only Cancel discards the new module; any other dialog result keeps it in the catalog.
        If Form.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            Controller.RegisteredAppModuleCatalog.Remove(appModule)
        End If
        Form.Dispose()
        _View.FillPlugInListView(Controller.RegisteredAppModuleCatalog)

    End Sub

    Sub OnEditButtonClick(appModule As ModuleCatalogItem)
        Dim Form As Form = New Form
        Dim EditView As AppEditView


        Using New StatusBusy(String.Format("Editing Application Module"), Controller.GetUISiteByName("MainStatusStripLabel"))
            EditView = New AppEditView(Controller, appModule)

            Form.Width = 400
            Form.Height = 200
            Form.StartPosition = FormStartPosition.CenterScreen
            Form.ShowInTaskbar = False
            Form.Text = String.Format("Editing Application Module - [Edit]")
            EditView.Dock = DockStyle.Fill
            Form.Controls.Add(EditView)
        End Using

        Form.ShowDialog()
        If Form.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            ' A cancelled edit calls Reset on the item instead of removing it, because the item
            ' was already in the catalog.
            appModule.Reset()
        End If
        Form.Dispose()
        _View.FillPlugInListView(Controller.RegisteredAppModuleCatalog)

    End Sub

    Sub OnRemoveButtonClick(appModule As ModuleCatalogItem)
        ' No confirmation happens here. The refill that follows hides the item if Remove leaves
        ' its IsDeleted flag set.
        appModule.Remove()
        _View.FillPlugInListView(Controller.RegisteredAppModuleCatalog)
    End Sub

    Sub Save()

    End Sub
End Class
