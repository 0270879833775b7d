''' <summary>
''' Base for presenters that holds a module controller and a view, both optional at construction and
''' settable by subclasses. ModuleController throws PresenterBaseException rather than return an
''' unset value, while View simply returns Nothing. RegisterWithController passes a name and object
''' on to the module controller's application controller.
''' </summary>
Public Class PresenterBase
    Implements IPresenter

    Private PresenterModuleController As IModuleController = Nothing

    Public Overridable Property View As IView
        Get
            Return PresenterView
        End Get
        Protected Set(value As IView)
            PresenterView = value
        End Set
    End Property

    Public Overridable Property ModuleController As IModuleController Implements IPresenter.ModuleController
        Get
            ' Throws instead of returning Nothing, so code that reaches for the controller fails
            ' here with a clear message.
            If Me.PresenterModuleController IsNot Nothing Then
                Return Me.PresenterModuleController
            Else
                Throw New PresenterBaseException("PresenterBase application controller property not initialized.")
            End If
        End Get
        Protected Set(value As IModuleController)
            Me.PresenterModuleController = value
        End Set
    End Property

    ''' <summary>
    ''' The default has no identity value; subclasses override it to supply one.
    ''' </summary>
    Public Overridable Function GetIdValue() As Object Implements IPresenter.GetIdValue
        Return Nothing
    End Function

#Region "Constructors"
    Private PresenterView As IView = Nothing
    Protected Sub New()

    End Sub
    Protected Sub New(controller As IModuleController)

        Me.PresenterModuleController = controller

    End Sub
    Protected Sub New(controller As IModuleController, view As IView)

        Me.PresenterModuleController = controller
        Me.PresenterView = view

    End Sub
#End Region

    Protected Overridable Sub RegisterWithController(name As String, view As Object)

        ' Reads the field rather than the property, so it needs a controller given through a
        ' constructor or the setter.
        Me.PresenterModuleController.AppController.Add(name, view)

    End Sub

#Region "Internal Class PresenterBaseException"
    Public Class PresenterBaseException
        Inherits System.Exception

        Public Sub New(message As String)

            MyBase.New(message)

        End Sub

        Public Sub New(message As String, innerexception As System.Exception)
            MyBase.New(message, innerexception)

        End Sub

    End Class
#End Region

End Class
