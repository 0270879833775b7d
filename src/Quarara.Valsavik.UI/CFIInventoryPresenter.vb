' Presenter for the inventory view. On construction it shows the database's data source, fills the
' plot list for the current project, and hands the view a set of named commands. While the view is
' active it adds an Inventory submenu under the main Reports menu, and it removes that submenu on
' deactivation. Menu clicks are routed back through OnMenuItemClicked using the command in the
' clicked item's Tag. The report methods show Controller.OutputFile in a FileViewer, and the FDR
' methods call FDRDataProvider. Each of these catches its own exceptions, logs them and shows a
' message box.
Imports System.Data.Common
Imports System.Windows.Forms
Imports System.Reflection
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms
Imports log4net

Public Class CFIInventoryPresenter
    Inherits PresenterBase

    Private WithEvents _View As CFIInventoryView = Nothing
    ''' <summary>
    ''' Commands are keyed by name, filled once in CreateCommands and read with Item() in AddMenus.
    ''' The keys used there must match these, since Item throws on an unknown key.
    ''' </summary>
    Private _InventoryCommands As New Dictionary(Of String, ICommand)

    'Application log
    Private Logger As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    Private ReadOnly Property Controller As VALSAVIKController
        Get
            Return CType(ModuleController, VALSAVIKController)
        End Get
    End Property

    Public Overrides Function GetIdValue() As Object
        Return New Guid("{AACE7981-AA2F-449d-88ED-21C8924E9C42}")
    End Function

    Public Sub New(ByVal controller As IModuleController, ByVal view As CFIInventoryView)
        MyBase.New(controller)

        ' _View must be set before SetDatabaseText and FillPlotList, which both write to it.
        ' Commands are built afterwards because three of them take the view's InventoryPlotList.
        _View = view
        SetDatabaseText()
        FillPlotList()

        CreateCommands()

        _View.SetupCommands(_InventoryCommands)

    End Sub

    Public Sub SetStatisticsText()
        ' Plots for the current project are fetched again here just to count them; the list loaded
        ' in FillPlotList is not reused.
        Dim projectPlots As IProjectPlots = Controller.GetProjectPlots(Controller.ProjectID)
        _View.SetStatisticsText($"Plots: {projectPlots.Count.ToString()}")

    End Sub


    Public Sub SetDatabaseText()
        ' The connection string is parsed and only its Data Source entry is shown. The builder's
        ' Item throws ArgumentException if that key is absent.
        Dim cstring As New DbConnectionStringBuilder()
        cstring.ConnectionString = Controller.DBConnectionString

        _View.SetDatabaseText(cstring.Item("Data Source").ToString)
    End Sub

    Private Sub FillPlotList()
        Dim projectPlots As IProjectPlots = Nothing
        Try
            projectPlots = Controller.GetProjectPlots(Controller.ProjectID)
        Catch ex As Exception
            ' Retrieval failures are rethrown as ModuleLoadException, with the original kept as
            ' the inner exception, so the caller sees a module load failure.
            Dim newex As New ModuleLoadException("Project plot list retrieval error occurred during inventory plot listing generation.", ex)
            Throw newex
        End Try

        _View.FillPlotList(projectPlots)
        _View.SetStatisticsText($"Plots: {projectPlots.Count.ToString()}")
    End Sub


    Private Sub CreateCommands()
        Dim command As ICommand = Nothing

        ' The listing, error listing, tally and FDR download commands get the view's plot list.
        ' The blank tally, upload and parameter-file commands get only this presenter and their
        ' name.
        _InventoryCommands.Add("GeneratePlotListing", New GeneratePlotListingCommand(Me, "GeneratePlotListing", _View.InventoryPlotList))
        _InventoryCommands.Add("GeneratePlotErrorListing", New GeneratePlotErrorListingCommand(Me, "GeneratePlotErrorListing", _View.InventoryPlotList))
        _InventoryCommands.Add("GeneratePlotTally", New GeneratePlotTallyCommand(Me, "GeneratePlotTally", _View.InventoryPlotList))
        _InventoryCommands.Add("GenerateBlankTallySheet", New GenerateBlankTallyCommand(Me, "GenerateBlankTallySheet"))
        _InventoryCommands.Add("ExecuteFDRUpload", New ExecuteFDRUploadCommand(Me, "ExecuteFDRUpload"))
        _InventoryCommands.Add("ExecuteFDRDownload", New ExecuteFDRDownloadCommand(Me, "ExecuteFDRDownload", _View.InventoryPlotList))
        _InventoryCommands.Add("GenerateFDRParameterFile", New GenerateFDRParameterFileCommand(Me, "GenerateFDRParameterFile"))
    End Sub

    Private Sub AddMenus()
        Dim menumgr As New MenuManager(CType(Controller.AppController.GetUISiteByName("MainAppMenuStrip"), MenuStrip))
        Dim reportsMenu As ToolStripMenuItem = Nothing
        Dim inventoryMenu As ToolStripMenuItem = Nothing
        Dim newMenu As ToolStripMenuItem = Nothing
        Dim command As ICommand = Nothing

        'Create menu structure in the Reports Menu
        reportsMenu = CType(Controller.AppController.GetUISiteByName("MainAppReportsMenu"), ToolStripMenuItem)
        inventoryMenu = menumgr.InsertDropdownMenuItem(reportsMenu, "ReportsInventoryMenuItem", "Inventory")
        reportsMenu.DropDownItems.Add(inventoryMenu)

        'Insert Inventory menu structure
        command = _InventoryCommands.Item("GeneratePlotListing")
        ' Each item is given its command and a position. The calls pass 0, 1, 2, 4, 5, 7 and 8,
        ' with MenuItemAfterDivider only for the tally sheets and FDR upload items.
        newMenu = menumgr.InsertDropdownMenuItem(inventoryMenu, "ReportsPlotListingMenuItem", "Generate Plot Listing", Keys.None, Nothing, command, 0)
        ' Every item shares OnMenuItemClicked, which tells the items apart only by the command in
        ' the clicked item's Tag.
        AddHandler newMenu.Click,
            AddressOf OnMenuItemClicked

        command = _InventoryCommands.Item("GeneratePlotErrorListing")
        newMenu = menumgr.InsertDropdownMenuItem(inventoryMenu, "ReportsPlotErrorListingMenuItem", "Generate Plot Error Listing", Keys.None, Nothing, command, 1)
        AddHandler newMenu.Click,
            AddressOf OnMenuItemClicked

        command = _InventoryCommands.Item("GeneratePlotTally")
        newMenu = menumgr.InsertDropdownMenuItem(inventoryMenu, "ReportsPlotTallySheetsMenuItem", "Generate Plot Tally Sheets", Keys.None, Nothing, command, 2, MenuManagerDividerPositionEnum.MenuItemAfterDivider)
        AddHandler newMenu.Click,
            AddressOf OnMenuItemClicked

        command = _InventoryCommands.Item("GenerateBlankTallySheet")
        newMenu = menumgr.InsertDropdownMenuItem(inventoryMenu, "ReportsBlankTallySheetMenuItem", "Generate Blank Tally Sheet", Keys.None, Nothing, command, 4)
        AddHandler newMenu.Click,
            AddressOf OnMenuItemClicked

        command = _InventoryCommands.Item("ExecuteFDRUpload")
        newMenu = menumgr.InsertDropdownMenuItem(inventoryMenu, "ReportsFDRUploadMenuItem", "Upload FDR Data...", Keys.None, Nothing, command, 5, MenuManagerDividerPositionEnum.MenuItemAfterDivider)
        AddHandler newMenu.Click,
            AddressOf OnMenuItemClicked

        command = _InventoryCommands.Item("ExecuteFDRDownload")
        newMenu = menumgr.InsertDropdownMenuItem(inventoryMenu, "ReportsFDRDownloadMenuItem", "Download FDR Data...", Keys.None, Nothing, command, 7)
        AddHandler newMenu.Click,
            AddressOf OnMenuItemClicked

        command = _InventoryCommands.Item("GenerateFDRParameterFile")
        newMenu = menumgr.InsertDropdownMenuItem(inventoryMenu, "ReportsFDRParameterFileMenuItem", "Generate FDR Parameter File...", Keys.None, Nothing, command, 8)
        AddHandler newMenu.Click,
            AddressOf OnMenuItemClicked

    End Sub


    Private Sub RemoveMenus()
        Dim menumgr As New MenuManager(CType(Controller.AppController.GetUISiteByName("MainAppMenuStrip"), MenuStrip))
        Dim reportsMenu As ToolStripMenuItem = Nothing
        Dim inventoryMenu As ToolStripMenuItem = Nothing

        'Delete menu structure
        reportsMenu = CType(Controller.AppController.GetUISiteByName("MainAppReportsMenu"), ToolStripMenuItem)
        ' Removing the Inventory submenu by key takes all its items with it. AddMenus runs on
        ' every activation and this runs on every deactivation, so the two must stay paired for
        ' only one submenu to exist.
        reportsMenu.DropDownItems.RemoveByKey("ReportsInventoryMenuItem")

    End Sub


    Public Sub OnListItemSelected(ByVal plotitem As IProjectPlot)
        Dim plot As IPlot = Nothing
        Dim editView As PlotEditView
        Dim newForm As Form = Nothing

        ' The StatusBusy is disposed before the dialog opens. It therefore spans only fetching the
        ' plot and building the form.
        Using busy As New StatusBusy($"Fetching Plot {plotitem.PlotNumber} data...", CType(Controller.AppController.GetUISiteByName("MainStatusStripLabel"), ToolStripStatusLabel))
            Try
                plot = Controller.GetPlot(plotitem.PlotID)

                newForm = New Form
                editView = New PlotEditView(ModuleController, plot)

                newForm.Width = 1024
                newForm.Height = 768
                newForm.StartPosition = FormStartPosition.CenterScreen
                newForm.ShowInTaskbar = False
                newForm.Text = $"CFI Plot {plot.PlotNumber}"

                AddHandler newForm.FormClosing, AddressOf PlotEditViewFormClosing

                editView.Dock = DockStyle.Fill
                newForm.Controls.Add(editView)

            Catch ex As Exception
                ' On any failure the half-built form is disposed and set to Nothing, so the dialog
                ' below is skipped.
                newForm?.Dispose()
                newForm = Nothing
                Logger.Warn("Error retrieving selected plot.", ex)
                MessageBox.Show($"Encountered the following error retrieving selected plot:{Environment.NewLine}{Environment.NewLine}{ex.Message}{Environment.NewLine}{Environment.NewLine}Unable to retrieve plot.{Environment.NewLine}See log for details.", "Plot Retrieval Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        End Using

        ' ShowDialog blocks until the form closes. FormClosing has already called CloseView on the
        ' embedded edit view by the time the handler is removed and the form disposed.
        If Not newForm Is Nothing Then
            newForm.ShowDialog()
            RemoveHandler newForm.FormClosing, AddressOf PlotEditViewFormClosing
            newForm.Dispose()

        End If

    End Sub


    Public Sub OnMenuItemClicked(sender As Object, e As EventArgs)
        ' The sender must be a ToolStripMenuItem whose Tag holds an ICommand; the casts throw
        ' otherwise.
        Dim command As ICommand = DirectCast(CType(sender, ToolStripMenuItem).Tag, ICommand)
        OnInventoryCommandChosen(command)
    End Sub


    Public Sub OnInventoryCommandChosen(command As ICommand)
        command.Execute()
    End Sub

    Public Sub GeneratePlotListing(plotIDList As List(Of Guid))
        Try
            ' The viewer's ReportFilePath is Controller.OutputFile, and the report is generated
            ' between creating the viewer and showing it. If generation throws, ShowDialog is
            ' skipped, the viewer is disposed and the error is logged and shown.
            Using view As New FileViewer With {
                .ReportFilePath = Controller.OutputFile
            }
            Valsavik.UI.GenericReport.PrintReports.GeneratePlotReport(Controller, ReportType.PlotListing, plotIDList)
            view.Text = "Plot Listing Viewer"
            view.ShowDialog()
            End Using

        Catch ex As Exception
            Logger.Error("Error generating a Plot Listing.", ex)
            ShowReportErrorMessage("Plot Listing")
        End Try

    End Sub


    Public Sub GeneratePlotErrorListing(plotIDList As List(Of Guid))
        Try
            Using view As New FileViewer With {
                .ReportFilePath = Controller.OutputFile
            }
            ' Same flow as GeneratePlotListing, with ReportType.ErrorCheckListing.
            Valsavik.UI.GenericReport.PrintReports.GeneratePlotReport(Controller, ReportType.ErrorCheckListing, plotIDList)
            view.Text = "Plot Error Listing Viewer"
            view.ShowDialog()
            End Using

        Catch ex As Exception
            Logger.Error("Error generating a Plot Error Listing.", ex)
            ShowReportErrorMessage("Plot Error Listing")
        End Try

    End Sub


    Public Sub GeneratePlotTally(plotIDList As List(Of Guid))
        Try
            Using view As New FileViewer With {
                .ReportFilePath = Controller.OutputFile
            }
            ' Same flow as GeneratePlotListing, with ReportType.PlotTally.
            Valsavik.UI.GenericReport.PrintReports.GeneratePlotReport(Controller, ReportType.PlotTally, plotIDList)
            view.Text = "Plot Tally Viewer"
            view.ShowDialog()
            End Using

        Catch ex As Exception
            Logger.Error("Error generating a Plot Tally.", ex)
            ShowReportErrorMessage("Plot Tally")
        End Try
    End Sub

    Public Sub GenerateBlankTallySheet()
        Try
            Using view As New FileViewer With {
                .ReportFilePath = Controller.OutputFile
            }
            ' The blank sheet needs no plot list, only the controller.
            Valsavik.UI.GenericReport.PrintReports.GenerateBlankTally(Controller)
            view.Text = "Plot Blank Tally Viewer"
            view.ShowDialog()
            End Using

        Catch ex As Exception
            Logger.Error("Error generating a Blank Plot Tally.", ex)
            ShowReportErrorMessage("Blank Plot Tally")
        End Try

    End Sub


    Private Sub ShowReportErrorMessage(title As String)
        ' The title fills the message. For example, "Plot Tally" gives "Error generating a Plot
        ' Tally." followed by a pointer to the log.
        MessageBox.Show($"Error generating a {title}.{Environment.NewLine}See application log for details.", "Report Generation Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

    Public Sub ExecuteFDRUpload()
        Try
            FDRDataProvider.FDRUpload(Controller)

        Catch ex As Exception
            Logger.Error("Error processing FDR Upload action.", ex)
            ShowFDRActionErrorMessage("Upload")
        End Try

    End Sub

    Public Sub ExecuteFDRDownload(ByVal plotIDList As List(Of Guid))
        Try
            FDRDataProvider.FDRDownload(Controller, plotIDList)

        Catch ex As Exception
            ' Download failures are logged at Warn level, whereas upload and parameter-file
            ' failures are logged at Error.
            Logger.Warn("Error processing FDR Download action.", ex)
            ShowFDRActionErrorMessage("Download")
        End Try

    End Sub


    Public Sub GenerateFDRParameterFile()
        Try
            FDRDataProvider.FDRParameterFiles(Controller)

        Catch ex As Exception
            Logger.Error("Error processing Generate FDR Parameter Files action.", ex)
            ShowFDRActionErrorMessage("Generate Parameter Files")
        End Try

    End Sub


    Private Sub ShowFDRActionErrorMessage(title As String)
        ' For example, "Upload" gives "Error processing FDR Upload action."
        MessageBox.Show($"Error processing FDR {title} action.{Environment.NewLine}See application log for details.", "FDR Processing Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

    Private Sub PlotEditViewFormClosing(sender As Object, e As FormClosingEventArgs)
        ' Only the first PlotEditView among the form's direct child controls is closed.
        ' OnListItemSelected adds exactly one such control per form.
        For Each c As Control In CType(sender, Form).Controls
            If TypeOf c Is PlotEditView Then
                CType(c, PlotEditView).CloseView()
                Exit For
            End If
        Next

    End Sub


    Private Sub ViewActivated(sender As Object, e As EventArgs) Handles _View.ViewActivated
        ' Menus are rebuilt on each activation and removed on each deactivation, so the Inventory
        ' submenu appears only while this view is active.
        AddMenus()
    End Sub


    Private Sub ViewDeactivated(sender As Object, e As EventArgs) Handles _View.ViewDeactivated
        RemoveMenus()
    End Sub

End Class
