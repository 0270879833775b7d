Imports System.Reflection
Imports Mono.Data.Sqlite
Imports Quarara.BradeLio
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Valsavik.UI

''' <summary>
''' The Inventory tab of the CFI module as the program opens it: the program starts (ProgramStart),
''' the project is selected in the navigator, and the plot list, the plot editor (a modal form) and
''' the tree and regeneration editors inside it are worked through their controls.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class InventoryTests

    ''' <summary>
    ''' ID of one stored regeneration item of plot 1. Rows in the regeneration list carry their
    ''' item's ID in Tag, which lets the tests find that row, and the same ID keys its database
    ''' records.
    ''' </summary>
    Private Shared ReadOnly FirstRegen As New Guid("DAD1F4EE-B85E-5A4C-A317-480651260AF8")

    ''' <summary>
    ''' Set by OpenInventory for each test, then closed and cleared in TearDown.
    ''' </summary>
    Private Context As QuararaApplicationContext
    ''' <summary>
    ''' Path of the per-test database file; TearDown also deletes the SQLite "-wal" and "-shm" files
    ''' that sit beside it.
    ''' </summary>
    Private Database As String

    <TearDown>
    Public Sub CloseTheProgram()
        CloseProgram(Context)
        Context = Nothing
        ' Pooled connections would keep the files open, and File.Delete cannot remove a file that
        ' is still open.
        SqliteConnection.ClearAllPools()
        For Each name In {Database, Database & "-wal", Database & "-shm"}
            File.Delete(name)
        Next
    End Sub

    ''' <summary>
    ''' Starts the program with a sample database (changed by the given SQL) linked in the catalogue
    ''' and selects its project in the navigator, as a left click on the project's node does.
    ''' </summary>
    Private Function OpenInventory(Optional change As String = Nothing) As CFIInventoryView
        ' The database has to exist before Query runs the optional change, because Query reads
        ' this path.
        Database = SampleDatabase.Create()
        If change IsNot Nothing Then Query(change)
        ' The catalogue pairs the upper-case project ID with the connection string of this test's
        ' file.
        NewCatalogue({SampleProjectID.ToString.ToUpper, JetConnectionString(Database)})
        Context = StartProgram(0)
        ' As Run does; the plot list's selection exists only once the list is shown.
        DirectCast(Context.MainForm, Form).Show()
        OpenProject(Context.MainForm, SampleProjectID)
        ' Single throws unless the main form holds exactly one inventory view.
        Return AllControls(DirectCast(Context.MainForm, Form)).OfType(Of CFIInventoryView).Single()
    End Function

    ''' <summary>
    ''' Double-clicks the plot in the list; edit works the plot editor while its modal form shows,
    ''' then the form is closed if edit left it open.
    ''' </summary>
    Private Sub EditPlot(view As CFIInventoryView, plotNumber As Integer, edit As Action(Of Form))
        ' The edit callback runs while the modal form is shown, inside the double-click call. Its
        ' exception is kept here and thrown again, wrapped, once that call returns.
        Dim failure As Exception = Nothing
        Dim list = view.InventoryPlotList
        ' Clearing first leaves the wanted plot as the only selected row for the double-click.
        list.SelectedItems.Clear()
        ' First throws when no row shows that plot number.
        list.Items.Cast(Of ListViewItem).First(Function(i) i.Text = plotNumber.ToString).Selected = True
        ' The handler is registered before the double-click because the editor opens modally and
        ' the call does not return until the form is closed.
        WhenShown("CFI Plot " & plotNumber, Sub(form)
                                                 Try
                                                     edit(form)
                                                 Catch ex As Exception
                                                     failure = ex
                                                 End Try
                                                 ' Closing the form ends the modal loop so the
                                                 ' double-click call can return; if edit already
                                                 ' closed the form, for example through OK, nothing
                                                 ' more is needed.
                                                 If form.Visible Then form.Close()
                                             End Sub)
        ' OnDoubleClick is protected, so reflection calls it to raise the list's DoubleClick event
        ' as a user's double-click would.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
        If failure IsNot Nothing Then Throw New Exception("Plot editor: " & failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Types a value into a box and leaves it, which is when the editors take the value.
    ''' </summary>
    Private Shared Sub Enter(owner As Control, name As String, value As String)
        Dim box = FindControl(Of Control)(owner, name)
        ' The box must hold focus so that moving on makes it lose focus, which is when the editor
        ' reads the value. SelectNextControl moves forward through tab stops, searching nested
        ' controls and wrapping.
        box.Focus()
        box.Text = value
        box.Parent.SelectNextControl(box, True, True, True, True)
    End Sub

    Private Shared Sub Click(owner As Control, name As String)
        ' PerformClick raises Click only for a button that can be selected, so the button has to
        ' be visible and enabled.
        FindControl(Of Button)(owner, name).PerformClick()
    End Sub

    Private Shared Sub ShowTab(form As Form, page As String)
        ' Controls on a hidden tab page cannot take focus or be clicked, so the page is selected
        ' before its boxes and buttons are used.
        FindControl(Of TabControl)(form, "PlotDataTabControl").SelectedTab = FindControl(Of TabPage)(form, page)
    End Sub

    Private Shared Function Editor(Of T As Control)(form As Form) As T
        ' Exactly one editor of the given type must be on the form, or Single throws.
        Return AllControls(form).OfType(Of T).Single()
    End Function

    Private Shared Function Rows(list As ListView) As String()
        ' Each row is reduced to its first column's text.
        Return list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    Private Function Query(sql As String) As String
        ' Convert.ToString turns a Nothing or DBNull result into an empty string.
        Return Convert.ToString(SampleDatabase.Scalar(Database, sql))
    End Function

    <Test>
    Public Sub TheInventoryTabListsThePlotsAndShowsTheDatabase()
        Dim view = OpenInventory()

        ' Rows are the plot numbers in order; the second column of plot 1 shows its plot type's
        ' description.
        Assert.That(Rows(view.InventoryPlotList), [Is].EqualTo({"1", "2", "3"}))
        Assert.That(view.InventoryPlotList.Items(0).SubItems(1).Text, [Is].EqualTo("Permanent CFI plot"))
        ' The status strip shows the plot count followed by the database path.
        Assert.That(FindControl(Of StatusStrip)(view, "InventoryStatusStrip").Items.Cast(Of ToolStripItem).Select(Function(i) i.Text), [Is].EqualTo({"Plots: 3", Database}))
    End Sub

    <Test>
    Public Sub AProjectWithoutPlotsOpensWithAnEmptyList()
        ' Every plot, tree and regeneration table is emptied, so the project opens with no plots
        ' and the status strip reads "Plots: 0".
        Dim view = OpenInventory("DELETE FROM Plots; DELETE FROM PlotMeasurements; DELETE FROM PlotCustomMeasurements; DELETE FROM Trees; DELETE FROM TreeMeasurements; " &
                                 "DELETE FROM TreeCustomMeasurements; DELETE FROM TreeCalculations; DELETE FROM RegenMeasurements; DELETE FROM RegenCustomMeasurements; DELETE FROM RegenCalculations;")

        Assert.That(Rows(view.InventoryPlotList), [Is].Empty)
        Assert.That(FindControl(Of StatusStrip)(view, "InventoryStatusStrip").Items.Cast(Of ToolStripItem).Select(Function(i) i.Text), [Is].EqualTo({"Plots: 0", Database}))
    End Sub

    <Test>
    Public Sub APlotOpensInItsEditorAndAChangedFieldIsSavedAndShownWhenItOpensAgain()
        Dim view = OpenInventory()
        ' Values are gathered inside the editor and asserted only after EditPlot returns.
        Dim counts As Integer() = Nothing
        Dim shown As String() = Nothing
        Dim okBeforeChange, okAfterChange As Boolean
        Dim broken As String = Nothing
        EditPlot(view, 1, Sub(form)
                              Dim plot = Editor(Of PlotEditView)(form)
                              ' Plot 1 offers three plot types and has three trees and three
                              ' regeneration items.
                              counts = {FindControl(Of ComboBox)(plot, "PlotTypeComboBox").Items.Count, FindControl(Of ListView)(plot, "TreeListView").Items.Count, FindControl(Of ListView)(plot, "RegenListView").Items.Count}
                              shown = {FindControl(Of Label)(plot, "PlotTypeValueLabel").Text, FindControl(Of Control)(plot, "2014CrewMaskedTextBox").Text}
                              ' OK starts disabled and becomes enabled once a field changes.
                              okBeforeChange = FindControl(Of Button)(plot, "OKButton").Enabled
                              Enter(plot, "ElevationTextBox", "1250")
                              okAfterChange = FindControl(Of Button)(plot, "OKButton").Enabled
                              ShowTab(form, "PlotMeasurementsTabPage")
                              ' Status 9 breaks the 1 to 4 range check, but the value is still
                              ' kept: OK saves it, and the plot shows "9" when it is opened again.
                              Enter(plot, "2014PlotStatusMaskedTextBox", "9")
                              ' The broken check is read from the business object the editor is
                              ' working on.
                              broken = CType(plot.MeasurementRecord, IPlot).BrokenErrorChecks.GetFirstBrokenCheck("PlotStatus").Description
                              Click(plot, "OKButton")
                          End Sub)
        Dim reopened As String() = Nothing
        ' The callback leaves the second editor open, so EditPlot closes it.
        EditPlot(view, 1, Sub(form) reopened = {FindControl(Of Control)(form, "ElevationTextBox").Text, FindControl(Of Control)(form, "2014PlotStatusMaskedTextBox").Text})

        Assert.That(counts, [Is].EqualTo({3, 3, 3}))
        Assert.That(shown, [Is].EqualTo({"Fixed Plot", "CD"}))
        Assert.That({okBeforeChange, okAfterChange}, [Is].EqualTo({False, True}))
        Assert.That(broken, Does.StartWith("2014 <P01>PlotStatus value 9 outside range 1 to 4."))
        ' The elevation is read straight from the database file, so it shows the save really
        ' reached the file.
        Assert.That(Query("SELECT Elevation FROM Plots WHERE PlotNumber = 1"), [Is].EqualTo("1250"))
        Assert.That(reopened, [Is].EqualTo({"1250", "9"}))
    End Sub

    <Test>
    Public Sub APlotSaveKeepsTheColumnsThatHeldNoValueNull()
        Dim view = OpenInventory()
        EditPlot(view, 2, Sub(form)
                              Enter(form, "ElevationTextBox", "990")
                              ShowTab(form, "PlotMeasurementsTabPage")
                              Enter(form, "2014CrewMaskedTextBox", "EF")
                              ' Apply saves without closing the editor; EditPlot closes it
                              ' afterwards.
                              Click(form, "ApplyButton")
                          End Sub)

        Assert.That(Query("SELECT Elevation FROM Plots WHERE PlotNumber = 2"), [Is].EqualTo("990"))
        ' quote() shows NULL for a null column. Columns the edit did not touch must stay NULL, not
        ' become empty or "-1": period one keeps a null remark and its stored site index of 105.
        Assert.That(Query("SELECT quote(PlotRemarks) || ' ' || quote(CalcSiteIndex) FROM PlotMeasurements WHERE PlotMeasKey = 'P000002-01'"), [Is].EqualTo("NULL 105"))
        ' Period two gets the entered crew, and its site index, which held no value, stays NULL.
        Assert.That(Query("SELECT Crew || ' ' || quote(CalcSiteIndex) FROM PlotMeasurements WHERE PlotMeasKey = 'P000002-02'"), [Is].EqualTo("EF NULL"))
    End Sub

    <Test>
    Public Sub TheTreeEditorAddsATreeRefusingATakenNumberAndSavesAnEditedMeasurement()
        Dim view = OpenInventory()
        Dim refusal As String = Nothing
        Dim okWhenTaken As Boolean = True
        Dim trees As String() = Nothing
        EditPlot(view, 1, Sub(form)
                              ShowTab(form, "PlotTreesTabPage")
                              Click(form, "TreeAddButton")
                              Dim tree = Editor(Of TreeEditView)(form)
                              Enter(tree, "TreeNumberTextBox", "2")
                              ' TreeNumberErrorProvider is not public, so it is read through
                              ' reflection; GetError returns the message set on the number box.
                              Dim numberErrors = CType(tree.GetType().GetProperty("TreeNumberErrorProvider", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tree), ErrorProvider)
                              refusal = numberErrors.GetError(FindControl(Of Control)(tree, "TreeNumberTextBox"))
                              okWhenTaken = FindControl(Of Button)(tree, "OKButton").Enabled
                              ' Entering the free number 4 clears the refusal, so OK can save the
                              ' tree.
                              Enter(tree, "TreeNumberTextBox", "4")
                              Enter(tree, "SpeciesCodeTextBox", "202")
                              Enter(tree, "2014IDBHMaskedTextBox", "55")
                              Click(tree, "OKButton")

                              Dim list = FindControl(Of ListView)(form, "TreeListView")
                              ' Rows are read after OK, so the new tree shows as the fourth row,
                              ' "Tree 004".
                              trees = Rows(list)
                              ' The first row is tree 1, whose period-two height is then edited.
                              list.Items(0).Selected = True
                              Click(form, "TreeEditButton")
                              tree = Editor(Of TreeEditView)(form)
                              Enter(tree, "2014TotalHeightMaskedTextBox", "113")
                              Click(tree, "OKButton")
                          End Sub)

        Assert.That(refusal, [Is].EqualTo("TreeNumber 2 already exists in plot P000001"))
        Assert.That(okWhenTaken, [Is].False)
        Assert.That(trees.Length, [Is].EqualTo(4))
        Assert.That(trees(3), Does.StartWith("Tree 004"))
        ' The species code sits in Trees and IDBH in the period-two row of TreeMeasurements; the
        ' join on TreeID checks both for the new tree.
        Assert.That(Query("SELECT SpeciesCode || ' ' || IDBH FROM Trees JOIN TreeMeasurements USING (TreeID) WHERE TreeMeasKey = 'P000001-0004-02'"), [Is].EqualTo("202 55"))
        Assert.That(Query("SELECT TotalHeight FROM TreeMeasurements WHERE TreeMeasKey = 'P000001-0001-02'"), [Is].EqualTo("113"))
    End Sub

    <Test>
    Public Sub TheRegenerationEditorAddsAnItemAndSavesAnEditedOne()
        Dim view = OpenInventory()
        Dim items As String() = Nothing
        EditPlot(view, 1, Sub(form)
                              ShowTab(form, "PlotRegenTabPage")
                              Click(form, "RegenAddButton")
                              Dim regen = Editor(Of RegenItemEditView)(form)
                              Enter(regen, "MinorPlotMaskedTextBox", "2")
                              Enter(regen, "SpeciesCodeMaskedTextBox", "351")
                              Enter(regen, "IDBHMaskedTextBox", "7")
                              Enter(regen, "StemCountMaskedTextBox", "3")
                              Enter(regen, "CropCountMaskedTextBox", "1")
                              Click(regen, "OKButton")

                              Dim list = FindControl(Of ListView)(form, "RegenListView")
                              items = Rows(list)
                              ' The row is found by its Tag ID, not by its position in the list.
                              list.Items.Cast(Of ListViewItem).Single(Function(i) i.Tag.Equals(FirstRegen)).Selected = True
                              Click(form, "RegenEditButton")
                              regen = Editor(Of RegenItemEditView)(form)
                              Enter(regen, "StemCountMaskedTextBox", "14")
                              Click(regen, "OKButton")
                          End Sub)

        Assert.That(items.Length, [Is].EqualTo(4))
        ' StemCount is stored in RegenMeasurements and CropCount in RegenCustomMeasurements; both
        ' rows share a MeasurementID. The key comes from period 2, minor plot 2, species 351 and
        ' IDBH 7.
        Assert.That(Query("SELECT StemCount || ' ' || CropCount FROM RegenMeasurements JOIN RegenCustomMeasurements USING (MeasurementID) WHERE RegenMeasurements.RegenMeasKey = 'P000001-02-2-351-7'"), [Is].EqualTo("3 1"))
        ' The edited item keeps its key and gets the new count; the query matches its ID in upper
        ' case.
        Assert.That(Query("SELECT StemCount || ' ' || RegenMeasKey FROM RegenMeasurements WHERE MeasurementID = '" & FirstRegen.ToString.ToUpper & "'"), [Is].EqualTo("14 P000001-01-1-263-5"))
    End Sub

    <Test>
    Public Sub TheRegenerationEditorShowsTheSaveErrorForASpeciesCodeThatIsNoNumberAndStoresNothing()
        Dim view = OpenInventory()
        Dim shown As New List(Of String)
        EditPlot(view, 1, Sub(form)
                              ShowTab(form, "PlotRegenTabPage")
                              Click(form, "RegenAddButton")
                              Dim regen = Editor(Of RegenItemEditView)(form)
                              Enter(regen, "SpeciesCodeMaskedTextBox", "DF")
                              Enter(regen, "IDBHMaskedTextBox", "7")
                              Enter(regen, "StemCountMaskedTextBox", "5")
                              ' Both message boxes show modally during the OK click, so their
                              ' handlers are registered before it. Only the error box's caption is
                              ' recorded, and answering No to the save question lets the editor
                              ' close without storing the item.
                              WhenShown("Regen Record Save Error", Sub(box)
                                                                       shown.Add(box.Text)
                                                                       ClickButton(box, "OK")
                                                                   End Sub)
                              WhenShown("Save Regen Item Changes", Sub(box) ClickButton(box, "No"))
                              Click(regen, "OKButton")
                          End Sub)

        Assert.That(shown, [Is].EqualTo({"Regen Record Save Error"}))
        ' No row may hold the non-numeric species code.
        Assert.That(Query("SELECT COUNT(*) FROM RegenMeasurements WHERE SpeciesCode = 'DF'"), [Is].EqualTo("0"))
    End Sub

    <Test>
    Public Sub ClosingAChangedPlotAsksToSaveAndYesSavesIt()
        Dim view = OpenInventory()
        Dim asked As New List(Of String)
        EditPlot(view, 2, Sub(form)
                              ' Changing Aspect marks the plot as changed, so Cancel asks whether
                              ' to save, and Yes saves the value.
                              Enter(form, "AspectTextBox", "95")
                              WhenShown("Save Plot #2 Changes", Sub(box)
                                                                    asked.Add(box.Text)
                                                                    ClickButton(box, "Yes")
                                                                End Sub)
                              Click(form, "CancelEntryButton")
                          End Sub)

        Assert.That(asked, [Is].EqualTo({"Save Plot #2 Changes"}))
        Assert.That(Query("SELECT Aspect FROM Plots WHERE PlotNumber = 2"), [Is].EqualTo("95"))
    End Sub

    <Test>
    Public Sub AStoredTreeIsRenumberedOnlyAfterTheWarningIsAnsweredYes()
        Dim view = OpenInventory()
        Dim lockedAtFirst As Boolean = True
        EditPlot(view, 1, Sub(form)
                              ShowTab(form, "PlotTreesTabPage")
                              Dim list = FindControl(Of ListView)(form, "TreeListView")
                              ' The third row is the stored tree that ends up as number 7 with
                              ' species 242.
                              list.Items(2).Selected = True
                              Click(form, "TreeEditButton")
                              Dim tree = Editor(Of TreeEditView)(form)
                              ' The number box of a stored tree starts disabled; checking the edit
                              ' box shows a warning, which is answered Yes, and that unlocks the
                              ' box.
                              lockedAtFirst = Not FindControl(Of Control)(tree, "TreeNumberTextBox").Enabled
                              ' The warning shows modally while Checked changes, so its handler
                              ' has to be registered before the box is checked.
                              WhenShown("CFI Warning", Sub(box) ClickButton(box, "Yes"))
                              FindControl(Of CheckBox)(tree, "TreeNumberEditCheckBox").Checked = True
                              Enter(tree, "TreeNumberTextBox", "7")
                              Click(tree, "OKButton")
                          End Sub)

        Assert.That(lockedAtFirst, [Is].True)
        ' The key follows the new number and the species stays the same.
        Assert.That(Query("SELECT TreeKey || ' ' || SpeciesCode FROM Trees WHERE TreeNumber = 7"), [Is].EqualTo("P000001-0007 242"))
    End Sub

    <Test>
    Public Sub DeletingARegenerationItemRemovesItsRecordsAndItsRow()
        Dim view = OpenInventory()
        Dim left As String() = Nothing
        EditPlot(view, 1, Sub(form)
                              ShowTab(form, "PlotRegenTabPage")
                              Dim list = FindControl(Of ListView)(form, "RegenListView")
                              list.Items.Cast(Of ListViewItem).Single(Function(i) i.Tag.Equals(FirstRegen)).Selected = True
                              Click(form, "RegenDeleteButton")
                              ' The row is removed at once, leaving two of the plot's three items.
                              left = Rows(list)
                          End Sub)

        Assert.That(left.Length, [Is].EqualTo(2))
        Dim id = "'" & FirstRegen.ToString.ToUpper & "'"
        ' The same ID is used as MeasurementID and as CalculationID; a total of 0 shows that the
        ' record in each of the three tables is gone.
        Assert.That(Query("SELECT (SELECT COUNT(*) FROM RegenMeasurements WHERE MeasurementID = " & id & ") + (SELECT COUNT(*) FROM RegenCustomMeasurements WHERE MeasurementID = " & id & ") + (SELECT COUNT(*) FROM RegenCalculations WHERE CalculationID = " & id & ")"), [Is].EqualTo("0"))
    End Sub

End Class
