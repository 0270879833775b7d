' Edits the data-store connection of one project navigator item through a connection view, and
' writes every path change straight back into that item. The constructor gives new items default
' module and provider names, then fills the view. For an existing item it parses the stored
' connection string with the provider's connection string builder; for a new item it copies the
' raw string. The browse and text-change handlers rebuild the item's connection string from the
' file path, wrapping it in a Provider/Data Source string only while the data-source label shows
' the fixed OLE DB file text. The connection test opens a connection from that stored string, so
' it uses whatever the last handler wrote.
Imports System
Imports System.Windows.Forms
Imports System.Data.Common

Imports Quarara.UI.Core

Public Class ConnectionEditPresenter
    Inherits PresenterBase

    ''' <summary>
    ''' View whose controls this presenter reads and writes; WithEvents lets OnClosePanel handle its
    ''' ViewClosed event.
    ''' </summary>
    Private WithEvents _View As ConnectionEditView = Nothing
    ''' <summary>
    ''' Item being edited; the handlers write to it directly, so saving or discarding it is left to
    ''' the caller.
    ''' </summary>
    Private WithEvents _ProjNavItem As ProjectNavigatorItem = Nothing

    ''' <summary>
    ''' The view title is this presenter's identity and ToString reuses it, so the view must be
    ''' assigned first, as the constructor does.
    ''' </summary>
    Public Overrides Function GetIdValue() As Object
        Return _View.ViewTitle
    End Function

    Public Sub OnClosePanel() Handles _View.ViewClosed
    End Sub

    Public Sub New(ByVal controller As IModuleController, _
                   ByVal view As ConnectionEditView, _
                   ByVal aprojnavitem As ProjectNavigatorItem)
        MyBase.New(controller)

        _View = view
        _ProjNavItem = aprojnavitem
        ' Only new items get defaults; existing items keep their stored module and provider, which
        ' SetupView needs to pick a provider factory.
        If aprojnavitem.IsNew Then
            _ProjNavItem.AppModule = "Quarara.UI.Valsavik"
            _ProjNavItem.NetProvider = "System.Data.OleDb"
        End If
        ' Runs after the defaults are set, because SetupView branches on IsNew and reads
        ' NetProvider.
        SetupView()
    End Sub

    Public Overrides Function ToString() As String
        Return GetIdValue.ToString
    End Function

    Friend Sub OnCurrentPrincipalChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub SetupView()
        If (Not (_ProjNavItem.IsNew)) Then
            Dim factory As DbProviderFactory = Nothing
            Dim builder As DbConnectionStringBuilder = Nothing

            ' For an existing item, the stored invariant provider name picks a factory, and that
            ' factory's builder splits the stored string into keys; a provider name that is not
            ' registered makes GetFactory throw out of the constructor.
            factory = DbProviderFactories.GetFactory(_ProjNavItem.NetProvider)
            builder = factory.CreateConnectionStringBuilder
            builder.ConnectionString = _ProjNavItem.DataStoreConnectionString
            ' With a Provider key, the label is set only when its value equals the fixed OLE DB
            ' provider name; with no Provider key, the label shows the .NET provider name.
            ' Example: "Provider=<that name>;Data Source=C:\a.mdb" gives the OLE DB label and the
            ' path C:\a.mdb.
            If builder.ContainsKey("Provider") Then
                If builder("Provider").Equals("Microsoft.Jet.OLEDB.4.0") Then
                    _View.DataSourceLabel.Text = "Microsoft Access Database File (OLE DB)"
                End If
            Else
                _View.DataSourceLabel.Text = _ProjNavItem.NetProvider
            End If
            If builder.ContainsKey("Data Source") Then
                _View.DatabaseFilePath.Text = builder("Data Source").ToString
            End If
        Else
            ' For a new item, the label is fixed to the OLE DB file text and the raw connection
            ' string, possibly empty, goes into the path box.
            _View.DataSourceLabel.Text = "Microsoft Access Database File (OLE DB)"
            _View.DatabaseFilePath.Text = _ProjNavItem.DataStoreConnectionString
        End If
    End Sub

    ''' <summary>
    ''' OK and Cancel both only close the view; neither changes the item, because the other handlers
    ''' have already written the edits.
    ''' </summary>
    Friend Sub OnOKButtonClicked()
        _View.CloseView()
    End Sub

    Friend Sub OnCancelButtonClicked()
        _View.CloseView()
    End Sub

    Friend Sub OnBrowseButtonClicked()
        Dim opendbfile As OpenFileDialog

        opendbfile = New OpenFileDialog
        ' The filter limits the picker to .mdb files; if the dialog is cancelled, the path box and
        ' the item are left untouched.
        opendbfile.Filter = "CFI Databases|*.mdb"
        opendbfile.Title = "Select Project Database File"
        If (opendbfile.ShowDialog = Windows.Forms.DialogResult.OK) Then
            _View.DatabaseFilePath.Text = opendbfile.FileName
            ' The label text decides the form of the connection string, the same test
            ' OnDBFileNameTextBoxChanged applies, so both handlers keep the item in one format.
            If _View.DataSourceLabel.Text.Equals("Microsoft Access Database File (OLE DB)") Then
                If Not (String.IsNullOrEmpty(opendbfile.FileName)) Then
                    Try
                        ' Example: choosing C:\data\p.mdb stores "Provider=<fixed provider
                        ' name>;Data Source=C:\data\p.mdb".
                        _ProjNavItem.DataStoreConnectionString = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", opendbfile.FileName)

                    Catch ex As DbException
                        _View.DatabaseFilePath.Text = String.Empty
                        MessageBox.Show("Specified project database is in an unexpected format. Cannot create connection.", _
                                        "Invalid Project Selection", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)
                    End Try
                Else
                    _ProjNavItem.DataStoreConnectionString = String.Empty
                End If
            Else
                ' For any other label, the chosen file path itself becomes the connection string.
                _ProjNavItem.DataStoreConnectionString = opendbfile.FileName
            End If
        End If
        ' The dialog is disposed once the selection has been handled, whether or not a file was
        ' chosen.
        opendbfile.Dispose()
    End Sub

    Friend Sub OnTestConnectionButtonClicked()
        Dim factory As DbProviderFactory = Nothing
        Dim connection As DbConnection = Nothing
        Dim testconopen As Boolean = False

        ' Two guards run before any attempt: a provider name must be set and the path box must be
        ' non-empty. The connection itself uses the item's stored string, not the box text.
        If Not (String.IsNullOrEmpty(_ProjNavItem.NetProvider)) Then
            If Not (String.IsNullOrEmpty(_View.DatabaseFilePath.Text)) Then
                Try
                    factory = DbProviderFactories.GetFactory(_ProjNavItem.NetProvider)
                    connection = factory.CreateConnection
                    connection.ConnectionString = _ProjNavItem.DataStoreConnectionString
                    ' Opening the connection is the whole test; any failure here, including an
                    ' unknown provider name in GetFactory, is caught and its message shown.
                    connection.Open()
                    MessageBox.Show("Test connection  succeeded.", _
                                    "Connection Test", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, _
                                    "Connection Test", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                Finally
                    ' The connection is still Nothing if the factory lookup or creation failed,
                    ' hence the check; disposing also closes a connection that was opened.
                    If Not (connection Is Nothing) Then
                        connection.Dispose()
                    End If
                End Try
            Else
                MessageBox.Show("This connection cannot be tested because no project file has been specified.", _
                                "Connection Test", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
            End If
        Else
            MessageBox.Show("Invalid Data Provider", _
                            "Connection Test", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Runs on each path edit, so the item's connection string follows the text box as it is typed;
    ''' an empty box clears the string instead of storing a Provider string with no Data Source.
    ''' </summary>
    Friend Sub OnDBFileNameTextBoxChanged()
        If _View.DataSourceLabel.Text.Equals("Microsoft Access Database File (OLE DB)") Then
            If Not (String.IsNullOrEmpty(_View.DatabaseFilePath.Text)) Then
                _ProjNavItem.DataStoreConnectionString = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", _View.DatabaseFilePath.Text)
            Else
                _ProjNavItem.DataStoreConnectionString = String.Empty
            End If
        Else
            _ProjNavItem.DataStoreConnectionString = _View.DatabaseFilePath.Text
        End If
    End Sub

End Class
