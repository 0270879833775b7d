' Pairs the planning view with its module controller and adds no behaviour of its own.
Option Strict On
Option Explicit On
Option Infer Off

Imports Quarara.Core.UI
Imports Quarara.Business.Valsavik

Public Class CFIPlanningPresenter : Inherits PresenterBase
    Private WithEvents _View As CFIPlanningView = Nothing

    ''' <summary>
    ''' A fixed Guid, so every instance reports the same id.
    ''' </summary>
    Public Overrides Function GetIdValue() As Object
        Return New Guid("{FC719CE1-C1DB-4fd7-A7E4-27541A59527B}")
    End Function

    Public Sub New(ByVal controller As IModuleController, ByVal view As CFIPlanningView)
        MyBase.New(controller)
        _View = view
    End Sub
End Class
