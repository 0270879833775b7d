''' <summary>
''' Base main window form that holds the application controller and main-form presenter, whose
''' setters are protected so only derived forms can assign them. Initialize has an empty body, so a
''' derived form must override it to act on the controller it receives.
''' </summary>
Public Class MainFormBase
    Inherits Form
    Implements IMainForm

    Public Sub New()
        MyBase.new()
        InitializeComponent()
    End Sub

#Region " Controller"
    Protected _Controller As IApplicationController = Nothing
    Public Overridable Property AppController As IApplicationController Implements IMainForm.AppController
        Get
            Return _Controller
        End Get
        Protected Set(ByVal value As IApplicationController)
            _Controller = value
        End Set
    End Property
#End Region

#Region " Presenter "
    Protected _Presenter As IMainFormPresenter = Nothing
    Public Overridable Property Presenter As IMainFormPresenter Implements IMainForm.Presenter
        Get
            Return _Presenter
        End Get
        Protected Set(ByVal value As IMainFormPresenter)
            _Presenter = value
        End Set
    End Property
#End Region

    Public Overridable Sub Initialize(controller As IApplicationController) Implements IMainForm.Initialize

    End Sub

End Class
