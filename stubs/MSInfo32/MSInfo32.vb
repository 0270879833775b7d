' Stand-in for Windows' System Information program (MSInfo32.exe), which this machine lacks. The
' About box's System Info button starts it as "MSInfo32.exe". This one opens a window listing what it
' reads from the running machine; closing the window ends it.
Module MSInfo32

    Sub Main()
        Application.EnableVisualStyles()
        Dim list As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
        list.Columns.Add("Item", 160)
        list.Columns.Add("Value", 360)
        AddItem(list, "OS Version", Environment.OSVersion.VersionString)
        AddItem(list, "System Name", Environment.MachineName)
        AddItem(list, "Processors", Environment.ProcessorCount.ToString)
        AddItem(list, "Runtime Version", Environment.Version.ToString)
        Dim window As New Form With {.Text = "System Information", .ClientSize = New Size(540, 160), .StartPosition = FormStartPosition.CenterScreen}
        window.Controls.Add(list)
        Application.Run(window)
    End Sub

    Private Sub AddItem(list As ListView, name As String, value As String)
        list.Items.Add(name).SubItems.Add(value)
    End Sub
End Module
