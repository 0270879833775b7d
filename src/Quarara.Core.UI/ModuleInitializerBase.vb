''' <summary>
''' Base for a module's initializer: subclasses implement Load and Run to produce a controller, and
''' the application controller they read through AppController is whatever SetAppController last
''' stored, Nothing until then.
''' </summary>
Public MustInherit Class ModuleInitializerBase
    Implements IModuleInitializer

    Private InitializerAppController As IApplicationController
    Protected Overridable ReadOnly Property AppController As IApplicationController
        Get
            Return Me.InitializerAppController
        End Get
    End Property

    Public MustOverride Function Load() As IModuleController Implements IModuleInitializer.Load
    Public MustOverride Function Run() As IModuleController Implements IModuleInitializer.Run

    Protected Sub New()
    End Sub

    Public Sub SetAppController(appController As IApplicationController) Implements IModuleInitializer.SetAppController

        Me.InitializerAppController = appController

    End Sub

End Class
