''' <summary>
''' Contract for a module controller identified by a Guid, with a lifecycle kind and activation
''' events. It can be run, activated, deactivated and closed, and it stores commands that are looked
''' up by name.
''' </summary>
Public Interface IModuleController
    ReadOnly Property ModuleID As Guid
    ReadOnly Property AppController As IApplicationController

    Event Activated(ByVal sender As Object, ByVal e As EventArgs)
    Event Deactivated(ByVal sender As Object, ByVal e As EventArgs)

    ReadOnly Property LifeCycle() As ModuleLifeCycle

    Sub SetAppController(ByVal appcontroller As IApplicationController)

    Sub Run()
    Sub ActivateModule()
    Sub DeactivateModule()
    Sub Close()

    Sub AddModuleCommand(ByVal command As ICommand)
    Function GetModuleCommand(ByVal commandName As String) As ICommand

End Interface
