' Base user control for views that exposes the workspace, module controller and presenter through
' the view interface and bases identity on the presenter's id value. Equals, GetHashCode, ToString
' and ID all derive from GetIdValue, so two view instances of one type backed by presenters with
' equal ids count as the same view. Activation, deactivation and closing are relayed as events
' through overridable On-methods. ViewClosing handlers can veto a close before deactivation and
' ViewClosed fire.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Partial Public Class ViewBase
    Inherits UserControl
    Implements IView

#Region " Öffentliche Einstellungen "

    Public ViewWorkspace As IWorkspace = Nothing
    Public ViewModuleController As IModuleController = Nothing
    Public ViewPresenter As IPresenter = Nothing

    'Controller und Presenter
    Public Overridable ReadOnly Property ModuleController As IModuleController Implements IView.ModuleController
        Get
            ' The presenter's module controller takes precedence, and ViewModuleController is used
            ' only while no presenter is set.
            Return If(ViewPresenter IsNot Nothing, ViewPresenter.ModuleController, ViewModuleController)
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing when no presenter is set, which makes Equals return False and makes
    ''' GetHashCode and ToString fall back to the base behavior.
    ''' </summary>
    Protected Overridable Function GetIdValue() As Object
        Return ViewPresenter?.GetIdValue
    End Function

    Public Overridable Property Presenter As IPresenter Implements IView.Presenter
        Get
            Return ViewPresenter
        End Get
        Protected Set(value As IPresenter)
            ViewPresenter = value
        End Set
    End Property

    ''' <summary>
    ''' ID equals ToString, so it is the id value's text when a presenter supplies one and the base
    ''' control text otherwise.
    ''' </summary>
    Public Overridable ReadOnly Property ID As String Implements IView.ID
        Get
            Return ToString()
        End Get
    End Property

    Public Overridable ReadOnly Property ViewTitle As String Implements IView.ViewTitle
        Get
            Return String.Empty
        End Get
    End Property

    Public Overridable Property ContainingWorkspace As IWorkspace Implements IView.ContainingWorkspace
        Get
            Return ViewWorkspace
        End Get
        Set(value As IWorkspace)
            ViewWorkspace = value
        End Set
    End Property

    Public Overridable ReadOnly Property IsDirty As Boolean Implements IView.IsDirty
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property IsSaveable As Boolean Implements IView.IsSaveable
        Get
            Return False
        End Get
    End Property

    Public Overrides Function Equals(obj As Object) As Boolean Implements IView.Equals
        ' In design mode the comparison falls back to base reference equality and never consults
        ' the presenter.
        If DesignMode Then
            Return MyBase.Equals(obj)
        End If

        Dim ThisId = GetIdValue()
        ' Types must match exactly, not just share ViewBase, so the DirectCast cannot fail. For
        ' example, two views of the same type whose presenters both return 42 are equal, while a
        ' view without an id is never equal to anything, not even itself.
        If obj IsNot Nothing AndAlso Me.GetType.Equals(obj.GetType) AndAlso ThisId IsNot Nothing Then
            Return ThisId.Equals(DirectCast(obj, ViewBase).GetIdValue())
        Else
            Return False
        End If
    End Function

    Public Overrides Function GetHashCode() As Integer Implements IView.GetHashCode
        If DesignMode Then
            Return MyBase.GetHashCode()
        End If

        ' Hashes the same id value that Equals compares, so equal views produce equal hashes;
        ' without an id the reference-based base hash applies.
        Dim IdValue = GetIdValue()
        If IdValue IsNot Nothing Then
            Return IdValue.GetHashCode()
        Else
            Return MyBase.GetHashCode()
        End If
    End Function

    Public Overrides Function ToString() As String Implements IView.ToString
        Dim IdValue = GetIdValue()
        If IdValue Is Nothing Then
            Return MyBase.ToString()
        Else
            Return IdValue.ToString()
        End If
    End Function

    Public Overridable Sub SaveWork() Implements IView.SaveWork

    End Sub

#End Region

#Region " VORLÄUFIG "
    'Alloes benoetigte nach IView
    Public Event ViewActivated(sender As Object, e As EventArgs) Implements IView.ViewActivated

    Protected Overridable Sub OnViewActivated(sender As Object, e As EventArgs)
        RaiseEvent ViewActivated(sender, e)
    End Sub

    ''' <summary>
    ''' ActivateView and DeactivateView raise their events with the view itself as sender and empty
    ''' event args.
    ''' </summary>
    Public Overridable Sub ActivateView() Implements IView.ActivateView
        OnViewActivated(Me, New EventArgs())
    End Sub

    Public Event ViewDeactivated(sender As Object, e As EventArgs) Implements IView.ViewDeactivated

    Protected Overridable Sub OnViewDeactivated(sender As Object, e As EventArgs)
        RaiseEvent ViewDeactivated(sender, e)
    End Sub

    Public Overridable Sub DeactivateView() Implements IView.DeactivateView
        OnViewDeactivated(Me, New EventArgs())
    End Sub

    Public Event ViewClosing(sender As Object, e As ViewClosingEventArgs) Implements IView.ViewClosing

    Protected Overridable Sub OnViewClosing(sender As Object, e As ViewClosingEventArgs)
        RaiseEvent ViewClosing(sender, e)
    End Sub

    Public Event ViewClosed(sender As Object, e As EventArgs) Implements IView.ViewClosed

    Protected Overridable Sub OnViewClosed(sender As Object, e As EventArgs)
        ' A fresh args object with Cancel cleared is handed to ViewClosing handlers; if any
        ' handler sets Cancel, the view is neither deactivated nor reported closed.
        Dim Args As New ViewClosingEventArgs()
        Args.Cancel = False
        OnViewClosing(sender, Args)

        If Not Args.Cancel Then
            ' The order is closing, then deactivation, then closed, with the caller's e reused for
            ' the last two.
            OnViewDeactivated(sender, e)
            RaiseEvent ViewClosed(sender, e)
        End If
    End Sub

    Public Overridable Sub CloseView() Implements IView.CloseView
        ' The parameterless public entry delegates to the protected overload with the view itself
        ' as sender, so derived classes can override either level.
        CloseView(Me, New EventArgs())
    End Sub

    Protected Overridable Sub CloseView(sender As Object, e As EventArgs)
        OnViewClosed(sender, e)
    End Sub

#End Region

#Region " Prinzipal "
    ''' <summary>
    ''' Protected, so only this class and derived views can subscribe; it is raised through
    ''' OnCurrentPrincipalChanged, which derived views may override.
    ''' </summary>
    Protected Event CurrentPrincipalChanged As EventHandler

    Protected Overridable Sub OnCurrentPrincipalChanged(sender As Object, e As EventArgs)
        RaiseEvent CurrentPrincipalChanged(sender, e)
    End Sub
#End Region

End Class
