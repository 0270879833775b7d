' Drives the project navigator tree. The constructor fills the view from the controller's project
' list and registers the "ModuleSelected" event topic. A left click on a connectable item raises
' that topic with the item's details. Any exception that comes out of raising the topic is
' reported in an error dialog. Toolstrip and tree menu choices simply execute the command passed
' in. The controller must be a ProjectNavigatorController, or the casts throw.
Imports System.ComponentModel.Composition
Imports System.ComponentModel.Composition.Hosting
Imports System.Text
Imports Quarara.Core.UI

Public Class ProjectNavigatorPresenter
    Inherits PresenterBase

    Private ReadOnly Property PresenterView As ProjectNavigatorView
        Get
            Return DirectCast(View, ProjectNavigatorView)
        End Get
    End Property

    Public Overrides Function GetIdValue() As Object
        ' ToString also returns this title, because it formats GetIdValue.
        Return View.ViewTitle
    End Function


    Public Sub New(controller As IModuleController, view As ProjectNavigatorView)
        MyBase.New(controller, view)
        FillTree()
        ModuleController.AppController.EventTopics.AddEvent("ModuleSelected")
    End Sub

    Public Overrides Function ToString() As String
        Return GetIdValue.ToString()
    End Function

    Friend Sub OnCurrentPrincipalChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub FillTree()
        ' DirectCast throws InvalidCastException if the module controller is not a
        ' ProjectNavigatorController.
        PresenterView.FillProjectNavigatorTreeView(DirectCast(ModuleController, ProjectNavigatorController).ProjectList)
    End Sub

    Public Sub RemoveBrokenLink(item As ProjectNavigatorItem)
        item.Remove()
        ' The whole collection is saved right after the removal, so the deletion is persisted at
        ' once.
        DirectCast(ModuleController, ProjectNavigatorController).ProjectList.SaveProjNavItemCollection()
    End Sub

    Public Sub ExpandAllTreeNodes()
        PresenterView.ExpandAllTreeNodes()
    End Sub

    Public Sub CollapseAllTreeNodes()
        PresenterView.CollapseAllTreeNodes()
    End Sub

    Public Sub OnProjectNavigatorToolstripItemChosen(command As ICommand)
        command.Execute()
    End Sub

    Public Sub OnProjectNavigatorTreeMenuStripItemChosen(command As ICommand)
        command.Execute()
    End Sub

    Public Sub OnProjectNavigatorTreeViewNodeLeftClicked(projectinfo As ProjectNavigatorItem)
        ' A Nothing item, or one that cannot connect, is ignored without raising anything.
        If projectinfo Is Nothing OrElse Not projectinfo.CanConnect Then
            Exit Sub
        End If

        ' The payload order is ID, module, then connection string, so a handler that reads it by
        ' index depends on this order.
        Dim info As String() = {projectinfo.ID, projectinfo.AppModule, projectinfo.DataStoreConnectionString}

        Try
            ModuleController.AppController.EventTopics.Raise("ModuleSelected", info)
        Catch ex As Exception
            Dim sb = New StringBuilder()
            sb.AppendLine("The following issue occurred while loading selected project:")
            ' Each message is indented three spaces. The inner exception line is added only when
            ' its message is not empty, so a wrapped error gives two indented lines and a plain
            ' one gives one.
            sb.Append(" "c, 3)
            sb.AppendLine(ex.Message)
            If ex.InnerException IsNot Nothing AndAlso (Not String.IsNullOrEmpty(ex.InnerException.Message)) Then
                sb.Append(" "c, 3)
                sb.AppendLine(ex.InnerException.Message)
            End If
            sb.AppendLine()
            sb.AppendLine("Unable to load selected project")

            MessageBox.Show(sb.ToString(), "Project Loading Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
