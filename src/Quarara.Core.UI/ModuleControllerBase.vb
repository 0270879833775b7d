' Base for a module's controller: subclasses supply the ID, the life cycle and four build steps,
' and Run calls those steps in a fixed order before registering the controller with the
' application controller. Close reverses that by raising Deactivated, unregistering under the same
' key and disposing. The controller also keeps its own command list keyed by command name, which
' subclasses fill and query.
Imports System.ComponentModel.Composition

Public MustInherit Class ModuleControllerBase
    Implements IModuleController
    Implements IDisposable

    Private ControllerAppController As IApplicationController
    Public ReadOnly Property AppController As IApplicationController Implements IModuleController.AppController
        Get
            Return Me.ControllerAppController
        End Get
    End Property

    Public MustOverride ReadOnly Property ModuleID As Guid Implements IModuleController.ModuleID
    Public MustOverride ReadOnly Property LifeCycle As ModuleLifeCycle Implements IModuleController.LifeCycle
    Protected MustOverride Sub AddCommands()
    Protected MustOverride Sub AddViews()
    Protected MustOverride Sub ExtendMenu()
    Protected MustOverride Sub ExtendToolStrip()

    Private ModuleCommandList As Dictionary(Of String, ICommand)

    Protected Sub New(appController As IApplicationController)

        Me.ModuleCommandList = New Dictionary(Of String, ICommand)
        Me.ControllerAppController = appController

    End Sub

    Public Sub SetAppController(appController As IApplicationController) Implements IModuleController.SetAppController

        Me.ControllerAppController = appController

    End Sub

    Public Overridable Sub Run() Implements IModuleController.Run

        ' Commands are in the list before AddViews, ExtendMenu and ExtendToolStrip run, so those
        ' overrides can fetch them with GetModuleCommand.
        Me.AddCommands()

        Me.AddViews()
        Me.ExtendMenu()
        Me.ExtendToolStrip()

        ' The key is the GUID's hyphenated hex text in upper case; Close builds it the same way,
        ' so its Remove call uses the identical key.
        Me.AppController.Add(Me.ModuleID.ToString.ToUpper, Me)

    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean

        ' ModuleID is a Guid, so the boxed value is never Nothing; equality needs the same runtime
        ' type and the same ModuleID.
        Dim moduleidvalue As Object = Me.ModuleID

        If IsNothing(obj) Then Return False

        If Me.GetType.Equals(obj.GetType) AndAlso moduleidvalue IsNot Nothing Then

            Return (DirectCast(obj, IModuleController).ModuleID.Equals(moduleidvalue))

        Else

            Return False

        End If

    End Function

#Region "IModuleController:Event_Activate"
    Public Event Activated(sender As Object, e As EventArgs) Implements IModuleController.Activated
    Public Sub ActivateModule() Implements IModuleController.ActivateModule

        Me.OnActivated()

    End Sub
    Protected Overridable Sub OnActivated()

        RaiseEvent Activated(Me, New EventArgs)

    End Sub
#End Region

#Region "IModuleController:Event_Deactivate"
    Public Event Deactivated(sender As Object, e As EventArgs) Implements IModuleController.Deactivated
    Public Sub DeactivateModule() Implements IModuleController.DeactivateModule

        Me.OnDeactivated()

    End Sub
    Protected Overridable Sub OnDeactivated()

        RaiseEvent Deactivated(Me, New EventArgs)

    End Sub
#End Region

    Public Overridable Sub Close() Implements IModuleController.Close

        ' Deactivated fires while the controller is still registered, and Dispose runs last.
        Me.DeactivateModule()
        Me.AppController.Remove(Me.ModuleID.ToString.ToUpper, Me)
        Me.Dispose()

    End Sub

    Public Overridable Sub AddModuleCommand(command As ICommand) Implements IModuleController.AddModuleCommand

        ' Dictionary.Add throws ArgumentException when a command with the same CommandName is
        ' already present.
        Me.ModuleCommandList.Add(command.CommandName, command)

    End Sub

    Public Overridable Function GetModuleCommand(commandName As String) As ICommand Implements IModuleController.GetModuleCommand

        If Me.ModuleCommandList.ContainsKey(commandName) Then
            Return Me.ModuleCommandList.Item(commandName)
        Else
            Return Nothing
        End If

    End Function

#Region "Dispose"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ''' <summary>
    ''' Only records that disposal happened; no resources are released here, so overrides add their
    ''' own cleanup.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
