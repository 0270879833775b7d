Imports System.Data.Common
Imports System.Reflection
Imports Quarara.BradeLio
Imports Quarara.Core.UI

''' <summary>
''' Help > About, the tool bar's Help button and Tools > Options with its PlugIns panel. Each test
''' runs the program's Main in a folder of its own; once the main window shows, the test works its
''' menus and buttons and answers the dialogs they open.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class OptionsTests

    ''' <summary>
    ''' Caption of the dialog the Edit button opens; the Add button's dialog has another caption,
    ''' which is why AnswerEdit takes the caption as an argument.
    ''' </summary>
    Private Const EditCaption As String = "Editing Application Module - [Edit]"

    <SetUp>
    Public Sub NewWorkingFolder()
        ' The program's module folders are found beside it, its catalogue in the working folder.
        Directory.CreateDirectory(Path.Combine(TestContext.CurrentContext.TestDirectory, "Modules"))
        Directory.CreateDirectory(Path.Combine(TestContext.CurrentContext.TestDirectory, "PlugIns"))
        Dim work As String = Path.Combine(Path.GetTempPath(), "OptionsTests")
        ' Removing the previous test's work folder and everything in it means a catalogue saved by
        ' one test cannot show up in another test's ModuleRows, which several tests expect to be
        ' empty.
        If Directory.Exists(work) Then Directory.Delete(work, True)
        ' The created folder's full path becomes the working directory, so relative names such as
        ' the add test's module file resolve inside it.
        Environment.CurrentDirectory = Directory.CreateDirectory(work).FullName
        ' Mono's file dialog opens in the folder it last showed, or else on the desktop; a missing
        ' desktop makes it stop on an error box.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
    End Sub

    ''' <summary>
    ''' Puts the working directory back, pass or fail, so the temporary folder is not the current
    ''' directory when the next SetUp deletes it.
    ''' </summary>
    <TearDown>
    Public Sub BackToTestFolder()
        Environment.CurrentDirectory = TestContext.CurrentContext.TestDirectory
    End Sub

    Private Shared Function OptionsMenuItem(main As IMainForm) As ToolStripItem
        Return main.MainAppToolsMenu.DropDownItems("ToolsOptionsMenuItem")
    End Function

    ''' <summary>
    ''' Item texts of the plug-in list in display order, joined by semicolons; the order matters
    ''' where a test compares the whole string rather than its members.
    ''' </summary>
    Private Shared Function Listed(dialog As Form) As String
        Return String.Join(";", FindControl(Of ListView)(dialog, "PlugInListView").Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Function

    ''' <summary>
    ''' Single fails the test when no row, or more than one, has that text; the row is selected
    ''' before its button is clicked.
    ''' </summary>
    Private Shared Sub Pick(dialog As Form, name As String, buttonName As String)
        FindControl(Of ListView)(dialog, "PlugInListView").Items.Cast(Of ListViewItem).Single(Function(i) i.Text = name).Selected = True
        FindControl(Of Button)(dialog, buttonName).PerformClick()
    End Sub

    ''' <summary>
    ''' Sets the name in the module edit dialog and closes it with the named button.
    ''' </summary>
    Private Shared Sub AnswerEdit(caption As String, newName As String, buttonName As String)
        ' Only registers the answer, so callers call it before the click that opens the dialog;
        ' with CancelButton the new name is still typed, which lets a test show that it is
        ' dropped.
        WhenShown(caption, Sub(f)
                               FindControl(Of TextBox)(f, "TextBox1").Text = newName
                               FindControl(Of Button)(f, buttonName).PerformClick()
                           End Sub)
    End Sub

    ''' <summary>
    ''' "Assembly simple name=Name" for each row of the catalogue's Modules table.
    ''' </summary>
    Private Shared Function ModuleRows() As String()
        Dim rows As New List(Of String)
        ' The connection string is found by its setting name in the test's configuration and the
        ' factory by the provider name it carries, so the query runs on whatever ADO.NET provider
        ' the catalogue names.
        Dim catalog = Configuration.ConfigurationManager.ConnectionStrings("Quarara.BradeLio.My.MySettings.AppCatalogConnectionString")
        Using cn As DbConnection = DbProviderFactories.GetFactory(catalog.ProviderName).CreateConnection()
            cn.ConnectionString = catalog.ConnectionString
            cn.Open()
            Using cm As DbCommand = cn.CreateCommand
                ' ORDER BY ID fixes the array order, since the tests compare whole arrays with
                ' EqualTo.
                cm.CommandText = "SELECT ID, Name FROM Modules ORDER BY ID"
                Using dr As DbDataReader = cm.ExecuteReader
                    While dr.Read
                        ' Keeps the ID up to its first comma: ID "A, B" with Name "N" gives "A=N",
                        ' and an ID without a comma is kept whole.
                        rows.Add($"{dr.GetString(0).Split(","c)(0)}={dr.GetString(1)}")
                    End While
                End Using
            End Using
        End Using
        Return rows.ToArray
    End Function

    <Test>
    Public Sub AboutFromHelpMenuAndToolBarShowsProductAndModules()
        ' Each showing of the About box adds two entries, the labels and then the module list, so
        ' two showings give four.
        Dim shown As New List(Of String)
        Dim readAbout As Action(Of Form) = Sub(f)
                                               shown.Add(String.Join("|", {"ProductNameText", "ProductDescriptionText", "ProductVersionText", "CompanyNameText", "CopyrightText", "NetVersionText"}.Select(Function(n) FindControl(Of Label)(f, n).Text)))
                                               shown.Add(String.Join(";", FindControl(Of ListView)(f, "ModuleListView").Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text)))
                                               f.Close()
                                           End Sub
        RunProgram(Sub(main)
                       ' One handler per showing, each registered just before its click: first for
                       ' the Help menu item, then for the tool bar button.
                       WhenShown("About BradeLio", readAbout)
                       main.MainAppHelpMenu.DropDownItems("HelpAboutMenuItem").PerformClick()
                       WhenShown("About BradeLio", readAbout)
                       main.MainAppToolBar.Items("HelpToolStripButton").PerformClick()
                   End Sub)

        Dim program As Assembly = GetType(AboutBox).Assembly
        Assert.That(shown.Count, [Is].EqualTo(4))
        Assert.That(shown(0), [Is].EqualTo($"BradeLio|{program.GetCustomAttribute(Of AssemblyDescriptionAttribute).Description}|1.0.0.0|Quarara|Copyright © Quarara|{program.ImageRuntimeVersion}"))
        Assert.That(shown(1).Split(";"c), Has.Member("Project Navigator 1.0.0.0").And.Member("Task Panel Viewer 1.0.0.0"))
        ' Comparing the concatenations checks that the tool bar showing matched the menu showing
        ' field for field and row for row.
        Assert.That(shown(2) & shown(3), [Is].EqualTo(shown(0) & shown(1)))
    End Sub

    <Test>
    Public Sub OptionsListsLoadedModulesAndCancelChangesNothing()
        Dim seen As New List(Of String)
        RunProgram(Sub(main)
                       WhenShown("Options", Sub(f)
                                                ' Each top-level category becomes "name>first
                                                ' child"; a top node with no children would throw at
                                                ' Nodes(0).
                                                seen.Add(String.Join("/", FindControl(Of TreeView)(f, "CategoryTreeView").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text & ">" & n.Nodes(0).Text)))
                                                seen.Add(Listed(f))
                                                ' The answer for the edit dialog is set up before
                                                ' Pick clicks Edit; OK renames the entry only in the
                                                ' open dialog's list.
                                                AnswerEdit(EditCaption, "Navigator X", "OkayButton")
                                                Pick(f, "Project Navigator", "EditButton")
                                                seen.Add(Listed(f))
                                                f.CancelButton.PerformClick()
                                            End Sub)
                       OptionsMenuItem(main).PerformClick()
                       WhenShown("Options", Sub(f)
                                                seen.Add(Listed(f))
                                                f.CancelButton.PerformClick()
                                            End Sub)
                       OptionsMenuItem(main).PerformClick()
                   End Sub)

        Assert.That(seen(0), [Is].EqualTo("Environment>PlugIns"))
        Assert.That(seen(1).Split(";"c), Has.Member("Project Navigator").And.Member("Task Panel Viewer"))
        ' seen(2) is the list right after the rename and seen(3) the list at the second opening:
        ' the first must be the original with the name replaced, the second the original
        ' unchanged.
        Assert.That(seen.Skip(2), [Is].EqualTo({seen(1).Replace("Project Navigator", "Navigator X"), seen(1)}))
        ' Nothing reached the catalogue, so its Modules table has no rows at all.
        Assert.That(ModuleRows, [Is].Empty)
    End Sub

    <Test>
    Public Sub EditOkIsSavedAndEditCancelKeepsTheEntry()
        Dim afterEdits As String = Nothing
        RunProgram(Sub(main)
                       WhenShown("Options", Sub(f)
                                                ' Two edits in one opening: the first, answered with
                                                ' OK, renames Project Navigator; the second reopens
                                                ' the renamed entry and cancels with Navigator Y
                                                ' typed.
                                                AnswerEdit(EditCaption, "Navigator X", "OkayButton")
                                                Pick(f, "Project Navigator", "EditButton")
                                                AnswerEdit(EditCaption, "Navigator Y", "CancelButton")
                                                Pick(f, "Navigator X", "EditButton")
                                                afterEdits = Listed(f)
                                                f.AcceptButton.PerformClick()
                                            End Sub)
                       OptionsMenuItem(main).PerformClick()
                   End Sub)

        Assert.That(afterEdits.Split(";"c), Has.Member("Navigator X").And.No.Member("Navigator Y").And.No.Member("Project Navigator"))
        Assert.That(ModuleRows, [Is].EqualTo({"QuararaProjectNavigatorUIWinForm=Navigator X"}))
    End Sub

    <Test>
    Public Sub AddedModuleFileAndRemovedEntryAreSavedOnOk()
        ' The relative name resolves inside the work folder made in SetUp, and an empty file is
        ' written there so the Open dialog has a real file to pick.
        Dim moduleFile As String = Path.GetFullPath("Extra.Module.dll")
        File.WriteAllText(moduleFile, "")
        Dim rowsAfterAdd As String() = Nothing
        RunProgram(Sub(main)
                       WhenShown("Options", Sub(f)
                                                ' Both answers are queued before Add is clicked:
                                                ' first the Open dialog, then the new-entry dialog,
                                                ' which names the entry Extra.
                                                WhenShown("Open", Sub(d)
                                                                      ' Picks the one ComboBox of exactly that type, not a
                                                                      ' subclass, with the editable DropDown style, and
                                                                      ' types the full path into it.
                                                                      d.Controls.OfType(Of ComboBox).Single(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = moduleFile
                                                                      ClickButton(d, "Open")
                                                                  End Sub)
                                                AnswerEdit("Creating Application Module - [NEW]", "Extra", "OkayButton")
                                                FindControl(Of Button)(f, "AddButton").PerformClick()
                                                f.AcceptButton.PerformClick()
                                            End Sub)
                       OptionsMenuItem(main).PerformClick()
                       ' Read between the two openings, so it holds what the first OK saved.
                       rowsAfterAdd = ModuleRows()
                       WhenShown("Options", Sub(f)
                                                WhenShown("Removing Module:", Sub(m) ClickButton(m, "Yes"))
                                                Pick(f, "Extra", "RemoveButton")
                                                f.AcceptButton.PerformClick()
                                            End Sub)
                       OptionsMenuItem(main).PerformClick()
                   End Sub)

        Assert.That(rowsAfterAdd, [Is].EqualTo({"Extra=Extra"}))
        Assert.That(ModuleRows, [Is].Empty)
    End Sub

End Class
