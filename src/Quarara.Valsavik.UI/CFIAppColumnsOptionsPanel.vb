' Options panel that shows each app column as a checkable node grouped under its table name, and
' passes check changes to its presenter. The panel also watches the controller's column
' collection, so any list change marks the options as updated. Saving and resetting the options
' window are handed to the presenter, which asks this panel to refill the tree after a reset.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms

Partial Public Class CFIAppColumnsOptionsPanel
    Inherits Quarara.Controls.OptionsWindow.OptionsPanel

    Private WithEvents panelColumns As IAppColumns

    Private _Presenter As CFIAppColumnsOptionPanelPresenter
    ''' <summary>
    ''' Stays True until construction ends, so the AfterCheck events raised when
    ''' FillAppColumnsTreeView sets Checked on new nodes are not sent to the presenter as edits.
    ''' </summary>
    Private isLoading As Boolean = True
    Private appColumnBindingSource As New BindingSource

    Public Sub New(Controller As IModuleController)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _Presenter = New CFIAppColumnsOptionPanelPresenter(Controller, Me)


        'Fill table view with data
        FillAppColumnsTreeView()
        ' Assigning the WithEvents field hooks ListChanged. From here on, any change to the
        ' collection sets OptionsUpdated.
        panelColumns = CType(Controller, VALSAVIKController).AppColumns
        appColumnBindingSource.DataSource = panelColumns

        isLoading = False

    End Sub

    Protected Overrides Sub OptionsSaving(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OptionsSaving(sender, e)
        'Save appcolumns collection
        _Presenter.save()

    End Sub

    Protected Overrides Sub ResetForm(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.ResetForm(sender, e)
        _Presenter.reset()
    End Sub

    Private Sub PanelColumns_PropertyChanged(ByVal sender As Object, e As ListChangedEventArgs) Handles panelColumns.ListChanged
        OptionsUpdated = True
    End Sub

    Friend Sub FillAppColumnsTreeView()
        AppColumnsTreeView.BeginUpdate()
        AppColumnsTreeView.Nodes.Clear()

        Dim parentNode As TreeNode = AppColumnsTreeView.Nodes.Add("App Columns")
        Dim tableNode As TreeNode = Nothing
        Dim treeNode As TreeNode = Nothing

        For Each c As IAppColumn In _Presenter._Columns
            tableNode = Nothing
            treeNode = Nothing

            ' Table nodes are keyed by table name, so columns share one parent. For example, two
            ' columns of table T give one node T with two children.
            If Not parentNode.Nodes.ContainsKey(c.TableName) Then
                tableNode = parentNode.Nodes.Add(c.TableName, c.TableName)
            Else
                tableNode = parentNode.Nodes(c.TableName)
            End If

            treeNode = tableNode.Nodes.Add(c.ColumnName, c.ColumnName & ": " & c.Description)
            treeNode.Checked = c.Active
            ' The Tag holds the column itself, which is how the AfterCheck handler knows which
            ' column to change.
            treeNode.Tag = c
        Next

        AppColumnsTreeView.Sort()
        parentNode.Expand()
        AppColumnsTreeView.EndUpdate()

    End Sub

    Private Sub CheckedActiveStateChanged(sender As Object, e As TreeViewEventArgs) Handles AppColumnsTreeView.AfterCheck
        ' Root and table nodes have no Tag and are skipped, so only column nodes reach the
        ' presenter.
        If Not isLoading And Not e.Node.Tag Is Nothing Then
            _Presenter.OnCheckedActiveStateChanged(CType(e.Node.Tag, IAppColumn), e.Node.Checked)

        End If

    End Sub


End Class
