Imports System.Text
Imports Quarara.UI.Core

''' <summary>
''' Presenter for the project navigator view. It fills the tree while it is being built and
''' registers the ModuleSelected topic that node clicks raise.
''' </summary>
Public Class ProjectNavigatorPresenter
    Inherits PresenterBase

#Region "Variables"
#End Region

#Region "Properties"
    Private ReadOnly Property PresenterView() As ProjectNavigatorView
        Get
            ' The constructor only accepts a ProjectNavigatorView, so this cast relies on the base
            ' keeping that same view.
            Return CType(Me.View, ProjectNavigatorView)
        End Get
    End Property


    Public Overrides Function GetIdValue() As Object
        ' The view title is the identity, and ToString returns the same value.
        Return MyBase.View.ViewTitle
    End Function
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Default constructor
    ''' </summary>
    ''' <param name="controller"></param>
    ''' <param name="view"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal controller As IModuleController, ByVal view As ProjectNavigatorView)
        MyBase.New(controller, view)
        ' FillTree reads the view through the base, so it must run after MyBase.New.
        FillTree()

        'Add the event topics
        Me.ModuleController.AppController.EventTopics.AddEvent("ModuleSelected")
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns the string name.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return GetIdValue().ToString
    End Function

#Region "Event Handlers"
    Friend Sub OnCurrentPrincipalChanged(ByVal sender As Object, ByVal e As EventArgs)
        '' no implementation
    End Sub
#End Region

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Discovers the repository and fills the tree.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillTree()
        'Fill the view's tree with the project list
        PresenterView.FillProjectNavigatorTreeView(CType(Me.ModuleController, ProjectNavigatorController).ProjectList)
    End Sub

    ''' <summary>
    ''' Remove the broken drive link
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Public Sub RemoveBrokenLink(ByVal item As ProjectNavigatorItem)
        item.Remove()
        ' The list is saved only after the item is removed, so the save reflects the removal.
        CType(Me.ModuleController, ProjectNavigatorController).ProjectList.SaveProjNavItemCollection()
    End Sub

    ''' <summary>
    ''' If the tree view has nodes, expand them. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExpandAllTreeNodes()
        PresenterView.ExpandAllTreeNodes()
    End Sub

    ''' <summary>
    ''' If the tree view has nodes, collapse them.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CollapseAllTreeNodes()
        PresenterView.CollapseAllTreeNodes()
    End Sub

    ''' <summary>
    ''' A tool strip item was chosen.
    ''' </summary>
    ''' <param name="command"></param>
    ''' <remarks></remarks>
    Public Sub OnProjectNavigatorToolstripItemChosen(ByVal command As ICommand)
        ' The command is run directly with no check, so it must not be Nothing.
        command.Execute()
    End Sub

    ''' <summary>
    ''' A tool strip item was chosen.
    ''' </summary>
    ''' <param name="command"></param>
    ''' <remarks></remarks>
    Public Sub OnProjectNavigatorTreeMenuStripItemChosen(ByVal command As ICommand)
        command.Execute()
    End Sub

    ''' <summary>
    ''' A project navigator tree view node was clicked.
    ''' </summary>
    ''' <param name="projectinfo"></param>
    ''' <remarks></remarks>
    Public Sub OnProjectNavigatorTreeViewNodeLeftClicked(ByVal projectinfo As ProjectNavigatorItem)
        ' Clicks on an empty node or on a project that cannot connect are ignored, with no
        ' message.
        If (projectinfo IsNot Nothing) AndAlso (projectinfo.CanConnect = True) Then
            'Fire a ModuleSelected Event, this message will passed on to subscribers.
            Dim results As String() = {projectinfo.ID, projectinfo.AppModule, projectinfo.DataStoreConnectionString}

            Try
                ' Subscribers receive ID, AppModule and connection string by position, so keep
                ' this order. Any exception while raising is shown to the user here instead of
                ' propagating.
                Me.ModuleController.AppController.EventTopics.Raise("ModuleSelected", results)
            Catch ex As Exception
                Dim errorStr As New StringBuilder
                errorStr.AppendLine("The following issue occurred while loading selected project:")
                ' Each detail line is indented three spaces, e.g. "   Login failed".
                errorStr.Append(" "c, 3)
                errorStr.AppendLine(ex.Message)
                'Print the whole error if there is one
                If (ex.InnerException IsNot Nothing) AndAlso (String.IsNullOrEmpty(ex.InnerException.Message) = False) Then
                    ' Only one inner exception level is shown, and only when its message is not
                    ' empty.
                    errorStr.Append(" "c, 3)
                    errorStr.AppendLine(ex.InnerException.Message)
                End If

                errorStr.AppendLine()
                errorStr.AppendLine("Unable to load selected project")
                ' The error is only shown to the user; it is not rethrown.
                System.Windows.Forms.MessageBox.Show(errorStr.ToString, "Project Loading Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
#End Region

End Class
