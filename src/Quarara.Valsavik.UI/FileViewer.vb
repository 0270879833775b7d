''' <summary>
''' Shows a text report file, read-only. The file is read when the form loads, so the path may be
''' set before the report is written.
''' </summary>
Public Class FileViewer
    Inherits Form

    Private ReportTextBox As TextBox

    Public Property ReportFilePath As String = String.Empty

    Public Sub New()
        ReportTextBox = New TextBox With {
            .Multiline = True,
            .ReadOnly = True,
            .WordWrap = False,
            .ScrollBars = ScrollBars.Both,
            .Dock = DockStyle.Fill,
            .Font = New Font(FontFamily.GenericMonospace, 9.0!)
        }
        Controls.Add(ReportTextBox)
        Size = New Size(800, 600)
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ReportTextBox.Text = IO.File.ReadAllText(ReportFilePath)
        ReportTextBox.Select(0, 0)
    End Sub

End Class
