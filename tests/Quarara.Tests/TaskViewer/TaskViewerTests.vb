Imports Quarara.BradeLio
Imports Quarara.Core.UI

''' <summary>
''' The task viewer module as the program loads it at start.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class TaskViewerTests

    Private Context As QuararaApplicationContext

    <TearDown>
    Public Sub CloseTheProgram()
        CloseProgram(Context)
        Context = Nothing
    End Sub

    Private Function TaskPanel() As Control
        Return DirectCast(Context.ApplicationController.GetWorkspaceByName("MainTaskWorkSpace").GetViewByName("Task Panel Viewer Panel"), Control)
    End Function

    <Test>
    Public Sub TheTaskPanelSitsInTheTaskWorkspaceAndHideShowTaskInfoHidesAndShowsIt()
        Context = StartProgram(0)
        Dim panel = TaskPanel()
        Dim hideShow = Context.MainForm.MainAppToolsMenu.DropDownItems("ToolsHideTaskInfoMenuItem")
        Dim split = DirectCast(DirectCast(Context.MainForm, Form).Controls.Find("RightSplitContainer", True).Single(), SplitContainer)
        Assert.That(split.Panel2.Contains(panel), [Is].True)
        Dim collapsed = split.Panel2Collapsed
        hideShow.PerformClick()
        Assert.That(split.Panel2Collapsed, [Is].EqualTo(Not collapsed))
        hideShow.PerformClick()
        Assert.That(split.Panel2Collapsed, [Is].EqualTo(collapsed))
    End Sub

    ''' <summary>
    ''' Mono's WebBrowser has no engine here, so the page it is given cannot be read back; the view
    ''' asks for TaskPanelPages/testpanel.htm in the program's folder, and the build ships it there.
    ''' </summary>
    <Test>
    Public Sub TheTaskPageTheViewOpensShipsBesideTheProgram()
        Context = StartProgram(0)
        Assert.That(AllControls(TaskPanel()).OfType(Of WebBrowser).Count, [Is].EqualTo(1))
        Dim programFolder = Path.GetDirectoryName(GetType(QuararaApplicationContext).Assembly.Location)
        Dim page = File.ReadAllText(Path.Combine(programFolder, "TaskPanelPages", "testpanel.htm"))
        Assert.That(page, Does.Contain("<html"))
    End Sub

End Class
