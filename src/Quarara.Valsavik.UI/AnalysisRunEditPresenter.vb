Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Analysis
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms
''' <summary>
''' Presenter for editing one analysis run. It binds the run to the view, keeps the OK/Apply
''' buttons in step with the run's dirty state, and opens each specification in its own modal
''' dialog.
''' </summary>
Public Class AnalysisRunEditPresenter
       Inherits PresenterBase

       Private WithEvents _View As AnalysisRunEditView = Nothing
       Private WithEvents _Run As IAnalysisRun = Nothing

       Private ReadOnly Property Controller As VALSAVIKController
           Get
               Return DirectCast(ModuleController, VALSAVIKController)
           End Get
       End Property

       Public Overrides Function GetIdValue() As Object
           Return _Run.RunID
       End Function

       Friend ReadOnly Property IsDirty As Boolean
           Get
               Return _Run.IsDirty
           End Get
       End Property

       Public Sub New(controller As IModuleController, view As AnalysisRunEditView, arun As IAnalysisRun)

           MyBase.New(controller)

           _View = view
           _Run = arun

           ' Only plots from the current measurement period are offered for selection.
           Dim mPlots As IPlotNumberList = Me.Controller.BusinessFacade.GetPlotNumberListForPeriod(Me.Controller.BusinessFacade.CurrentMeasurementPeriod.PeriodID)

           _View.PlotListInformation(mPlots, "PlotID", "PlotNumber")

           'load existing data if available
           _View.SpecificationsListLoad(_Run.AnalysisRunSpecificationsList)

           'Sets PlotList textbox with an organized list of the PlotNumers of the plots from the run.PlotList string
           If _Run.IsNew = False Then
               ' Only a saved run can have an earlier plot selection to show. An empty PlotList
               ' is skipped, so no blank entry is listed.
               If _Run.PlotList <> String.Empty Then
                   _View.OldPlotListInformation(Me.MakePlotList())
               End If
           End If

           SetupForm()

       End Sub

       ''' <summary>
       ''' PlotList is one comma-separated string, e.g. "12,40,7" gives "12", "40", "7". Items are
       ''' not trimmed or de-duplicated, and an empty string gives an empty list.
       ''' </summary>
       Friend Function MakePlotList() As IList
           'This function returns a list of Plots in the Run.Plotlist string
           'Used for adding plots to the list.
           Dim mplots As IList = New List(Of String)
           If _Run.PlotList <> String.Empty Then
               'split items into array
               Dim oldplotarray = (_Run.PlotList).Split({","c})
               For Each item In oldplotarray
                   mplots.Add(item)
               Next
           End If
           Return mplots
       End Function
       Friend Sub OnSourceListChanged(values As String) 'Handles change of click event in the selection list.

           ' The whole PlotList string is replaced, not merged with the old selection.
           _Run.PlotList = values

       End Sub

       Private Sub SetupForm()

           _View.IAnalysisRunBindingSource.DataSource = _Run

       End Sub

       Public Overrides Function ToString() As String

           Return String.Format("{0} - Analysis Run", _Run.Title)

       End Function


       Friend Sub OnCurrentPrincipalChanged(sender As Object, e As EventArgs)

       End Sub
       Public Sub OnSpecificationAddButtonClicked()

           Dim dlg As Form = New Form

           Dim newSpecification As IAnalysisRunSpecification
           ' The busy status lasts only while the dialog is built, because the Using block ends
           ' before ShowDialog.
           Using busy As New StatusBusy(String.Format("Creating New Specification"), DirectCast(Controller.AppController.GetUISiteByName("MainStatusStripLabel"), ToolStripStatusLabel))
               ' The specification is added to the run's list before the dialog opens, so a
               ' cancelled dialog must remove it again.
               newSpecification = _Run.AnalysisRunSpecificationsList.Add(_Run.RunID)
               Dim aform As AnalysisRunEditSpecificationView = New AnalysisRunEditSpecificationView(Controller, newSpecification)
               ' Adds the frame size (outer width minus client width) so that the client area
               ' fits the view exactly. For example, with a 600-wide view and a 16-pixel frame,
               ' the dialog is 616 wide.
               dlg.Width = aform.Width + (dlg.Width - dlg.ClientRectangle.Width)
               dlg.Height = aform.Height + (dlg.Height - dlg.ClientRectangle.Height)
               ' The frame size is unchanged after resizing, so the minimum size equals the size
               ' just set.
               dlg.MinimumSize = New System.Drawing.Size(aform.Width + (dlg.Width - dlg.ClientRectangle.Width), aform.Height + (dlg.Height - dlg.ClientRectangle.Height))
               dlg.StartPosition = FormStartPosition.CenterScreen
               dlg.ShowInTaskbar = False
               dlg.Text = String.Format("Run Specification - [New]")
               AddHandler dlg.FormClosing, AddressOf SpecificationEditViewFormClosing

               aform.Dock = DockStyle.Fill
               dlg.Controls.Add(aform)
           End Using
           ' Closing the dialog with its close box also returns Cancel, so it discards the new
           ' specification too.
           Dim specAddStatus As DialogResult = dlg.ShowDialog()
           If specAddStatus = DialogResult.Cancel Then 'If the user cancels the Specification dialogue, remove it
               _Run.AnalysisRunSpecificationsList.Remove(newSpecification.ID)
               _View.SpecificationsListLoad(_Run.AnalysisRunSpecificationsList)
           End If
           ' The list is reloaded whatever the result, so an accepted specification appears.
           _View.SpecificationsListLoad(_Run.AnalysisRunSpecificationsList)
           ' The handler is removed so that the presenter holds no reference from the closed
           ' dialog.
           RemoveHandler dlg.FormClosing, AddressOf SpecificationEditViewFormClosing
           dlg.Dispose()

       End Sub

       ''' <summary>
       ''' Only the dialog's direct child controls are searched, and only the first PlotEditView
       ''' found is closed.
       ''' </summary>
       Private Sub SpecificationEditViewFormClosing(sender As Object, e As FormClosingEventArgs)

           Dim mform As Form = CType(sender, Form)

           For Each cntrl As Control In mform.Controls

               If TypeOf (cntrl) Is PlotEditView Then
                   CType(cntrl, PlotEditView).CloseView()
                   Exit For
               End If

           Next

       End Sub
       Private Sub OnOkChosen()

       End Sub

       Private Sub OnApplyChosen()

       End Sub
       Private Sub OnPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _Run.PropertyChanged

           _View.EnableOKApplyButtons(DirectCast(sender, IAnalysisRun).IsDirty)

       End Sub

       Friend Sub SaveRun()
           _Run.Save()
       End Sub

       Public Sub OnListItemSelected(runSpec As Business.Valsavik.Analysis.IAnalysisRunSpecification)

           Dim dlg As Form = New Form
           Using busy As New StatusBusy(String.Format("Editing Specification"), DirectCast(Controller.AppController.GetUISiteByName("MainStatusStripLabel"), ToolStripStatusLabel))
               Dim aform As AnalysisRunEditSpecificationView = New AnalysisRunEditSpecificationView(Controller, runSpec)
               dlg.Width = aform.Width + (dlg.Width - dlg.ClientRectangle.Width)
               dlg.Height = aform.Height + (dlg.Height - dlg.ClientRectangle.Height)
               dlg.MinimumSize = New System.Drawing.Size(aform.Width + (dlg.Width - dlg.ClientRectangle.Width), aform.Height + (dlg.Height - dlg.ClientRectangle.Height))
               dlg.StartPosition = FormStartPosition.CenterScreen
               dlg.ShowInTaskbar = False
               dlg.Text = String.Format("Run Specification - [Edit]")
               AddHandler dlg.FormClosing, AddressOf SpecificationEditViewFormClosing

               aform.Dock = DockStyle.Fill
               dlg.Controls.Add(aform)
           End Using
           dlg.ShowDialog()
           ' After ShowDialog, dlg.DialogResult holds the same value that ShowDialog returned. On
           ' cancel, Reset reverts the edits made to the existing specification.
           If dlg.DialogResult = DialogResult.Cancel Then 'If the user cancels the specification dialogue, reset it
               runSpec.Reset()
               _View.SpecificationsListLoad(_Run.AnalysisRunSpecificationsList)
           End If
           _View.SpecificationsListLoad(_Run.AnalysisRunSpecificationsList)
           RemoveHandler dlg.FormClosing, AddressOf SpecificationEditViewFormClosing
           dlg.Dispose()
       End Sub

       Public Sub OnSpecificationRemoveButtonClicked(aSpec As Business.Valsavik.Analysis.IAnalysisRunSpecification)

           ' The specification is removed by ID, and the list is redrawn from the run.
           _Run.AnalysisRunSpecificationsList.Remove(aSpec.ID)
           _View.SpecificationsListLoad(_Run.AnalysisRunSpecificationsList)

       End Sub

       Public Sub OnGrossButtonClicked()

           'Change the radiobutton selection on the interface and
           'the VolumeOption on the interface to 1 if the gross button is clicked
           _Run.VolumeOption = 1

       End Sub

       Public Sub OnNetButtonClicked()

           'Change the radiobutton selection on the interface and
           'the VolumeOption on the interface to 2 if the net button is clicked
           _Run.VolumeOption = 2

       End Sub

       Public Sub OnAllButtonClicked()

           'Change the radiobutton selection on the interface and
           'PlotSelectionBasis on the interface to 1 if the all button is clicked
           _Run.PlotSelectionBasis = 1

       End Sub

       Public Sub OnInclusiveButtonClicked()

           'Change the radiobutton selection on the interface and
           'PlotSelectionBasis on the interface to 2 if the inclusive button is clicked
           _Run.PlotSelectionBasis = 2

       End Sub

       Public Sub OnExclusiveButtonClicked()

           'Change the radiobutton selection on the interface and
           'PlotSelectionBasis on the interface to 3 if the exclusive button is clicked
           _Run.PlotSelectionBasis = 3

       End Sub

       ''' <summary>
       ''' Any VolumeOption other than 1, including an unset 0, selects Net.
       ''' </summary>
       Public Function GrossRadio() As Integer

           'Purpose of this function is to select which radiobutton to be checked
           '(Gross or Net) when the form opens and the VolumeOption is given.

           If _Run.VolumeOption = 1 Then
               Return 1
           Else
               Return 2
           End If

       End Function

       ''' <summary>
       ''' Any PlotSelectionBasis other than 1 or 2, including an unset 0, selects Exclusive.
       ''' </summary>
       Public Function AllRadio() As Integer

           'Purpose of this function is to select which radiobutton to be checked (All or Inclusive or
           'Exclusive) when the form opens and a PlotSelectionBasis is given.

           If _Run.PlotSelectionBasis = 1 Then
               Return 1
           ElseIf _Run.PlotSelectionBasis = 2 Then
               Return 2
           Else
               Return 3
           End If

       End Function

       ''' <summary>
       ''' Values 1 and 1 match the Gross and All buttons.
       ''' </summary>
       Public Sub NewRun()

           _Run.VolumeOption = 1 'by default set volume option to gross
           _Run.PlotSelectionBasis = 1 'by default make selection basis all

       End Sub

   End Class
