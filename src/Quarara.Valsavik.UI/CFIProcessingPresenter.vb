' Drives plot processing for the current measurement period. The constructor loads the period's
' plot list into the view, builds a processor and fills the step tree. The user's step check-boxes
' accumulate in SelectedProcessorSteps. OnProcessButtonPressed then opens a progress dialog,
' writes a log header and runs the processor over the chosen plots. The processor's Processing
' events feed back into the dialog's bars and the view's log, and can cancel the run.
' SetUpProgressMeter must run before any Processing event arrives, because the handler reads
' ProgressMeter.
Imports System.ComponentModel.Composition
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Controls.OptionsWindow
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms
Imports log4net

Public Class CFIProcessingPresenter
    Inherits PresenterBase

#Region " Private Fields "
    Private Const PRESENTER_PROCESS_METHOD As ProcessMethodEnum = ProcessMethodEnum.NewMethod
    Private Const ProgressMeterTitleRoot As String = "Plot Processing"

    Private WithEvents _View As CFIProcessingView = Nothing
    ''' <summary>
    ''' WithEvents is what lets the Handles clause on PlotProcessor_Processing attach to whichever
    ''' processor instance is currently assigned here.
    ''' </summary>
    Private WithEvents PlotProcessor As IProcessor
    ''' <summary>
    ''' Keyed by each step's ProcessIndex, so Values comes out in ascending index order whatever
    ''' order the user ticked the steps in; toggling 3 then 1 yields steps [1, 3].
    ''' </summary>
    Private SelectedProcessorSteps As SortedDictionary(Of Short, IProcessStep) = New SortedDictionary(Of Short, IProcessStep)
    Private ProgressMeter As ProgressDialogForm
    ''' <summary>
    ''' The logger is named after the declaring type, found through reflection on the running
    ''' method.
    ''' </summary>
    Private Logger As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
