' Shows the CFI processing panel: the user picks plots and processing steps here, and the work is
' handed to a CFIProcessingPresenter that the constructor creates. The presenter's ProcessMethod
' chooses between two modes. Under NewMethod, each tree node carries its IProcessStep in Tag, and
' every check change is reported to the presenter at once. Under OldMethod, a fixed tree of twenty
' steps is used, and its checks are kept in a Boolean array indexed by node position, which is
' passed along with the selected plots when processing starts.
Imports Quarara.Business.Valsavik.Inventory

Public Class CFIProcessingView
    Inherits Core.UI.WinForms.ViewBase

    Private Const _PanelLabel As String = "Processing"
    Private Const ROOTNAME = "Root"
    Private Const ROOTDESCRIPTION = "Processing Steps"

    ''' <summary>
    ''' Set in the constructor; GetIdValue reads through it, so it must not be called before
    ''' construction finishes.
    ''' </summary>
    Dim _Presenter As CFIProcessingPresenter = Nothing
    ''' <summary>
    ''' The bound is the top index, so this holds 20 flags, indexes 0 to 19. It is used only when
    ''' ProcessMethod is OldMethod.
    ''' </summary>
    Dim _ProcessesChecked(19) As Boolean

#Region " Constructors "

    Public Sub New(ByVal controller As Core.UI.IModuleController)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent, so the designer controls already exist when the
        ' presenter receives this view.
        _Presenter = New CFIProcessingPresenter(controller, Me)
    End Sub

#End Region

#Region " Public Properties "

    Public Overrides ReadOnly Property ViewTitle() As String
        Get
            ViewTitle = _PanelLabel
        End Get
    End Property

#End Region

