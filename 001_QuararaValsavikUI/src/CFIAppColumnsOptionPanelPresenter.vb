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

    ''' <summary>
    ''' Changes only the in-memory column. Nothing is stored until save writes the collection.
    ''' </summary>
    Public Sub OnCheckedActiveStateChanged(ByVal col As IAppColumn, ByVal active As Boolean)
        col.Active = active
    End Sub

    Public Sub save()
        _Columns.save()
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the current in-memory states without reloading them, so unsaved
    ''' changes stay.
    ''' </summary>
    Public Sub reset()
        _View.FillAppColumnsTreeView()
    End Sub

End Class