#End Region ' Private Fields

    Friend ReadOnly Property ProcessMethod() As ProcessMethodEnum
        Get
            Return ProcessMethodEnum.NewMethod
        End Get
    End Property

    Public Overrides Function GetIdValue() As Object
        ' A new Guid object is built on each call but always from the same literal, so the
        ' identifier is stable.
        Return New Guid("{B2C4EE0C-318A-4ab6-8A14-0DD6FCE48E11}")
    End Function

    Public Sub SetProcessor(processor As IProcessor)
        ' Because the field is WithEvents, assigning a new processor moves the Processing handler
        ' from the old instance to this one.
        PlotProcessor = processor
    End Sub

    Public Sub New(controller As IModuleController, view As CFIProcessingView)
        MyBase.New(controller)
        _View = view
        ' The plot list is fetched for the PeriodID of the facade's current measurement period, so
        ' only that period's plots can be chosen.
        Dim plotList = DirectCast(ModuleController, IVALSAVIKController).BusinessFacade.GetPlotNumberListForPeriod(DirectCast(ModuleController, IVALSAVIKController).BusinessFacade.CurrentMeasurementPeriod.PeriodID)

        _View.SetPlotListInformation(plotList, "PlotID", "PlotNumber")
        ' The NewMethod branch builds a CFIProcessor set to the Calculation type and the project's
        ' tree tracking, then lists that processor's steps in the view.
        Select Case ProcessMethod
            Case ProcessMethodEnum.NewMethod
                PlotProcessor = New CFIProcessor(ModuleController)
                PlotProcessor.SetCalculationType(CalculationMethodType.Calculation)
                PlotProcessor.SetTreeTrackingType(DirectCast(ModuleController, IVALSAVIKController).ProjectTreeTracking)
                _View.FillProcessStepTreeView(PlotProcessor.GetProcessingStepList)
            Case ProcessMethodEnum.OldMethod
                _View.ResetProcessesCheckedArray()
                _View.FillProcessStepTreeView
        End Select
    End Sub

    Public Sub OnProcessButtonPressed(ByVal plotlist As System.Collections.IList)

        ' The dialog is built fresh on each press and shown before any work; DoEvents lets it
        ' paint before the synchronous run blocks the UI thread.
        SetUpProgressMeter()
        ProgressMeter.Show()
        Application.DoEvents()

        _View.ClearLogInformation()
        _View.AddLogInformation("PLOT PROCESSING and CALCULATION LOG")
        _View.AddLogInformation(Environment.NewLine)
        _View.AddLogInformation(Environment.NewLine)
        ' Enum.GetName turns the processor's current settings into their member names for the log
        ' header.
        _View.AddLogInformation($"Project Tree Tracking Type: {[Enum].GetName(GetType(TreeTrackingType), PlotProcessor.TreeTracking)}")
        _View.AddLogInformation(Environment.NewLine)
        _View.AddLogInformation($"Calculation Method Type: {[Enum].GetName(GetType(CalculationMethodType), PlotProcessor.CalculationMethod)}")
        _View.AddLogInformation(Environment.NewLine)
        _View.AddLogInformation($"Calculate Harvest Growth: {_View.CalculateHarvestGrowth.ToString()}")
        _View.AddLogInformation(Environment.NewLine)
        _View.AddLogInformation(Environment.NewLine)
        _View.AddLogInformation(Environment.NewLine)
        Try
            ' With an empty list the processor is never called and the harvest-growth flag is not
            ' set; only "No plots selected" is logged.
            If plotlist.Count > 0 Then
                If _View.CalculateHarvestGrowth Then
                    PlotProcessor.SetToCalculateHarvestGrowth()
                End If

                ' The steps are passed in ascending ProcessIndex order; if nothing is ticked, the
                ' list is empty.
                PlotProcessor.Process(plotlist, SelectedProcessorSteps.Values.ToList)
            Else
                _View.AddLogInformation("No plots selected")
            End If
        Catch ex As Exception
            Dim errorMessage = String.Empty
            If ex.InnerException IsNot Nothing Then
                ' When there is an inner exception, both messages go into the log on separate
                ' indented lines; otherwise the outer message is used alone.
                errorMessage = $"   {ex.Message}{Environment.NewLine}   {ex.InnerException.Message}"
            Else
                errorMessage = ex.Message
            End If

            Logger.Error("Error in Processing", ex)

            _View.AddLogInformation($"The following error occurred during processing:{vbCrLf}{errorMessage}{vbCrLf}Cannot continue processing.")
            _View.AddLogInformation(Environment.NewLine)
            _View.AddLogInformation(Environment.NewLine)
        Finally
            ' Runs on success, on caught failure and on an empty list alike, so the dialog always
            ' closes and the log always ends with the finish line.
            _View.AddLogInformation(Environment.NewLine)
            _View.AddLogInformation("FINISHED PLOT PROCESSING")
            Application.DoEvents()
            ProgressMeter.Close()
        End Try
    End Sub

    Private Sub SetUpProgressMeter()
        ProgressMeter = New ProgressDialogForm
        ProgressMeter.Text = ProgressMeterTitleRoot
        ProgressMeter.ControlBox = False
        ProgressMeter.FormBorderStyle = FormBorderStyle.Fixed3D
        ProgressMeter.ShowInTaskbar = False
        ProgressMeter.MaximizeBox = False
        ProgressMeter.MinimizeBox = False
        ProgressMeter.PrimaryLabel.Text = String.Empty
        ProgressMeter.SecondaryLabel.Text = String.Empty
        ' Only the minimums are fixed here; each Processing event sets the maximums later from
        ' live counts.
        ProgressMeter.PrimaryProgressBar.Minimum = 0
        ProgressMeter.SecondaryProgressBar.Minimum = 0
    End Sub

    Friend Sub OnProcessButtonPressed(plotList As IList, selectedProcesses As Boolean())
        Try
            ' An empty plot list does nothing here and shows no message.
            ' The old path's driver, mod00_ProcessData.vb, is out of the build (see README).
#If OLD_PROCESSING Then
            If plotList.Count > 0 Then ProcessData_Main(ModuleController, plotList, selectedProcesses)
