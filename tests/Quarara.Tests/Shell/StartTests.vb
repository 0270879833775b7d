Imports Quarara.BradeLio
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms

''' <summary>
''' The start as QuararaBootStrapper.Main joins it (ProgramStart), then the main window's own commands.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class StartTests

    ''' <summary>
    ''' Set by each test. TearDown disposes it and resets it to Nothing, so a later test that fails
    ''' before starting does not dispose it again.
    ''' </summary>
    Private Context As QuararaApplicationContext

    <TearDown>
    Public Sub CloseTheProgram()
        CloseProgram(Context)
        Context = Nothing
    End Sub

    Private Function MainForm() As IMainForm
        Return Context.MainForm
    End Function

    Private Function SplitContainer(name As String) As SplitContainer
        ' Searches all child controls. Single throws unless exactly one split container has the
        ' name.
        Return DirectCast(DirectCast(MainForm(), Form).Controls.Find(name, True).Single(), SplitContainer)
    End Function

    <Test>
    Public Sub SplashShowsItsMinimumTimeThenTheMainWindowHasMenusToolbarStatusAndWorkspaces()
        Dim clock = Stopwatch.StartNew()
        ' StartProgram returns only after the splash's minimum time. The check allows 0.1 s under
        ' the 3 seconds requested.
        Context = StartProgram(3)
        Assert.That(clock.Elapsed.TotalSeconds, [Is].GreaterThanOrEqualTo(2.9))
        Assert.That(Context.SplashScreenManager.SplashVisible, [Is].False)

        ' Ampersands are dropped, so the comparison uses the captions without their access-key
        ' marks.
        Dim menus = MainForm().MainAppMenu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text.Replace("&", "")).ToList()
        Assert.That(menus, [Is].EqualTo({"File", "Reports", "Tools", "Help"}))
        Assert.That(MainForm().MainAppToolBar.Items.Count, [Is].GreaterThan(0))
        ' The status label must sit inside the main status strip.
        Assert.That(MainForm().MainAppStatusStripLabel.Owner, [Is].SameAs(MainForm().MainAppStatus))
        For Each workspace In {"MainNavigationWorkspace", "MainSummaryWorkSpace", "MainApplicationWorkspace", "MainTaskWorkSpace"}
            Assert.That(Context.ApplicationController.GetWorkspaceByName(workspace), [Is].Not.Null, workspace)
        Next
    End Sub

    <Test>
    Public Sub FileExitEndsTheProgramAndRaisesTheExitThatSavesSettings()
        Context = StartProgram(0)
        Dim exitRaised As Boolean = False
        Dim onExit As EventHandler = Sub(s, e) exitRaised = True
        AddHandler Application.ApplicationExit, onExit
        Dim exitItem = MainForm().MainAppFileMenu.DropDownItems("FileAppExitMenuItem")
        ' A one-shot timer, so the click happens only after Context.Run has started the message
        ' loop. Exiting from within the loop is what lets Run return.
        Dim clickLater As New Timer With {.Interval = 200}
        AddHandler clickLater.Tick, Sub(s, e)
                                        clickLater.Stop()
                                        exitItem.PerformClick()
                                    End Sub
        clickLater.Start()
        Context.Run()
        ' Removed so the handler does not outlive this test.
        RemoveHandler Application.ApplicationExit, onExit
        Assert.That(DirectCast(MainForm(), Form).Visible, [Is].False)
        Assert.That(exitRaised, [Is].True)
    End Sub

    <Test>
    Public Sub HideSummaryTogglesTheSummaryPanelAndItsMenuText()
        Context = StartProgram(0)
        Dim item = MainForm().MainAppToolsMenu.DropDownItems("ToolsHideSummaryMenuItem")
        Dim panels = SplitContainer("LeftSplitContainer")
        ' The starting state is read rather than assumed, so the test holds whichever state the
        ' panel starts in.
        Dim collapsed = panels.Panel2Collapsed
        item.PerformClick()
        Assert.That(panels.Panel2Collapsed, [Is].EqualTo(Not collapsed))
        ' The menu text names the action that is now available: Show after hiding, Hide after
        ' showing.
        Assert.That(item.Text, [Is].EqualTo(If(collapsed, "Hide &Summary Panel", "Show &Summary Panel")))
        ' A second click must bring the panel back to where it started.
        item.PerformClick()
        Assert.That(panels.Panel2Collapsed, [Is].EqualTo(collapsed))
    End Sub

    <Test>
    Public Sub HideTaskInfoTogglesTheTaskPanelAndItsMenuText()
        Context = StartProgram(0)
        Dim item = MainForm().MainAppToolsMenu.DropDownItems("ToolsHideTaskInfoMenuItem")
        Dim panels = SplitContainer("RightSplitContainer")
        ' Read, not assumed, as in the summary test.
        Dim collapsed = panels.Panel2Collapsed
        item.PerformClick()
        Assert.That(panels.Panel2Collapsed, [Is].EqualTo(Not collapsed))
        ' Only one click here, so the panel is left toggled. TearDown closes the program anyway.
        Assert.That(item.Text, [Is].EqualTo(If(collapsed, "Hide &Task Info Panel", "Show &Task Info Panel")))
    End Sub

End Class
