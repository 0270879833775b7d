' Base for processing steps: it holds the controller and processor a step uses, the plot, tree and
' regen being handled, and item counters that subclasses update while looping. Process runs each
' registered antecedent the processor has not yet recorded as completed, giving it this step's
' current plot and relaying its progress events indented by three spaces, so SetCurrentPlot must
' be called before Process. Derived steps here call MyBase.Process before their loops, then use
' SetItemCount, SetCurrentTree or SetCurrentRegen, IncrementProcessedItemCount and the Clear
' methods to report progress.
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI
Public MustInherit Class ProcessingStepBase
    Implements IProcessStep

    Private _ModuleController As IModuleController
    Private _Processor As IProcessor

    ''' <summary>
    ''' Steps that must run before this one, run by Process in registration order.
    ''' </summary>
    Private _Antecedents As List(Of IProcessStep)

    Private StepCurrentPlot As IPlot

    Private StepCurrentTree As ITree
    Private StepCurrentRegen As IRegen

    Private StepPlotCount As Integer
    Private StepTreeCount As Integer
    Private StepRegenCount As Integer
    Private StepItemCount As Integer

    Private StepProcessedPlotCount As Integer
    Private StepProcessedTreeCount As Integer
    Private StepProcessedRegenCount As Integer
    Private StepProcessedItemCount As Integer

    Protected Sub New(controller As IModuleController, processor As IProcessor)
        _Antecedents = New List(Of IProcessStep)
        _ModuleController = controller
        _Processor = processor
    End Sub

    Public Event StepProcessing As EventHandler(Of ProcessEventArgs) Implements IProcessStep.StepProcessing

    Public Overridable ReadOnly Property Antecedents As System.Collections.Generic.IList(Of IProcessStep) Implements IProcessStep.Antecedents
        Get
            Return _Antecedents
        End Get
    End Property


    Public Overridable ReadOnly Property CurrentPlot As IPlot Implements IProcessStep.CurrentPlot
        Get
            Return StepCurrentPlot
        End Get
    End Property


    Public Overridable ReadOnly Property CurrentTree As ITree Implements IProcessStep.CurrentTree
        Get
            Return StepCurrentTree
        End Get
    End Property

    Public Overridable ReadOnly Property CurrentRegen As IRegen Implements IProcessStep.CurrentRegen
        Get
            Return StepCurrentRegen
        End Get
    End Property


    Public Overridable ReadOnly Property TreeCount As Integer Implements IProcessStep.TreeCount
        Get
            Return StepTreeCount
        End Get
    End Property

    Public Overridable ReadOnly Property RegenCount As Integer Implements IProcessStep.RegenCount
        Get
            Return StepRegenCount
        End Get
    End Property

    Public Overridable ReadOnly Property ItemCount As Integer Implements IProcessStep.ItemCount
        Get
            Return StepItemCount
        End Get
    End Property

    Public Overridable ReadOnly Property ProcessedTreeCount As Integer Implements IProcessStep.ProcessedTreeCount
        Get
            Return StepProcessedTreeCount
        End Get
    End Property

    Public Overridable ReadOnly Property ProcessedRegenCount As Integer Implements IProcessStep.ProcessedRegenCount
        Get
            Return StepProcessedRegenCount
        End Get
    End Property

    Public Overridable ReadOnly Property ProcessedItemCount As Integer Implements IProcessStep.ProcessedItemCount
        Get
            Return StepProcessedItemCount
        End Get
    End Property

    Protected Overridable ReadOnly Property Controller As IModuleController
        Get
            Return _ModuleController
        End Get
    End Property

    Protected Overridable ReadOnly Property Processor As IProcessor
        Get
            Return _Processor
        End Get
    End Property


    Public Overridable Sub RegisterAntecedent(processstep As IProcessStep) Implements IProcessStep.RegisterAntecedent
        _Antecedents.Add(processstep)
    End Sub

    Public Overridable Sub Process() Implements IProcessStep.Process
        For Each antecedent In Antecedents
            ' ProcessesCompleted belongs to the shared processor, so an antecedent needed by
            ' several steps runs only once while that collection holds it.
            If Not Processor.ProcessesCompleted.Contains(antecedent) Then
                Dim antecedentHandler As New EventHandler(Of ProcessEventArgs)(
                    Sub(sender As Object, args As ProcessEventArgs)
                        RaiseEvent StepProcessing(sender, New ProcessEventArgs(args.Show, $"{Space(3)}{args.Message}"))
                    End Sub)
                AddHandler antecedent.StepProcessing, antecedentHandler
                ' Every antecedent must derive from ProcessingStepBase, or this cast throws. The
                ' antecedent works on this step's plot, so CurrentPlot must already be set.
                CType(antecedent, ProcessingStepBase).SetCurrentPlot(Me.CurrentPlot)
                Try
                    antecedent.Process()
                Catch e As Exception
                    ' Wraps the failure with the antecedent's name. The antecedent is then not
                    ' added to ProcessesCompleted, so a later Process call would run it again.
                    Throw New Exception($"{antecedent.Name} error", e)
                Finally
                    ' Detaching here stops a reused antecedent from relaying into this step's
                    ' listeners on later runs.
                    RemoveHandler antecedent.StepProcessing, antecedentHandler
                End Try
                ' Recorded only after a successful run.
                Processor.ProcessesCompleted.Add(antecedent)
            End If
        Next

    End Sub

    Public Overridable Sub SetCurrentPlot(plot As IPlot)
        StepCurrentPlot = plot
    End Sub

    Public Overridable Sub SetCurrentTree(tree As ITree)
        StepCurrentTree = tree
    End Sub

    Public Overridable Sub SetCurrentRegen(regen As IRegen)
        StepCurrentRegen = regen
    End Sub

    ''' <summary>
    ''' Also sets ItemCount, so the per-kind and generic totals stay equal.
    ''' </summary>
    Public Overridable Sub SetTreeCount(count As Integer)
        StepTreeCount = count
        StepItemCount = count
    End Sub

    Public Overridable Sub SetRegenCount(count As Integer)
        StepRegenCount = count
        StepItemCount = count
    End Sub

    Public Overridable Sub SetItemCount(count As Integer)
        StepItemCount = count
    End Sub

    ''' <summary>
    ''' Bumps the generic processed count too, matching SetTreeCount.
    ''' </summary>
    Public Overridable Sub IncrementProcessedTreeCount()
        StepProcessedTreeCount += 1
        StepProcessedItemCount += 1
    End Sub


    Public Overridable Sub IncrementProcessedRegenCount()
        StepProcessedRegenCount += 1
        StepProcessedItemCount += 1
    End Sub

    Public Overridable Sub IncrementProcessedItemCount()
        StepProcessedItemCount += 1
    End Sub

    ''' <summary>
    ''' Resets everything, including the current plot, so it ends a step's work on a plot. Calling
    ''' it before Process would hand antecedents Nothing as their plot.
    ''' </summary>
    Public Overridable Sub ClearProcessingDetail()
        StepCurrentPlot = Nothing
        StepCurrentTree = Nothing
        StepCurrentRegen = Nothing
        StepPlotCount = 0
        StepTreeCount = 0
        StepRegenCount = 0
        StepItemCount = 0
        StepProcessedPlotCount = 0
        StepProcessedTreeCount = 0
        StepProcessedRegenCount = 0
        StepProcessedItemCount = 0
    End Sub

    Public Overridable Sub ClearProcessedTreeDetail()
        StepCurrentTree = Nothing
        StepTreeCount = 0
        StepProcessedTreeCount = 0
        StepProcessedItemCount = 0
    End Sub

    Public Overridable Sub ClearProcessedRegenDetail()
        StepCurrentRegen = Nothing
        StepRegenCount = 0
        StepProcessedRegenCount = 0
        StepProcessedItemCount = 0
    End Sub

    ''' <summary>
    ''' Ends one item loop by clearing the current tree and regen and the generic counts. It keeps
    ''' the plot and the tree- and regen-specific counts, so a second loop can follow on the same
    ''' plot.
    ''' </summary>
    Public Overridable Sub ClearProcessedItemDetail()
        StepCurrentTree = Nothing
        StepCurrentRegen = Nothing
        StepItemCount = 0
        StepProcessedItemCount = 0
    End Sub

    ''' <summary>
    ''' Raises an empty, hidden message; the steps here call it right after SetItemCount.
    ''' </summary>
    Protected Overridable Sub OnStepProcessing()
        OnStepProcessing(ProcessEventArgsMessage.Hide, String.Empty)
    End Sub

    Protected Overridable Sub OnStepProcessing(message As String)
        OnStepProcessing(ProcessEventArgsMessage.Hide, message)
    End Sub

    Protected Overridable Sub OnStepProcessing(show As ProcessEventArgsMessage, message As String)
        RaiseEvent StepProcessing(Me, New ProcessEventArgs(show, message))
    End Sub

    #Region "Abstract/MustOverride members"
    Public MustOverride ReadOnly Property Name As String Implements IProcessStep.Name
    Public MustOverride ReadOnly Property Description As String Implements IProcessStep.Description
    Public MustOverride ReadOnly Property ProcessIndex As Short Implements IProcessStep.ProcessIndex


    #End Region

End Class
