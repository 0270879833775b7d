' Presenter that lists the current project's analysis runs in its view and handles adding,
' editing, cloning, deleting, evaluating and viewing their print files. The constructor loads the
' run list right away. Add, edit and clone each open a modal form that hosts an
' AnalysisRunEditView. When that form closes, the edit view is closed and the run list is
' reloaded. Each failing step is logged and reported through one shared message box.
Imports log4net.LogManager
Imports log4net
Imports Quarara.Core.UI
Imports Quarara.Business.Valsavik.Analysis
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.ProjectManagement

Public Class CFIAnalysisPresenter
  Inherits PresenterBase

  ''' <summary>
  ''' Assigned in the constructor before FillAnalysisRunList runs, which pushes the list into it, so
  ''' that order must be kept.
  ''' </summary>
  Private WithEvents _View As CFIAnalysisView = Nothing
  ''' <summary>
  ''' Holds the most recently loaded run collection; each successful reload replaces it, and
  ''' OnDeleteExistingRun removes entries from it by RunID.
  ''' </summary>
  Private runList As IAnalysisRuns
  Private Logger As ILog = GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

  Private ReadOnly Property Controller As VALSAVIKController
    Get
      ' CType throws InvalidCastException if the module controller is not a VALSAVIKController.
      Return CType(ModuleController, VALSAVIKController)
    End Get
  End Property

  ''' <summary>
  ''' Every instance returns the same fixed Guid as its id value.
  ''' </summary>
  Public Overrides Function GetIdValue() As Object
    Return New Guid("{FD9529FB-CBCC-4ed4-8EB5-E1E6F45BCE40}")
  End Function


  Public Sub New(controller As IModuleController, view As CFIAnalysisView)
    MyBase.New(controller)
    _View = view
    FillAnalysisRunList()
  End Sub

  ''' <summary>
  ''' If retrieval throws, neither runList nor the view changes; runList keeps its previous value,
  ''' which is Nothing on the first call.
  ''' </summary>
  Private Sub FillAnalysisRunList()
    Try
      runList = Controller.GetAnalysisRunsForProject(Controller.ProjectID)
      _View.FillAnalysisRunList(runList)
    Catch ex As Exception
      Logger.Error("Error retrieving Analysis Runs for project.", ex)
      ShowAnalysisRunError("Analysis Runs List", "retrieving")
    End Try
  End Sub

  ''' <summary>
  ''' Example: title "Analysis Runs List" and action "retrieving" give "Error retrieving Analysis
  ''' Runs List.", a new line, then "See log for details.", under the caption "Analysis Runs List
  ''' Error".
  ''' </summary>
  Private Sub ShowAnalysisRunError(ByVal title As String, ByVal action As String)
    MessageBox.Show(String.Format("Error {1} {2}.{0}See log for details.", Environment.NewLine, action, title), _
                    String.Format("{0} Error", title), MessageBoxButtons.OK, MessageBoxIcon.Error)
  End Sub

  ''' <summary>
  ''' Creation and view construction are in separate Try blocks, so each reports its own message and
  ''' no form is shown if either fails.
  ''' </summary>
  Sub OnAddNewRun()
    Dim newAnalysisRun As IAnalysisRun
    Dim newAnalysisRunEditView As AnalysisRunEditView = Nothing
    Dim newAnalysisRunEditViewForm As New Form

    Try
      newAnalysisRun = Controller.AddNewAnalysisRun(Controller.CFIProject)
    Catch ex As Exception
      Logger.Error("Error generating new Analysis Run.", ex)
      ShowAnalysisRunError("New Analysis Run", "generating")
      Exit Sub
    End Try

    Try
      newAnalysisRunEditView = New AnalysisRunEditView(ModuleController, newAnalysisRun)
    Catch ex As Exception
      Logger.Error("Error constructing Analysis Run Edit View.", ex)
      ShowAnalysisRunError("Analysis Run Editor", "preparing")
      Exit Sub
    End Try

    ' GenerateAnalysisForm attaches the closing handler, so closing this dialog reloads the run
    ' list.
    newAnalysisRunEditViewForm = GenerateAnalysisForm(newAnalysisRunEditView)

    If newAnalysisRunEditViewForm.ShowDialog = DialogResult.OK Then
    End If
    ' ShowDialog does not dispose the form, so the handler is detached and the form disposed here.
    RemoveHandler newAnalysisRunEditViewForm.FormClosing, AddressOf AnalysisRunEditViewFormClosing
    newAnalysisRunEditViewForm.Dispose()

  End Sub

  ''' <summary>
  ''' Only removes the entry from runList by its key; the view is not refilled here.
  ''' </summary>
  Sub OnDeleteExistingRun(analysisRunItem As IAnalysisRunListItem)
    Try
      runList.RemoveByKey(analysisRunItem.RunID)
    Catch ex As Exception
      Logger.Error("Error deleting Analysis Run.", ex)
      ShowAnalysisRunError("Analysis Run", "deleting")
    End Try
  End Sub

  Sub OnListItemSelected(analysisrunitem As IAnalysisRunListItem)
    _View.FillRunDocumentsList(analysisrunitem.PrintFileList)
  End Sub

  ''' <summary>
  ''' Builds a 760 by 631 form centred on screen and kept out of the taskbar, with the panel docked
  ''' to fill it. The closing handler is attached before the form is returned, and the form's title
  ''' comes from the panel's ViewTitle.
  ''' </summary>
  Private Function GenerateAnalysisForm(panel As AnalysisRunEditView) As Form
    Dim returnform As New Form
    AddHandler returnform.FormClosing, AddressOf AnalysisRunEditViewFormClosing
    returnform.Width = 760
    returnform.Height = 631
    returnform.StartPosition = FormStartPosition.CenterScreen
    returnform.ShowInTaskbar = False
    returnform.Text = String.Format(panel.ViewTitle)
    panel.Dock = DockStyle.Fill
    returnform.Controls.Add(panel)
    Return returnform
  End Function

  ''' <summary>
  ''' Closes the first AnalysisRunEditView found among the form's direct controls, then reloads the
  ''' run list whatever the dialog result was.
  ''' </summary>
  Private Sub AnalysisRunEditViewFormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs)
    For Each ctrl As Control In CType(sender, Form).Controls
      If TypeOf ctrl Is AnalysisRunEditView Then
        CType(ctrl, AnalysisRunEditView).CloseView()
        Exit For
      End If
    Next
    FillAnalysisRunList()
  End Sub

  Sub OnEditExistingRun(analysisrunitem As IAnalysisRunListItem)
    Dim existingAnalysisRun As IAnalysisRun
    Dim existingAnalysisRunEditView As AnalysisRunEditView = Nothing
    Dim existingAnalysisRunEditViewForm As New Form

    Try
      existingAnalysisRun = Controller.GetAnalysisRun(analysisrunitem.RunID)
    Catch ex As Exception
      Logger.Error("Error retrieving Analysis Run.", ex)
      ShowAnalysisRunError("Analysis Run", "retrieving")
      Exit Sub
    End Try

    Try
      existingAnalysisRunEditView = New AnalysisRunEditView(ModuleController, existingAnalysisRun)
    Catch ex As Exception
      Logger.Error("Error constructing Analysis Run Edit View.", ex)
      ShowAnalysisRunError("Analysis Run Editor", "retrieving")
      Exit Sub
    End Try

    ' The busy message is shown on the status label named "MainStatusStripLabel" only while the
    ' form is being built, and the Using block ends it before the dialog opens.
    Using New Core.UI.WinForms.StatusBusy(String.Format("Fetching Analysis Run: {0} ...", analysisrunitem.Title), Controller.AppController.GetByName(Of ToolStripStatusLabel)("MainStatusStripLabel"))
      existingAnalysisRunEditViewForm = GenerateAnalysisForm(existingAnalysisRunEditView)
    End Using

    AddHandler existingAnalysisRunEditViewForm.FormClosing, AddressOf AnalysisRunEditViewFormClosing
    existingAnalysisRunEditViewForm.ShowDialog()
    If existingAnalysisRunEditViewForm.DialogResult = DialogResult.OK Then
    End If
    RemoveHandler existingAnalysisRunEditViewForm.FormClosing, AddressOf AnalysisRunEditViewFormClosing
    existingAnalysisRunEditViewForm.Dispose()

  End Sub

  ''' <summary>
  ''' The copy is made into Controller.CFIProject. Copying and building the view share one Try
  ''' block, so a failure in either is reported as cloning.
  ''' </summary>
  Sub OnCloneExistingRun(analysisrunitem As IAnalysisRunListItem)
    Dim existingAnalysisRun As IAnalysisRun
    Dim copiedAnalysisRun As IAnalysisRun
    Dim destinationProject As IProject = Controller.CFIProject
    Dim copiedAnalysisRunEditView As AnalysisRunEditView = Nothing
    Dim copiedAnalysisRunEditViewForm As New Form
    Try
      existingAnalysisRun = Controller.GetAnalysisRun(analysisrunitem.RunID)
    Catch ex As Exception
      Logger.Error("Error retrieving Analysis Run.", ex)
      ShowAnalysisRunError("Analysis Run", "retrieving")
      Exit Sub
    End Try

    Try
      copiedAnalysisRun = existingAnalysisRun.CopyAnalysisRun(destinationProject)
      copiedAnalysisRunEditView = New AnalysisRunEditView(ModuleController, copiedAnalysisRun)
    Catch ex As Exception
      Logger.Error("Error cloning Analysis Run.", ex)
      ShowAnalysisRunError("Analysis Run", "cloning")
      Exit Sub
    End Try

    copiedAnalysisRunEditViewForm = GenerateAnalysisForm(copiedAnalysisRunEditView)
    If copiedAnalysisRunEditViewForm.ShowDialog() = DialogResult.OK Then
    End If
    RemoveHandler copiedAnalysisRunEditViewForm.FormClosing, AddressOf AnalysisRunEditViewFormClosing
    copiedAnalysisRunEditViewForm.Dispose()
  End Sub

  Sub OnViewPrintFile(printFile As String)
    Try
      ' Using disposes the viewer once its modal dialog has closed.
      Using fileViewer As New FileViewer
        fileViewer.ReportFilePath = printFile
        fileViewer.Text = "Plot Analysis Run Viewer"
        fileViewer.ShowDialog()
      End Using
    Catch ex As Exception
      Logger.Error("Error viewing a Analysis Run Print File.", ex)
      ShowAnalysisRunError("Analysis Run Print File", "viewing")
    End Try
  End Sub

  Sub PlotWriter(runid As Guid)
    ' Fetched outside the Try block, so an error here goes to the caller instead of the message
    ' box. On success the run is evaluated, and then its print files refill the documents list.
    Dim analysisRun As IAnalysisRun = Controller.BusinessFacade.GetAnalysisRun(runid)
    Try
      analysisRun.Evaluate()
      _View.FillRunDocumentsList(analysisRun.PrintFileList)
    Catch ex As Exception
      Logger.Error("Error evaluating an Analysis Run.", ex)
      ShowAnalysisRunError("Analysis Run", "evaluating")
    End Try
  End Sub

End Class

''' <summary>
''' Exception with the three usual constructors; the parameterless one passes an empty message.
''' </summary>
Public Class CFIAnalysisProjectOptionsException
  Inherits Exception

  Public Sub New()
    MyBase.New("")

  End Sub
  Public Sub New(msg As String)
    MyBase.New(msg)


  End Sub
  Public Sub New(msg As String, inner_exception As Exception)
    MyBase.New(msg, inner_exception)

  End Sub

End Class
