' A Windows Forms about dialog. The caller sets the public properties and ModuleList. The Load
' handler then copies them into the form's text controls and adds one list view row for each
' module. The copy button builds a text report from what the controls show, not from the
' properties. The system-info button starts MSInfo32.exe and shows a message box if that start is
' refused.
Imports System.Reflection
Imports System.IO

Public NotInheritable Class AboutBox

    Public Property ApplicationTitle As String

    Public Property ApplicationDescription As String

    ''' <summary>
    ''' ApplicationVersion must be set before the form loads, because Load calls ToString on it.
    ''' </summary>
    Public Property ApplicationVersion As Version

    Public Property ApplicationCompanyName As String

    Public Property ApplicationCopyRight As String

    Public Property ApplicationDotNetVersion As String

    ''' <summary>
    ''' Name and version of each loaded module.
    ''' </summary>
    Public Property ModuleList As List(Of Tuple(Of String, String))

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' All properties must be set before the form loads.
    ''' </summary>
    Private Sub AboutBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Initialize all of the text displayed on the About Box.
        ProductNameText.Text = ApplicationTitle
        ProductDescriptionText.Text = ApplicationDescription
        ProductVersionText.Text = ApplicationVersion.ToString
        CompanyNameText.Text = ApplicationCompanyName
        CopyrightText.Text = ApplicationCopyRight
        NetVersionText.Text = ApplicationDotNetVersion

        ' ModuleList must also be set. A Nothing list throws here, and an empty list leaves the
        ' list view empty.
        For Each appModule As Tuple(Of String, String) In ModuleList
            AddModule(appModule.Item1, appModule.Item2)
        Next
    End Sub


    ''' <summary>
    ''' Only these two exception types are caught, so any other failure from Process.Start reaches
    ''' the click handler.
    ''' </summary>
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
        ' Items.Add returns the new row, so the version goes in as its second column, which the
        ' copy handler reads as SubItems(1).
        Dim lvitem As ListViewItem = ModuleListView.Items.Add(name)
        lvitem.SubItems.Add(version)
    End Sub


    ''' <summary>
    ''' Puts what the box shows on the clipboard as text, one module a line.
    ''' </summary>
    Private Sub CopyInfoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyInfoButton.Click
        Dim info As New System.Text.StringBuilder
        info.AppendLine($"{ProductNameLabel.Text}: {ProductNameText.Text}")
        info.AppendLine($"{ProductVersionLabel.Text}: {ProductVersionText.Text}")
        info.AppendLine($"{ProductDescriptionLabel.Text}: {ProductDescriptionText.Text}")
        info.AppendLine(CompanyNameText.Text)
        info.AppendLine(CopyrightText.Text)
        info.AppendLine($"{NetVersonLabel.Text}: {NetVersionText.Text}")
        info.AppendLine($"{ModulesLabel.Text}:")
        For Each lvitem As ListViewItem In ModuleListView.Items
            ' For example, a row "Core" with version "1.2.0" becomes the line "Core 1.2.0".
            info.AppendLine($"{lvitem.Text} {lvitem.SubItems(1).Text}")
        Next
        ' The text is never empty, since every AppendLine adds at least a line break, so SetText
        ' has content to place.
        Clipboard.SetText(info.ToString)
    End Sub

    Private Sub SystemInfoButton_Click(sender As System.Object, e As System.EventArgs) Handles SystemInfoButton.Click
        SystemInfo()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Close()
    End Sub
End Class
