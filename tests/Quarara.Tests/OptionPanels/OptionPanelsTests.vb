Imports Mono.Data.Sqlite
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Controls.OptionsWindow
Imports Quarara.Core.UI
Imports Quarara.ProjectNavigator.UI.WinForms

''' <summary>
''' The CFI module's option panels in Tools > Options: app columns, validation rules and the
''' analysis project. Each test links a copy of the sample project, runs the program's Main, opens
''' the project in the navigator and works the options form; the project database is read after.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class OptionPanelsTests

    ''' <summary>
    ''' Path of the sample copy made before each test. Scalar reads it once the program has ended.
    ''' </summary>
    Private Database As String

    <SetUp>
    Public Sub LinkSampleProject()
        ' One link to the copy is written before each test. OptionPanelsFollowTheOpenProject
        ' rewrites the catalogue with two links.
        Database = SampleDatabase.Create()
        NewCatalogue({SampleProjectID.ToString.ToUpper, JetConnectionString(Database)})
    End Sub

    <TearDown>
    Public Sub DeleteDatabase()
        ' Releases pooled SQLite connections that may still hold the file, so that Delete can
        ' remove it.
        SqliteConnection.ClearAllPools()
        File.Delete(Database)
    End Sub

    Private Function Scalar(sql As String) As Object
        ' Runs one query against this test's database and returns its single value.
        Return SampleDatabase.Scalar(Database, sql)
    End Function

    ''' <summary>
    ''' Opens Tools > Options, shows the page at path and runs answer on the form. A failure in
    ''' answer closes the form and is thrown once it has closed (thrown from the timer of the
    ''' form's message loop, it would leave Mono's loops unable to end).
    ''' </summary>
    Private Shared Sub WithOptions(main As IMainForm, path As String, answer As Action(Of Form))
        ' The exception is carried out of the handler in this variable, because the handler runs
        ' inside the form's message loop.
        Dim failure As Exception = Nothing
        WhenShown("Options", Sub(f)
                                 Try
                                     Dim categories = FindControl(Of TreeView)(f, "CategoryTreeView")
                                     ' Single requires path to equal exactly one node's FullPath,
                                     ' which joins node texts with the tree's PathSeparator.
                                     categories.SelectedNode = AllNodes(categories.Nodes).Single(Function(n) n.FullPath = path)
                                     answer(f)
                                 Catch ex As Exception
                                     failure = ex
                                     ' Closing the form ends its display, so the PerformClick
                                     ' below returns and can throw the stored failure.
                                     f.Close()
                                 End Try
                             End Sub)
        ' Returns after the form has closed, either by the answer's OK or Cancel or by the Catch.
        main.MainAppToolsMenu.DropDownItems("ToolsOptionsMenuItem").PerformClick()
        ' The failure is wrapped as an AssertionException, so NUnit reports a failed assertion
        ' with the original as the inner exception.
        If failure IsNot Nothing Then Throw New AssertionException("Options: " & failure.Message, failure)
    End Sub

    Private Shared Function Node(tree As TreeView, text As String) As TreeNode
        ' Matches by prefix anywhere in the tree, and the first match wins. "<T01>" does not match
        ' "<T01a>…" because of the closing bracket, so the two rules stay distinct.
        Return AllNodes(tree.Nodes).First(Function(n) n.Text.StartsWith(text))
    End Function

    <Test>
    Public Sub AppColumnsOkIsSavedAndShownAgainCancelLeavesThem()
        ' Each flag starts at the opposite of its expected value, so a form that never ran its
        ' reading line fails the assertions.
        Dim shownAfterOk As Boolean = True
        Dim shownAfterCancel As Boolean = False
        RunProgram(Sub(main)
                       OpenProject(main, SampleProjectID)
                       WithOptions(main, "CFI > AppColumns > Columns", Sub(f)
                                                                       ' Unchecking Compartment and pressing OK should
                                                                       ' store Active false.
                                                                       Node(FindControl(Of TreeView)(f, "AppColumnsTreeView"), "Compartment:").Checked = False
                                                                       f.AcceptButton.PerformClick()
                                                                   End Sub)
                       WithOptions(main, "CFI > AppColumns > Columns", Sub(f)
                                                                       shownAfterOk = Node(FindControl(Of TreeView)(f, "AppColumnsTreeView"), "Compartment:").Checked
                                                                       ' Aspect is unchecked but the form is cancelled, so
                                                                       ' the next form should still show it checked.
                                                                       Node(FindControl(Of TreeView)(f, "AppColumnsTreeView"), "Aspect:").Checked = False
                                                                       f.CancelButton.PerformClick()
                                                                   End Sub)
                       WithOptions(main, "CFI > AppColumns > Columns", Sub(f)
                                                                       shownAfterCancel = Node(FindControl(Of TreeView)(f, "AppColumnsTreeView"), "Aspect:").Checked
                                                                       f.CancelButton.PerformClick()
                                                                   End Sub)
                   End Sub)

        Assert.That(shownAfterOk, [Is].False)
        Assert.That(shownAfterCancel, [Is].True)
        ' The database itself is read after the program ends, so the asserts cover what was saved
        ' and not only what was shown.
        Assert.That(Scalar("SELECT Active FROM AppColumns WHERE ColumnName = 'Compartment'"), [Is].False)
        Assert.That(Scalar("SELECT Active FROM AppColumns WHERE ColumnName = 'Aspect'"), [Is].True)
    End Sub

    ''' <summary>
    ''' Rules show under the category of their column's table; a rule and a condition are edited, a
    ''' rule added, one removed and a disabled one enabled, then OK. Edit without a selection gives
    ''' the code's message; a removal that is cancelled leaves the rule.
    ''' </summary>
    <Test>
    Public Sub ValidationRulesEditedAddedRemovedAndEnabledAreSavedOnOk()
        ' Becomes one entry per category, as the category text, a colon and its rules' texts cut
        ' at the first '>'. For example, "<P01> …" under Plot gives "Plot:<P01".
        Dim categories As String = Nothing
        Dim messages As New List(Of String)
        Dim afterCancel As String = Nothing
        ' Registers a handler for a message box that records its title and clicks the given
        ' button. The recorded order is checked at the end.
        Dim answerMessage = Sub(title As String, button As String) WhenShown(title, Sub(m)
                                                                                     messages.Add(title)
                                                                                     ClickButton(m, button)
                                                                                 End Sub)
        RunProgram(Sub(main)
                       OpenProject(main, SampleProjectID)
                       WithOptions(main, "CFI > Validation > Rules",
                                   Sub(f)
                                       Dim singles = FindControl(Of TreeView)(f, "SingleRulesTreeView")
                                       Dim complex = FindControl(Of TreeView)(f, "ComplexRuleTreeView")
                                       Dim tabs = FindControl(Of TabControl)(f, "TreeTabControl")
                                       ' Nodes(0) is the single tree's top node, and the
                                       ' categories sit beneath it.
                                       categories = String.Join(";", singles.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text & ":" & String.Join(",", n.Nodes.Cast(Of TreeNode).Select(Function(r) r.Text.Split(">"c)(0)))))

                                       answerMessage("No Validation Selected:", "OK")
                                       ' Edit is clicked with nothing selected on the single rules
                                       ' tree, which should bring up the "No Validation Selected:"
                                       ' message.
                                       FindControl(Of Button)(f, "EditValidationButton").PerformClick()

                                       ' Tab 1 holds the complex rules tree.
                                       tabs.SelectedIndex = 1
                                       complex.SelectedNode = Node(complex, "<T01>")
                                       WhenShown("Edit Validation", Sub(e)
                                                                        FindControl(Of TextBox)(e, "DescriptionTextBox").Text = "History code listed"
                                                                        FindControl(Of Button)(e, "OkayButton").PerformClick()
                                                                    End Sub)
                                       FindControl(Of Button)(f, "EditValidationButton").PerformClick()
                                       complex.SelectedNode = Node(complex, "<T01a>")
                                       WhenShown("Edit Validation", Sub(e)
                                                                        FindControl(Of TextBox)(e, "CheckValueTextBox").Text = "2"
                                                                        FindControl(Of Button)(e, "OkayButton").PerformClick()
                                                                    End Sub)
                                       ' Each edit form's handler is registered before its Edit
                                       ' click, because the form opens during the click.
                                       FindControl(Of Button)(f, "EditValidationButton").PerformClick()

                                       tabs.SelectedIndex = 0
                                       singles.SelectedNode = Node(singles, "<R01>")
                                       ' Confirms the removal of R01 with OK.
                                       answerMessage("Removing Validation:", "OK")
                                       FindControl(Of Button)(f, "RemoveValidationButton").PerformClick()

                                       ' Answering No to "Existing Validation?" opens the form for
                                       ' a new rule.
                                       answerMessage("Existing Validation?", "No")
                                       WhenShown("Enable Validation", Sub(e)
                                                                          FindControl(Of ComboBox)(e, "CategoryComboBox").SelectedItem = SubjectType.Regen
                                                                          Dim fields = FindControl(Of ComboBox)(e, "FieldNameComboBox")
                                                                          fields.SelectedItem = fields.Items.Cast(Of IAppColumn).Single(Function(c) c.ColumnName = "CropCount")
                                                                          FindControl(Of ComboBox)(e, "CheckTypeComboBox").SelectedItem = ValidationType.IntegerMinimum
                                                                          FindControl(Of TextBox)(e, "CheckValueTextBox").Text = "1"
                                                                          ' TextBox1 is given the rule number R02. WriteValue
                                                                          ' pushes it through the binding now, since the box
                                                                          ' never loses focus.
                                                                          FindControl(Of TextBox)(e, "TextBox1").Text = "R02"
                                                                          FindControl(Of TextBox)(e, "TextBox1").DataBindings("Text").WriteValue()
                                                                          FindControl(Of Button)(e, "OkayButton").PerformClick()
                                                                      End Sub)
                                       FindControl(Of Button)(f, "AddValidationButton").PerformClick()

                                       ' Answering Yes instead opens the list of existing rules to
                                       ' enable.
                                       answerMessage("Existing Validation?", "Yes")
                                       WhenShown("Enable Validation", Sub(e)
                                                                          ' SubItems(1) holds the field name. The disabled
                                                                          ' rule on Aspect is the one the assertions find
                                                                          ' enabled as P02.
                                                                          FindControl(Of ListView)(e, "ValidationsListView").Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(1).Text = "Aspect").Selected = True
                                                                          FindControl(Of Button)(e, "EnableButton").PerformClick()
                                                                      End Sub)
                                       FindControl(Of Button)(f, "AddValidationButton").PerformClick()
                                       ' OK saves every change made in this form at once.
                                       f.AcceptButton.PerformClick()
                                   End Sub)
                       WithOptions(main, "CFI > Validation > Rules",
                                   Sub(f)
                                       Dim singles = FindControl(Of TreeView)(f, "SingleRulesTreeView")
                                       ' P01 is removed and the form is then cancelled, so the
                                       ' rule must survive both in the tree and in the database.
                                       singles.SelectedNode = Node(singles, "<P01>")
                                       answerMessage("Removing Validation:", "OK")
                                       FindControl(Of Button)(f, "RemoveValidationButton").PerformClick()
                                       f.CancelButton.PerformClick()
                                   End Sub)
                       WithOptions(main, "CFI > Validation > Rules",
                                   Sub(f)
                                       ' Collects every rule node, meaning text starting with '<',
                                       ' cut at '>' and sorted. The expected result is
                                       ' "<P01,<P02,<R02,<T01a": R01 is gone, R02 is added, P02 is
                                       ' shown and P01 is kept.
                                       afterCancel = String.Join(",", AllNodes(FindControl(Of TreeView)(f, "SingleRulesTreeView").Nodes).Where(Function(n) n.Text.StartsWith("<")).Select(Function(n) n.Text.Split(">"c)(0)).OrderBy(Function(t) t))
                                       f.CancelButton.PerformClick()
                                   End Sub)
                   End Sub)

        Assert.That(categories, [Is].EqualTo("Plot:<P01;Tree:<T01a;Regen:<R01"))
        ' Five messages in order: the empty edit, the R01 removal, both add questions and the
        ' cancelled P01 removal.
        Assert.That(messages, [Is].EqualTo({"No Validation Selected:", "Removing Validation:", "Existing Validation?", "Existing Validation?", "Removing Validation:"}))
        Assert.That(Scalar("SELECT ValidationDescription FROM ValidationRules WHERE ValidationNumber = 'T01'"), [Is].EqualTo("History code listed"))
        Assert.That(Scalar("SELECT CheckValue FROM ValidationRules WHERE ValidationNumber = 'T01a'"), [Is].EqualTo("2"))
        Assert.That(Scalar("SELECT COUNT(*) FROM ValidationRules WHERE ValidationNumber = 'R01'"), [Is].EqualTo(0))
        Assert.That(Scalar("SELECT r.TypeID || ' ' || r.CheckValue || ' ' || c.ColumnName FROM ValidationRules r JOIN AppColumns c ON r.ColumnID = c.ID WHERE r.ValidationNumber = 'R02'"), [Is].EqualTo("5 1 CropCount"))
        Assert.That(Scalar("SELECT RuleEnabled FROM ValidationRules WHERE ValidationNumber = 'P02'"), [Is].True)
        Assert.That(afterCancel, [Is].EqualTo("<P01,<P02,<R02,<T01a"))
        Assert.That(Scalar("SELECT COUNT(*) FROM ValidationRules WHERE ValidationNumber = 'P01'"), [Is].EqualTo(1))
    End Sub

    ''' <summary>
    ''' The settings are changed (a size that is no number is not taken), a generator added and one
    ''' removed, then OK; a change then cancelled is not shown again.
    ''' </summary>
    <Test>
    Public Sub AnalysisProjectOkIsSavedCancelIsNotShownAgain()
        ' An empty file is created so that the Open dialog is given a file that exists. It is
        ' deleted after the program ends.
        Dim generator As String = Path.Combine(Path.GetTempPath(), "RUNFVS.EXE")
        File.WriteAllText(generator, "")
        Dim shownAfterCancel As String = Nothing
        ' Sets a box and pushes the value through its binding at once, so it reaches the bound
        ' object without the box losing focus.
        Dim setText = Sub(f As Form, name As String, text As String)
                          Dim box = FindControl(Of TextBox)(f, name)
                          box.Text = text
                          box.DataBindings("Text").WriteValue()
                      End Sub
        RunProgram(Sub(main)
                       OpenProject(main, SampleProjectID)
                       WithOptions(main, "CFI > Analysis > Project",
                                   Sub(f)
                                       setText(f, "CFIDataPathTextBox", "/data/cfi/")
                                       setText(f, "ProjectPathTextBox", "/data/analysis/")
                                       setText(f, "TUNFileNameTextBox", "CR2.TUN")
                                       ' "abc" is not taken, so the saved size remains the 1200
                                       ' asserted below.
                                       setText(f, "TUNSizeTextBox", "abc")
                                       setText(f, "REFFileTextBox", "CR2.REF")
                                       WhenShown("Open", Sub(d)
                                                             ' Picks the dialog's file name box: among its direct
                                                             ' child controls, the one whose type is exactly
                                                             ' ComboBox and whose style is DropDown. Single
                                                             ' requires exactly one.
                                                             d.Controls.OfType(Of ComboBox).Single(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = generator
                                                             ClickButton(d, "Open")
                                                         End Sub)
                                       FindControl(Of Button)(f, "GeneratorAddButton").PerformClick()
                                       ' Index 0 is not the generator just added, because
                                       ' afterwards the saved list holds only RUNFVS.EXE. That
                                       ' file is stored by name alone, not by the temp path given.
                                       FindControl(Of ListBox)(f, "GeneratorListBox").SelectedIndex = 0
                                       FindControl(Of Button)(f, "GeneratorRemoveButton").PerformClick()
                                       f.AcceptButton.PerformClick()
                                   End Sub)
                       WithOptions(main, "CFI > Analysis > Project",
                                   Sub(f)
                                       ' The file name is changed and then cancelled, so the next
                                       ' form should still show CR2.TUN.
                                       setText(f, "TUNFileNameTextBox", "XX.TUN")
                                       f.CancelButton.PerformClick()
                                   End Sub)
                       WithOptions(main, "CFI > Analysis > Project",
                                   Sub(f)
                                       shownAfterCancel = FindControl(Of TextBox)(f, "TUNFileNameTextBox").Text
                                       f.CancelButton.PerformClick()
                                   End Sub)
                   End Sub)
        File.Delete(generator)

        Assert.That(Scalar("SELECT CFIDataPathName || '|' || ProjectPathName || '|' || TUNFileName || '|' || TUNSize || '|' || REFFileName FROM AnalysisProjects"),
                    [Is].EqualTo("/data/cfi/|/data/analysis/|CR2.TUN|1200|CR2.REF"))
        Assert.That(Scalar("SELECT group_concat(FileName) FROM AnalysisProjectGenerators"), [Is].EqualTo("RUNFVS.EXE"))
        Assert.That(shownAfterCancel, [Is].EqualTo("CR2.TUN"))
    End Sub

    ''' <summary>
    ''' The options form holds the panels of the project shown last; they leave when its link is
    ''' removed.
    ''' </summary>
    <Test>
    Public Sub OptionPanelsFollowTheOpenProject()
        ' A second copy of the sample whose project ID is rewritten, so it can be linked as a
        ' project distinct from the first.
        Dim second As String = SampleDatabase.Create()
        Dim secondID As New Guid("6B8D0F2A-4C6E-4A8B-9D1F-3A5C7E9B1D3F")
        Using cn As New SqliteConnection("Data Source=" & second)
            cn.Open()
            Using cm = cn.CreateCommand()
                ' Only the Projects, ProjectMeasurementPeriods and Plots tables get the new ID.
                cm.CommandText = "UPDATE Projects SET ProjectID = @id; UPDATE ProjectMeasurementPeriods SET ProjectID = @id; UPDATE Plots SET ProjectID = @id;"
                ' The ID is stored as an upper-case string, the same form the catalogue links use.
                cm.Parameters.AddWithValue("@id", secondID.ToString.ToUpper)
                cm.ExecuteNonQuery()
            End Using
        End Using
        ' Replaces the catalogue written in SetUp with links to both projects.
        NewCatalogue({SampleProjectID.ToString.ToUpper, JetConnectionString(Database)}, {secondID.ToString.ToUpper, JetConnectionString(second)})
        Dim counts As New List(Of Integer)
        Dim samePanels As Boolean = True
        RunProgram(Sub(main)
                       ' Panels is the options form's live collection and is counted after each
                       ' step, while firstPanels is an array snapshot taken after the first
                       ' project opens.
                       Dim panels = main.AppController.GetByName(Of IOptionsForm)("MainOptionsDialog").Panels
                       OpenProject(main, SampleProjectID)
                       Dim firstPanels = panels.ToArray
                       counts.Add(panels.Count)
                       OpenProject(main, secondID)
                       counts.Add(panels.Count)
                       ' At most one panel may be shared between the two projects' sets. That fits
                       ' the single panel left once the second link is removed.
                       samePanels = panels.Intersect(firstPanels).Count > 1
                       Dim navigator = DirectCast(main.MainNavigationWorkspace, Control).Controls.OfType(Of ProjectNavigatorView).Single
                       Dim projects = FindControl(Of TreeView)(navigator, "ProjectNavigatorTreeView")
                       ' Selects the second project's node by matching the ID in its Tag item
                       ' against the upper-case string.
                       projects.SelectedNode = AllNodes(projects.Nodes).Single(Function(n) TypeOf n.Tag Is ProjectNavigatorItem AndAlso CType(n.Tag, ProjectNavigatorItem).ID = secondID.ToString.ToUpper)
                       WhenShown("Remove Project Link", Sub(m) ClickButton(m, "OK"))
                       FindControl(Of ToolStrip)(navigator, "ProjectNavigatorToolStrip").Items("RemoveProjectToolStripButton").PerformClick()
                       counts.Add(panels.Count)
                   End Sub)
        ' The second database is deleted only after RunProgram has returned.
        File.Delete(second)

        ' Four panels after each project opens, and one after the second project's link is
        ' removed.
        Assert.That(counts, [Is].EqualTo({4, 4, 1}))
        Assert.That(samePanels, [Is].False)
    End Sub

End Class
