''' <summary>
''' Presenter exposing an identifying value and its owning module controller.
''' </summary>
Public Interface IPresenter
    Function GetIdValue() As Object
    ReadOnly Property ModuleController As IModuleController
End Interface
