' Base for module initializers that hold an application controller set from outside through
' SetAppController and leave Load and Run to subclasses, each returning a module controller.
' AppController returns Nothing until SetAppController has been called.
Imports System.Windows.Forms

Public MustInherit Class ModuleInitializerBase
    Implements IModuleInitializer

    Protected Sub New()
    End Sub

    Private InitializerAppController As IApplicationController


    Protected Overridable ReadOnly Property AppController As IApplicationController
        Get
            Return InitializerAppController
        End Get
    End Property

    Public Sub SetAppController(appController As IApplicationController) Implements IModuleInitializer.SetAppController
        InitializerAppController = appController
    End Sub

    Public MustOverride Function Load() As IModuleController Implements IModuleInitializer.Load
    Public MustOverride Function Run() As IModuleController Implements IModuleInitializer.Run
End Class