#Region " Public Methods "

    Protected Overrides Function GetIdValue() As Object
        ' The view has no identity of its own; the presenter's fixed value is used instead.
        GetIdValue = _Presenter.GetIdValue()
    End Function

    Public Overrides Sub CloseView()
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

    Public ReadOnly Property CalculateHarvestGrowth As Boolean
        Get
            Return CheckBoxHarvestGrowth.Checked
        End Get
    End Property

    ''' <summary>
    ''' UpdatePanel is called last, so the panel refreshes only after its source, value member and
    ''' display member are all set.
    ''' </summary>
    Friend Sub SetPlotListInformation(ByVal plotlist As IPlotNumberList, ByVal listvaluemember As String, ByVal listdisplaymember As String)

        PlotListSelectorPanel.SourceListDataSource = plotlist
        PlotListSelectorPanel.UseAutoComplete = True
        PlotListSelectorPanel.ValueMember = listvaluemember
        PlotListSelectorPanel.DisplayMember = listdisplaymember
        PlotListSelectorPanel.UpdatePanel()

    End Sub

    ''' <summary>
    ''' NewMethod tree. Each child node keeps its IProcessStep in Tag, and
    ''' ProcessStepTreeView_AfterCheck reads that Tag back. BeginUpdate and EndUpdate hold off
    ''' repainting while the tree is rebuilt. An empty list leaves only the root node.
    ''' </summary>
    Friend Sub FillProcessStepTreeView(ByVal processStepList As IList(Of IProcessStep))

        ProcessStepTreeView.BeginUpdate()

        Dim childnode As TreeNode

        ProcessStepTreeView.Nodes.Clear()
        Dim rootnode As TreeNode = ProcessStepTreeView.Nodes.Add(ROOTNAME, ROOTDESCRIPTION)

        For Each pstep As IProcessStep In processStepList
            childnode = rootnode.Nodes.Add(pstep.Name)
            childnode.ToolTipText = pstep.Description
            childnode.Tag = pstep
        Next

        rootnode.Expand()
        ProcessStepTreeView.EndUpdate()

    End Sub

    ''' <summary>
    ''' OldMethod tree. No Tag is set, so in NewMethod mode AfterCheck would ignore these nodes. The
    ''' order of the nodes is what ties them to _ProcessesChecked.
    ''' </summary>
    Public Sub FillProcessStepTreeView()

        Dim step1, step2, step3, step4, step5, step6, step7, step8,
            step9, step10, step11, step12, step13, step14, step15,
            step16, step17, step18, step19, step20 As TreeNode

        ProcessStepTreeView.Nodes.Clear()
        Dim rootnode As TreeNode = ProcessStepTreeView.Nodes.Add(ROOTNAME, ROOTDESCRIPTION)

        step1 = New TreeNode("Clear All Computations")
        step2 = New TreeNode("Populate DBH")
        step3 = New TreeNode("Set Per Acre Expansion")
        step4 = New TreeNode("Set Calculate Defects")
        step5 = New TreeNode("Calculate Total Tree Heights")
        step6 = New TreeNode("Calculate Board Heights")
        step7 = New TreeNode("Calculate Cubic Heights")
        step8 = New TreeNode("Calculate Form Class")
        step9 = New TreeNode("Calculate SDI")
        step10 = New TreeNode("Normalize Data")
        step11 = New TreeNode("Calculate Top Diameter Inside Bark")
        step12 = New TreeNode("Calculate Tree Volume")
        step13 = New TreeNode("Calculate Site Index")
        step14 = New TreeNode("Populate Regen Data")
        step15 = New TreeNode("Calculate Fuels")
        step16 = New TreeNode("Calculate Plot Summaries")
        step17 = New TreeNode("Generate CFI App Data Files")
        step18 = New TreeNode("Generate FVSdb")
        step19 = New TreeNode("Generate LANDFIRE db")
        step20 = New TreeNode("Calculate All Tree Fields")

        ' The order of this array fixes each child's Index. For example, "Calculate SDI" is the
        ' ninth entry, so its Index is 8 and its check is stored in _ProcessesChecked(8).
        ' Reordering these steps changes which flag each step sets.
        rootnode.Nodes.AddRange(New TreeNode() {step1, step2, step3, step4, step5, step6, step7, step8,
                                             step9, step10, step11, step12, step13, step14, step15,
                                                step16, step17, step18, step19, step20})


        rootnode.Expand()

    End Sub


    ''' <summary>
    ''' Only the stored flags are cleared to False; the check marks shown in the tree are not
    ''' touched here.
    ''' </summary>
    Friend Sub ResetProcessesCheckedArray()
        Dim index As Integer

        For index = 0 To 19
            _ProcessesChecked(index) = False
        Next

    End Sub

    Public Sub SetLogInfo(ByVal logText As String)
        LogInfoTextBox.Text = logText
    End Sub

    Public Sub ClearLogInformation()
        LogInfoTextBox.Text = String.Empty
    End Sub

    Public Sub AddLogInformation(ByVal logText As String)
        ' AppendText adds the text exactly as given, with no line break, so callers supply their
        ' own separators.
        LogInfoTextBox.AppendText(logText)
    End Sub

#End Region

#Region " Event Procedures "

    ''' <summary>
    ''' Any ProcessMethod value other than these two matches no Case, and the click does nothing.
    ''' </summary>
    Private Sub ProcessButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProcessButton.Click

        Select Case _Presenter.ProcessMethod
            Case ProcessMethodEnum.NewMethod
                _Presenter.OnProcessButtonPressed(PlotListSelectorPanel.SelectedList)
            Case ProcessMethodEnum.OldMethod
                _Presenter.OnProcessButtonPressed(PlotListSelectorPanel.SelectedList, _ProcessesChecked)
        End Select

    End Sub

    ''' <summary>
    ''' Same dispatch as ProcessButton_Click, so both buttons start identical work.
    ''' </summary>
    Private Sub ProcessToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProcessToolStripButton.Click

        Select Case _Presenter.ProcessMethod
            Case ProcessMethodEnum.NewMethod
                _Presenter.OnProcessButtonPressed(PlotListSelectorPanel.SelectedList)
            Case ProcessMethodEnum.OldMethod
                _Presenter.OnProcessButtonPressed(PlotListSelectorPanel.SelectedList, _ProcessesChecked)
        End Select

    End Sub

    Private Sub ImportASCIIToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportASCIIToolStripButton.Click

        _Presenter.OnImportASCIIButtonPressed()

    End Sub

    Private Sub ProcessStepTreeView_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles ProcessStepTreeView.AfterCheck

        Select Case _Presenter.ProcessMethod
            Case ProcessMethodEnum.NewMethod
                ' The root node carries no step, so checking it selects none.
                If e.Node.Tag IsNot Nothing Then _Presenter.OnProcessStepCheckChanged(CType(e.Node.Tag, IProcessStep))
            Case ProcessMethodEnum.OldMethod
                ' The root node has no parent, so this test keeps it from writing a flag. A
                ' child's Index is its position under the root, 0 to 19, which stays inside the
                ' 20-slot array.
                If e.Node.Parent IsNot Nothing Then
                    _ProcessesChecked(e.Node.Index) = e.Node.Checked
                End If
        End Select

    End Sub

#End Region

End Class
