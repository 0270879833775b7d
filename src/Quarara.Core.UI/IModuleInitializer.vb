''' <summary>
''' Receives the application controller and yields a module controller by loading or running.
''' </summary>
Public Interface IModuleInitializer
    Sub SetAppController(ByVal appcontroller As IApplicationController)
    Function Load() As IModuleController
    Function Run() As IModuleController
End Interface