#End If
        Catch ex As Exception
            Dim errorMessage = String.Empty
            If ex.InnerException IsNot Nothing Then
                ' Unlike the new path, only the inner message is shown when there is one, and it
                ' goes to a message box rather than the view's log.
                errorMessage = ex.InnerException.Message
            Else
                errorMessage = ex.Message
            End If

            Logger.Error("Error in legacy Processing", ex)

            MsgBox($"The following error occurred during processing:{vbCrLf}{errorMessage}{vbCrLf}Cannot continue processing.", MsgBoxStyle.Exclamation, "Processing Error")
        End Try
    End Sub

    Friend Sub OnImportASCIIButtonPressed()

        Try
            ' Any failure in the upload is logged with its full exception and reported in a
            ' message box; the exception does not propagate further.
            ASCIIUpload(ModuleController)
        Catch ex As Exception
            Dim errorMessage = String.Empty
            If ex.InnerException IsNot Nothing Then
                errorMessage = ex.InnerException.Message
            Else
                errorMessage = ex.Message
            End If

            Logger.Error("Error in Import ASCII Processing action", ex)

            MsgBox($"The following error occurred during import:{vbCrLf}{errorMessage}{vbCrLf}Cannot continue importing.", MsgBoxStyle.Exclamation, "Import Error")
        End Try

    End Sub

    Public Sub OnProcessStepCheckChanged(ByVal clickedStep As IProcessStep)
        ' Each call toggles the step, so a second click on the same ProcessIndex removes it again.
        If SelectedProcessorSteps.ContainsKey(clickedStep.ProcessIndex) Then
            SelectedProcessorSteps.Remove(clickedStep.ProcessIndex)
        Else
            SelectedProcessorSteps.Add(clickedStep.ProcessIndex, clickedStep)
        End If
    End Sub

    Private Sub PlotProcessor_Processing(ByVal sender As Object, ByVal e As ProcessEventArgs) Handles PlotProcessor.Processing
        ' Step senders drive the secondary bar, and processor senders with a plot list drive the
        ' primary bar; a sender that is neither would fail the DirectCast.
        If TypeOf (sender) Is IProcessStep Then
            SetSecondaryProgressMeterElements(sender, e)
        ElseIf DirectCast(sender, IProcessor).PlotList IsNot Nothing Then
            SetPrimaryProgressMeterElements(sender, e)
        End If
        If e.Show.Equals(ProcessEventArgsMessage.Show) Then _View.AddLogInformation($"{e.Message}{Environment.NewLine}")
        ' Cancellation is polled on every event, so the Cancel press on the dialog only takes
        ' effect at the processor's next Processing event.
        If ProgressMeter.Canceled Then PlotProcessor.CancelProcessing()
        Application.DoEvents()
    End Sub

    Private Sub SetSecondaryProgressMeterElements(sender As Object, e As ProcessEventArgs)
        With ProgressMeter
            .SecondaryLabel.Text = $"{CType(sender, IProcessStep).Name} - {e.Message} {CType(sender, IProcessStep).ProcessedItemCount} of {CType(sender, IProcessStep).ItemCount} Completed"
            ' Maximum is set before Value so the new count fits the range; for a step named X at 4
            ' of 10 the label reads "X - msg 4 of 10 Completed" with the bar at 4 of 10.
            .SecondaryProgressBar.Maximum = CType(sender, IProcessStep).ItemCount
            .SecondaryProgressBar.Value = CType(sender, IProcessStep).ProcessedItemCount
        End With
        Application.DoEvents()
    End Sub

    Private Sub SetPrimaryProgressMeterElements(sender As Object, e As ProcessEventArgs)
        With ProgressMeter
            ' For 2 of 5 plots done the label reads "msg  2 of 5 Completed", with two spaces, and
            ' the bar's maximum is 5.
            .PrimaryLabel.Text = $"{e.Message}  {CType(sender, IProcessor).ProcessedPlotCount} of {CType(sender, IProcessor).PlotCount} Completed"
            .PrimaryProgressBar.Maximum = CType(sender, IProcessor).PlotCount
            .PrimaryProgressBar.Value = CType(sender, IProcessor).ProcessedPlotCount
        End With
        Application.DoEvents()
    End Sub

End Class
