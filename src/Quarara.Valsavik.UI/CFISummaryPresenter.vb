''' <summary>
''' Presenter paired with CFISummaryView: the view creates it in its own constructor and passes
''' itself in, and the presenter supplies a fixed Guid identity that the view reports as its own.
''' </summary>
Public Class CFISummaryPresenter
    Inherits Core.UI.PresenterBase

#Region " Member Variables "
    Private WithEvents _View As CFISummaryView = Nothing
#End Region

#Region " Constructors "

    Public Sub New(ByVal controller As Core.UI.IModuleController, ByVal view As CFISummaryView)
        MyBase.New(controller)
        _View = view
    End Sub

#End Region

#Region " Public Methods "

    Public Overrides Function GetIdValue() As Object
        Return New Guid("{F1D54F4A-55E3-4d8d-AEED-8496C0E4CA22}")
    End Function

#End Region

End Class
