Imports System.Windows.Forms
Imports Quarara.Core.UI.WinForms

Public Class AppOptionsPanelPresenter

    Private PresenterView As AppOptionsPanel

    Private PresenterApplicationController As Core.UI.IApplicationController

    Public ReadOnly Property Controller() As Core.UI.IApplicationController
        Get
            Return PresenterApplicationController
        End Get
    End Property

    Public Sub New(controller As Quarara.Core.UI.IApplicationController, view As AppOptionsPanel)
        PresenterApplicationController = controller
        PresenterView = view
    End Sub

    Public Sub OnAddButtonClick(ByVal file As String)

    End Sub

    Public Sub OnEditButtonClick(ByVal appModule As Quarara.Core.UI.ModuleCatalogItem)

        Dim dia As New Form
        Dim cont As AppEditView
        ' Only building the dialog is shown as busy, because the status is disposed before
        ' ShowDialog. The status site must be a ToolStripStatusLabel.
        Using stat As New StatusBusy(String.Format("Editing Application Module"), CType(CType(Controller, QuararaApplicationController).GetUISiteByName("MainStatusStripLabel"), Windows.Forms.ToolStripStatusLabel))
            cont = New AppEditView(Controller, appModule)
            dia.Width = 400
            dia.Height = 200
            dia.StartPosition = FormStartPosition.CenterScreen
            dia.ShowInTaskbar = False
            dia.Text = String.Format("Editing Application Module" & " - [Edit]")
            cont.Dock = DockStyle.Fill
            ' The view's buttons carry DialogResult values, so either one closes this modal form.
            dia.Controls.Add(cont)
        End Using
        dia.ShowDialog()
        ' Closing from the title bar also gives Cancel, and Reset undoes edits already written
        ' through the binding.
        If dia.DialogResult = Windows.Forms.DialogResult.Cancel Then
            appModule.Reset()
        End If


        ' Refilled on both results so the list shows the kept values.
        PresenterView.FillPlugInListView(CType(Controller, QuararaApplicationController).ModuleLibrary)

    End Sub

    Public Sub OnRemoveButtonClick(ByVal appModule As Quarara.Core.UI.ModuleCatalogItem)
        appModule.Remove()
        PresenterView.FillPlugInListView(CType(Controller, QuararaApplicationController).ModuleLibrary)

    End Sub

    Public Sub Save()

    End Sub
End Class
