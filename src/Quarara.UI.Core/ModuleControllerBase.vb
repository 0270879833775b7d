' Base for module controllers. Run lets a subclass register its commands and views and extend the
' menu and toolstrip, then adds the module to the application controller under its ID. Close
' raises Deactivated, removes the registration using the same key, and then disposes the instance.
' Commands are kept in a per-instance dictionary keyed by command name, and two controllers are
' equal when they share both runtime type and ModuleID.
Imports System.Collections.Generic

''' <summary>
''' This is instantiated and returned to the client when a module is loaded
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ModuleControllerBase
    Implements IModuleController
    Implements IDisposable

    ''' <summary>
    ''' Set by the constructor or replaced by SetAppController; it must be non-null before Run or
    ''' Close, which both call into it.
    ''' </summary>
    Private ControllerAppController As IApplicationController

    Public MustOverride ReadOnly Property ModuleID() As System.Guid Implements IModuleController.ModuleID
    Protected MustOverride Sub AddCommands()
    Protected MustOverride Sub AddViews()    
    Protected MustOverride Sub ExtendMenu()
    Protected MustOverride Sub ExtendToolStrip()

    Public ReadOnly Property AppController() As IApplicationController Implements IModuleController.AppController
        Get
            Return ControllerAppController
        End Get
    End Property

    Protected Sub New(appController As IApplicationController)
        ControllerAppController = appController
    End Sub

    Public Sub SetAppController(appController As IApplicationController) Implements IModuleController.SetAppController
        ControllerAppController = appController
    End Sub

    ''' <summary>
    ''' The four hooks run in this fixed order, so ExtendMenu, for example, can use commands created
    ''' in AddCommands.
    ''' </summary>
    Public Overridable Sub Run() Implements IModuleController.Run
        AddCommands()
        AddViews()
        ExtendMenu()
        ExtendToolStrip()

        ' The key is the Guid's string in upper case; Close builds it the same way, so the Add and
        ' Remove keys match.
        AppController.Add(ModuleID.ToString.ToUpper, Me)
    End Sub

    Public Overloads Overrides Function Equals(obj As Object) As Boolean
        Dim mod_id As Object = ModuleID

        'Must have same type and not be  nothing
        If IsNothing(obj) Then
            Return False
        End If

        'Both must have same typename and moduleid
        If (Me.GetType.Equals(obj.GetType) AndAlso Not mod_id Is Nothing) Then
            ' The cast cannot fail here because obj has the same runtime type as Me, which
            ' implements IModuleController.
            Return CType(obj, IModuleController).ModuleID.Equals(mod_id)
        Else
            Return False
        End If
    End Function

    Public Event Activated(sender As Object, e As EventArgs) Implements IModuleController.Activated
    Public Sub ActivateModule() Implements IModuleController.ActivateModule
        OnActivated()
    End Sub

    Protected Overridable Sub OnActivated()
        RaiseEvent Activated(Me, New EventArgs)
    End Sub

    Public Event Deactivated(sender As Object, e As EventArgs) Implements IModuleController.Deactivated
    Public Sub DeactivateModule() Implements IModuleController.DeactivateModule
        OnDeactivated()

    End Sub

    Protected Overridable Sub OnDeactivated()
        RaiseEvent Deactivated(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Deactivation comes first, so Deactivated listeners run while the module is still registered
    ''' with the application controller.
    ''' </summary>
    Public Overridable Sub Close() Implements IModuleController.Close

        'Deactivate the module
        DeactivateModule()

        'Remove from app controller
        AppController.Remove(ModuleID.ToString.ToUpper, Me)

        'Dispose of it
        Dispose()

    End Sub

    Private ModuleCommandList As New Dictionary(Of String, ICommand)
    Public Overridable Sub AddModuleCommand(command As ICommand) Implements IModuleController.AddModuleCommand
        ' Keyed by CommandName; adding a second command with the same name throws, as
        ' Dictionary.Add does for duplicate keys.
        ModuleCommandList.Add(command.CommandName, command)
    End Sub

    ''' <summary>
    ''' Returns Nothing for an unknown name instead of throwing.
    ''' </summary>
    Public Overridable Function GetModuleCommand(commandName As String) As ICommand Implements IModuleController.GetModuleCommand
        If ModuleCommandList.ContainsKey(commandName) Then
            Return ModuleCommandList(commandName)
        Else
            Return Nothing
        End If
    End Function

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
