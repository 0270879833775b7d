Imports System.Reflection
Imports System.IO
Imports Quarara.UI.Core

Public NotInheritable Class AboutBox

    Public Sub New(ByVal controller As IApplicationController)

        ' This call is required by the designer.
        InitializeComponent()

        ' Set the title of the form.
        Dim applicationTitle As String
        ' When no product name is set, the title falls back to the assembly name without its
        ' extension.
        If My.Application.Info.ProductName <> "" Then
            applicationTitle = My.Application.Info.ProductName
        Else
            applicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", applicationTitle)
        ' Initialize all of the text displayed on the About Box.
        ProductNameText.Text = Application.ProductName
        ProductDescriptionText.Text = My.Application.Info.Description
        ProductVersionText.Text = My.Application.Info.Version.ToString
        CompanyNameText.Text = Application.CompanyName
        CopyrightText.Text = My.Application.Info.Copyright
        NetVersionText.Text = Assembly.GetEntryAssembly().ImageRuntimeVersion

        For Each appModule As ApplicationModuleInfo In controller.RegisteredAppModuleCatalog.ModuleLibrary.Values
            Dim moduleAssembly As Assembly

            ' Load the assembly
            If appModule.EntryPoint.Equals("Plugin") Then
                ' Plugins are read by file from the relative Plugins folder; other modules are
                ' read by assembly name. Reflection-only loading reads metadata without running
                ' module code.
                moduleAssembly = Assembly.ReflectionOnlyLoadFrom("Plugins\" & appModule.ID & ".dll")
            Else
                moduleAssembly = Assembly.ReflectionOnlyLoad(appModule.ID)
            End If

            Dim fullName As String = moduleAssembly.FullName
            Dim parameters As String() = fullName.Split(","c)
            Dim version As String = parameters(1).Substring(parameters(1).LastIndexOf("="c) + 1)
            AddModule(appModule.Name, version)
        Next
    End Sub


    Private Shared Sub SystemInfo()
        Try
            Process.Start("MSInfo32.exe")
        Catch ex As NotSupportedException
            MessageBox.Show(String.Format("Access to {0} not supported.", "MSInfo32.exe"), "Application Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch ex As Security.SecurityException
            MessageBox.Show(String.Format("Permissions to access {0} not available.", "MSInfo32.exe"), "Application Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub AddModule(name As String, version As String)
        Dim lvitem As ListViewItem = ModuleListView.Items.Add(name)
        lvitem.SubItems.Add(version)
    End Sub


    Private Sub CopyInfoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyInfoButton.Click

    End Sub

    Private Sub SystemInfoButton_Click(sender As System.Object, e As System.EventArgs) Handles SystemInfoButton.Click
        SystemInfo()
    End Sub

    ''' <summary>
    ''' OKButton is both the accept and cancel button, so Enter and Esc also close the dialog.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Close()
    End Sub
End Class
