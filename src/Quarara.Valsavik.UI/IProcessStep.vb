' A processing step that works through plots, trees and regen records. While it runs, it reports
' progress through item counts and exposes the plot, tree and regen currently being handled. It
' raises StepProcessing and keeps a list of antecedent steps it depends on.
Imports Quarara.Business.Valsavik.Inventory

Public Interface IProcessStep
    Event StepProcessing As EventHandler(Of ProcessEventArgs)

    ReadOnly Property Name As String
    ReadOnly Property Description As String
    ReadOnly Property ProcessIndex As Short
    ReadOnly Property Antecedents As IList(Of IProcessStep)
    ReadOnly Property CurrentPlot As IPlot
    ReadOnly Property CurrentTree As ITree
    ReadOnly Property TreeCount As Integer
    ReadOnly Property ProcessedTreeCount As Integer
    ReadOnly Property CurrentRegen As IRegen
    ReadOnly Property RegenCount As Integer
    ReadOnly Property ItemCount As Integer
    ReadOnly Property ProcessedRegenCount As Integer
    ReadOnly Property ProcessedItemCount As Integer

    ''' <summary>
    ''' Adds the given step to the Antecedents list of this step.
    ''' </summary>
    Sub RegisterAntecedent(ByVal processstep As IProcessStep)
    Sub Process()
End Interface
