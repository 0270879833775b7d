' Presents an edit dialog for a project navigator item's data store connection and writes each
' edit straight into the item. The constructor records the item's original connection string,
' gives new items OLE DB defaults, then fills the view through SetupView. The data source label's
' text acts as a mode switch: when it shows the Access label, the browse and text-changed handlers
' build a Jet OLE DB connection string from the file path, and otherwise they store the path as it
' is. OK only closes the view, cancel restores the recorded string first, and the test button
' opens a connection from the item's current provider and string.
Imports System.Data.Common
Imports Quarara.Core.UI
Public Class ConnectionEditPresenter
    Inherits PresenterBase


    Private WithEvents _View As ConnectionEditView = Nothing
    Private WithEvents _ProjNavItem As ProjectNavigatorItem = Nothing
    ''' <summary>
    ''' Snapshot taken in the constructor and written back only by OnCancelButtonClicked, because
    ''' every other handler changes the item directly.
    ''' </summary>
    Private _OriginalConnectionString As String = Nothing


    ''' <summary>
    ''' The view title is the presenter's identity value, and ToString returns the same text.
    ''' </summary>
    Public Overrides Function GetIdValue() As Object
        Return _View.ViewTitle
    End Function

    Public Sub OnClosePanel() Handles _View.ViewClosed
    End Sub

    Public Sub New(ByVal controller As IModuleController, ByVal view As ConnectionEditView, ByVal aprojnavitem As ProjectNavigatorItem)
        MyBase.New(controller)
        _View = view
        _ProjNavItem = aprojnavitem
        ' Captured before the defaults below and before SetupView, so cancelling restores the
        ' string exactly as it was on entry.
        _OriginalConnectionString = aprojnavitem.DataStoreConnectionString
        If (aprojnavitem.IsNew) Then
            _ProjNavItem.AppModule = "Quarara.Valsavik.UI"
            _ProjNavItem.NetProvider = "System.Data.OleDb"
        End If

        SetupView()
    End Sub

    Public Overrides Function ToString() As String
        Return Me.GetIdValue.ToString
    End Function

    Friend Sub OnCurrentPrincipalChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub SetupView()
        ' Check if it's a new project item
        If _ProjNavItem.IsNew Then
            ' Set up the view with defaults
            _View.DataSourceLabel.Text = "Microsoft Access Database File (OLE DB)"
            _View.DatabaseFilePath.Text = _ProjNavItem.DataStoreConnectionString
        Else
            'Get the connection string settings
            Dim ConBuilder As DbConnectionStringBuilder = Nothing
            ' An existing item's stored string is parsed with the builder from the item's own
            ' provider, so its keys are read the way that provider defines them.
            ConBuilder = DbProviderFactories.GetFactory(_ProjNavItem.NetProvider).CreateConnectionStringBuilder
            ConBuilder.ConnectionString = _ProjNavItem.DataStoreConnectionString
            If ConBuilder.ContainsKey("Provider") Then
                ' If a Provider key is present but is not Jet, the label keeps whatever text it
                ' already had. That text later decides how edits are turned back into a connection
                ' string.
                If ConBuilder("Provider").Equals("Microsoft.Jet.OLEDB.4.0") Then
                    _View.DataSourceLabel.Text = "Microsoft Access Database File (OLE DB)"
                End If
            Else
                _View.DataSourceLabel.Text = _ProjNavItem.NetProvider
            End If
            If ConBuilder.ContainsKey("Data Source") Then
                _View.DatabaseFilePath.Text = ConBuilder("Data Source").ToString
            End If
        End If
    End Sub

    Friend Sub OnOKButtonClicked()
        ' Nothing is written back here, because the browse and text-changed handlers have already
        ' updated the item.
        _View.CloseView()
    End Sub

    Friend Sub OnCancelButtonClicked()
        _ProjNavItem.DataStoreConnectionString = _OriginalConnectionString
        _View.CloseView()
    End Sub

    Friend Sub OnBrowseButtonClicked()

        Using FileDlg As New OpenFileDialog
        FileDlg.Filter = "CFI Databases|*.mdb"
        FileDlg.Title = "Select Project Database File"
        If FileDlg.ShowDialog = DialogResult.OK Then
            _View.DatabaseFilePath.Text = FileDlg.FileName
            ' In Jet mode the chosen path is wrapped in a full connection string; in any other
            ' mode the bare file name is stored as the connection string.
            If _View.DataSourceLabel.Text.Equals("Microsoft Access Database File (OLE DB)") Then
                If Not String.IsNullOrEmpty(FileDlg.FileName) Then
                    Try
                        _ProjNavItem.DataStoreConnectionString = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", FileDlg.FileName)
                    Catch ex As DbException
                        _View.DatabaseFilePath.Text = String.Empty
                        MessageBox.Show("Specified project database is in an unexpected format. Cannot create connection.", "Invalid Project Selection", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                Else
                    _ProjNavItem.DataStoreConnectionString = String.Empty
                End If
            Else
                _ProjNavItem.DataStoreConnectionString = FileDlg.FileName
            End If
        End If
        End Using

    End Sub

    Friend Sub OnTestConnectionButtonClicked()

        ' Validate
        Dim DB As DbConnection = Nothing
        If Not String.IsNullOrEmpty(_ProjNavItem.NetProvider) Then
            If Not String.IsNullOrEmpty(_View.DatabaseFilePath.Text) Then
                DB = DbProviderFactories.GetFactory(_ProjNavItem.NetProvider).CreateConnection
                Using DB
                    Try
                        ' The test uses the item's stored connection string and checks the text
                        ' box only for emptiness. The Using block disposes the connection when it
                        ' ends, including after a successful open.
                        DB.ConnectionString = _ProjNavItem.DataStoreConnectionString
                        DB.Open()
                        MessageBox.Show("Test connection  succeeded.", "Connection Test", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Connection Test", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End Using
            Else
                MessageBox.Show("This connection cannot be tested because no project file has been specified.", "Connection Test", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            MessageBox.Show("Invalid Data Provider", "Connection Test", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Friend Sub OnDBFileNameTextBoxChanged()
        ' Example: in Jet mode the path C:\data\p.mdb becomes
        ' Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\data\p.mdb, and clearing the box stores
        ' an empty string.
        If _View.DataSourceLabel.Text.Equals("Microsoft Access Database File (OLE DB)") Then
            If Not String.IsNullOrEmpty(_View.DatabaseFilePath.Text) Then
                _ProjNavItem.DataStoreConnectionString = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", _View.DatabaseFilePath.Text)
            Else
                _ProjNavItem.DataStoreConnectionString = String.Empty
            End If
        Else
            _ProjNavItem.DataStoreConnectionString = _View.DatabaseFilePath.Text
        End If
    End Sub

End Class
