' Provides the analysis panel's WinForms view: it shows a list of analysis runs and a list of run
' documents, and passes user actions to a CFIAnalysisPresenter. The constructor builds the
' presenter, handing it the controller and this view. Each run row keeps its IAnalysisRunListItem
' in Tag, and the handlers cast it back before calling the presenter. The edit, run and copy
' buttons act only when exactly one run is selected. Delete accepts one or several selected runs
' after the user confirms.
Imports Quarara.Business.Valsavik
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms
Imports Quarara.Business.Valsavik.Analysis
Imports Quarara.Business.Valsavik.Plotting

Public Class CFIAnalysisView

    Inherits ViewBase
    ''' <summary>
    ''' Kept so the run handler can reach the application controller's status strip site.
    ''' </summary>
    Private _Controller As IModuleController

#Region "IView Members"
    Const _PanelLabel As String = "Analysis"


    Private _Presenter As CFIAnalysisPresenter = Nothing

    
#End Region

    Public Overrides ReadOnly Property ViewTitle As String
        Get
            Return _PanelLabel
        End Get
    End Property

    Protected Overrides Function GetIdValue() As Object
        ' Relies on _Presenter, which is assigned only in the constructor.
        Return _Presenter.GetIdValue()
    End Function

    Public Sub New(controller As IModuleController)
        MyBase.New()

        InitializeComponent()
        Me._Controller = controller

        ' Created after InitializeComponent, so the list controls already exist when the presenter
        ' receives this view.
        _Presenter = New CFIAnalysisPresenter(controller, Me)
    End Sub

    Public Overrides Sub CloseView()
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

    Public Sub FillAnalysisRunList(runlist As IAnalysisRuns)
        ' Clearing first makes each call replace the rows instead of appending to them.
        AnalysisRunListView.Items.Clear()

        For Each anARun As IAnalysisRunListItem In runlist
            Dim newItem As ListViewItem = New ListViewItem(anARun.Title)
            newItem.SubItems.Add(anARun.Description)
            ' Storing the run object lets every handler recover it from the selected row without a
            ' separate lookup.
            newItem.Tag = anARun
            AnalysisRunListView.Items.Add(newItem)
        Next
    End Sub

    Public Sub FillRunDocumentsList(fileList As IList(Of String))
        RunDocumentsListView.Items.Clear()

        For Each s As String In fileList
            ' Each string becomes the item's text, and a double-click later passes that text to
            ' OnViewPrintFile.
            RunDocumentsListView.Items.Add(s)
        Next
    End Sub

    Private Sub AnalysisRunListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AnalysisRunListView.SelectedIndexChanged
        ' SelectionChanged also fires when the selection is emptied, so rows are read only when at
        ' least one is selected.
        If DirectCast(sender, ListView).SelectedItems.Count > 0 Then
            _Presenter.OnListItemSelected(DirectCast(DirectCast(sender, ListView).SelectedItems(0).Tag, IAnalysisRunListItem))
        End If
    End Sub

    Private Sub AnalysisRunView_DoubleClick(sender As Object, e As EventArgs) Handles AnalysisRunListView.DoubleClick
        If DirectCast(sender, ListView).SelectedItems.Count > 0 Then
            ' A double-click edits only the first selected row, even when several rows are
            ' selected.
            _Presenter.OnEditExistingRun(DirectCast(DirectCast(sender, ListView).SelectedItems(0).Tag, IAnalysisRunListItem))
        End If
    End Sub

    Private Sub EditRunToolStripButton_Click(sender As Object, e As EventArgs) Handles EditRunToolStripButton.Click
        ' Zero and several selections each show their own message, and only a single selection
        ' reaches the presenter.
        If AnalysisRunListView.SelectedItems.Count = 0 Then
            MessageBox.Show("Must pick an analysis run to edit.", "Editing Analysis Run: Error", MessageBoxButtons.OK)
        ElseIf AnalysisRunListView.SelectedItems.Count > 1 Then
            MessageBox.Show("Can only edit 1 analysis run at a time.", "Editing Analysis Run: Error", MessageBoxButtons.OK)
        ElseIf AnalysisRunListView.SelectedItems.Count = 1 Then
            _Presenter.OnEditExistingRun(DirectCast(AnalysisRunListView.SelectedItems(0).Tag, IAnalysisRunListItem))
        End If

    End Sub

    Private Sub AddRunToolStripButton_Click(sender As Object, e As EventArgs) Handles AddRunToolStripButton.Click
        _Presenter.OnAddNewRun()
    End Sub

    Private Sub DeleteToolStripButton_Click(sender As Object, e As EventArgs) Handles DeleteToolStripButton.Click
        Dim toPrompt As String = String.Empty
        Dim toUpdate As String = String.Empty
        Dim toCaption As String = "Removing Analysis Run"

        ' Selecting one row shows a prompt that names the run, while selecting several shows a
        ' prompt with the count.
        If AnalysisRunListView.SelectedItems.Count() > 0 Then
            If AnalysisRunListView.SelectedItems.Count() = 1 Then
                If AnalysisRunListView.SelectedItems(0).Selected = True Then
                    toPrompt = String.Format("Remove analysis run: {0}?", DirectCast(AnalysisRunListView.SelectedItems(0).Tag, IAnalysisRunListItem).Title)
                End If
                Dim Ans = MessageBox.Show(toPrompt, toCaption, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                If Ans = DialogResult.OK Then
                    ' Runs only after the user presses OK, and Cancel leaves the list unchanged.
                    RemoveAnalysisRun(AnalysisRunListView.SelectedItems(0))
                End If
            Else
                toPrompt = String.Format("Remove the {0} selected runs?", AnalysisRunListView.SelectedItems.Count())
                Dim Ans = MessageBox.Show(toPrompt, toCaption, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                If Ans = DialogResult.OK Then
                    ' Loops from the end because each removal also drops the row from
                    ' SelectedItems; with three selected, indices 2, 1 and 0 remain valid in turn.
                    For i As Integer = AnalysisRunListView.SelectedItems.Count - 1 To 0 Step -1
                        RemoveAnalysisRun(AnalysisRunListView.SelectedItems(i))
                    Next
                End If
            End If
        Else
            MessageBox.Show("Please select an analysis run to remove.", "Analysis Run Removal: Error")
        End If
    End Sub

    Private Sub RunFTNToolStripButton_Click(sender As Object, e As EventArgs) Handles RunFTNToolStripButton.Click
        If AnalysisRunListView.SelectedItems.Count = 0 Then
            MessageBox.Show("Must pick an analysis run process.", "Run Analysis Run: Error", MessageBoxButtons.OK)
        ElseIf AnalysisRunListView.SelectedItems.Count > 1 Then
            MessageBox.Show("Can only run 1 analysis run at a time.", "Run Analysis Run: Error", MessageBoxButtons.OK)
        ElseIf AnalysisRunListView.SelectedItems.Count = 1 Then
            Dim runID As String = DirectCast(AnalysisRunListView.SelectedItems(0).Tag, IAnalysisRunListItem).RunID.ToString()
            ' Shows the run's title and description on the MainStatusStripLabel site while the
            ' plot is written, and the Using block disposes the StatusBusy when PlotWriter returns
            ' or throws.
            Using New StatusBusy(String.Format("Running Analysis {0}: {1}...", DirectCast(AnalysisRunListView.SelectedItems(0).Tag, IAnalysisRunListItem).Title, DirectCast(AnalysisRunListView.SelectedItems(0).Tag, IAnalysisRunListItem).Description), _Controller.AppController.GetUISiteByName("MainStatusStripLabel"))
                _Presenter.PlotWriter(DirectCast(AnalysisRunListView.SelectedItems(0).Tag, IAnalysisRunListItem).RunID)
            End Using
        End If
    End Sub

    Private Sub RemoveAnalysisRun(listItem As ListViewItem)
        ' The row is removed from the list before the presenter is told, and the run is still read
        ' from listItem.Tag after removal.
        AnalysisRunListView.Items.Remove(listItem)
        _Presenter.OnDeleteExistingRun(DirectCast(listItem.Tag, IAnalysisRunListItem))
    End Sub

    Private Sub RunDocumentsListView_DoubleClick(sender As Object, e As EventArgs) Handles RunDocumentsListView.DoubleClick
        If RunDocumentsListView.SelectedItems.Count > 0 Then
            ' Only the first selected document is opened.
            _Presenter.OnViewPrintFile(RunDocumentsListView.SelectedItems(0).Text)
        End If
    End Sub

    Private Sub CopyAnalysisRunToolStripButton_Click(sender As Object, e As EventArgs) Handles CopyAnalysisRunToolStripButton.Click
        ' Uses the same single-selection rule as edit and run before the run is cloned.
        If AnalysisRunListView.SelectedItems.Count = 0 Then
            MessageBox.Show("Must pick an analysis run process.", "Copy Analysis Run: Error", MessageBoxButtons.OK)
        ElseIf AnalysisRunListView.SelectedItems.Count > 1 Then
            MessageBox.Show("Can only copy 1 analysis run at a time.", "Copy Analysis Run: Error", MessageBoxButtons.OK)
        ElseIf AnalysisRunListView.SelectedItems.Count = 1 Then
            _Presenter.OnCloneExistingRun(DirectCast(AnalysisRunListView.SelectedItems(0).Tag, IAnalysisRunListItem))
        End If
    End Sub
End Class
