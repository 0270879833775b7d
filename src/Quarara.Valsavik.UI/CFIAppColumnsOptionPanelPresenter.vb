' Presenter for the app-columns options panel. It holds the column collection taken from the
' controller and sets a column's Active flag when the view reports a check change. It persists the
' collection on save, and on reset it copies stored Active states back before asking the view to
' refill its tree.
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Core.UI

Public Class CFIAppColumnsOptionPanelPresenter
    Inherits PresenterBase

    Private WithEvents _View As CFIAppColumnsOptionsPanel = Nothing
    Friend WithEvents _Columns As IAppColumns = Nothing

    Private ReadOnly Property Controller As VALSAVIKController
        Get
            Return CType(ModuleController, VALSAVIKController)
        End Get
    End Property

    Public Overrides Function GetIdValue() As Object
        Return New Guid("DD024314-3C88-4746-B266-86509557D905")
    End Function

    Public Sub New(ByVal controller As IModuleController, ByVal view As CFIAppColumnsOptionsPanel)
        MyBase.New(controller)
        _View = view

        Dim valsavikController = CType(controller, VALSAVIKController)
        _Columns = valsavikController.AppColumns

    End Sub

    Public Sub OnCheckedActiveStateChanged(ByVal col As IAppColumn, ByVal active As Boolean)
        ' The change is made straight on the collection taken from the controller, and nothing is
        ' persisted until save() runs.
        col.Active = active
    End Sub

    Public Sub save()
        _Columns.save()
    End Sub

    ''' <summary>
    ''' Puts the stored active states back into the columns, which the module shares, then
    ''' rebuilds the tree from them.
    ''' </summary>
    Public Sub reset()
        Dim storedColumns As IAppColumns = Controller.BusinessFacade.NewAppColumns
        For Each col As IAppColumn In _Columns
            ' Each current column is matched to its stored copy by AppColumnID, and only Active is
            ' restored; other column properties are left as they are.
            col.Active = storedColumns.ItemByKey(col.AppColumnID).Active
        Next
        _View.FillAppColumnsTreeView()
    End Sub

End Class
