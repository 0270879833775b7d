' Base presenter that holds a view and a module controller, both settable only by derived classes,
' and registers objects by name with the module's application controller.
Imports System

Public Class PresenterBase
    Implements IPresenter

    Private PresenterModuleController As IModuleController = Nothing
    Private PresenterView As IView = Nothing


    Public Overridable Property View() As IView Implements IPresenter.View
        Get
            Return PresenterView
        End Get
        Protected Set(value As IView)
            PresenterView = value
        End Set
    End Property

    ''' <summary>
    ''' Throws PresenterBaseException instead of returning Nothing when no controller was given, as
    ''' happens after the parameterless constructor.
    ''' </summary>
    Public Overridable Property ModuleController() As IModuleController Implements IPresenter.ModuleController
        Get
            If PresenterModuleController Is Nothing Then
                Throw New PresenterBaseException("PresenterBase application controller property not initialized.")
            End If
            Return PresenterModuleController
        End Get
        Protected Set(value As IModuleController)
            PresenterModuleController = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing unless a subclass overrides it.
    ''' </summary>
    Public Overridable Function GetIdValue() As Object Implements IPresenter.GetIdValue
        Return Nothing
    End Function


    Protected Sub New()
    End Sub

    Protected Sub New(ByVal controller As IModuleController)
        PresenterModuleController = controller
    End Sub

    Protected Sub New(ByVal controller As IModuleController, ByVal view As IView)
        PresenterModuleController = controller
        PresenterView = view
    End Sub

    ''' <summary>
    ''' Needs a controller whose AppController is set; the field is read directly, so the property's
    ''' PresenterBaseException check does not apply here.
    ''' </summary>
    Protected Overridable Sub RegisterWithController(ByVal name As String, ByVal view As Object)
        PresenterModuleController.AppController.Add(name, view)
    End Sub

    Public Class PresenterBaseException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerexception As Exception)
            MyBase.New(message, innerexception)
        End Sub
    End Class


End Class
