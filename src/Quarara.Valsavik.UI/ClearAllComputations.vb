' Sets each calculated field of each tree in the current plot to "0", period by period, and saves
' each tree. It runs as a processing step: the base Process runs first, the item count comes from
' the plot's tree count, and trees are taken one at a time from the processor's list until none
' remain or processing is canceled.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Core

Public Class ClearAllComputations
  Inherits ProcessingStepBase

  Public Overrides ReadOnly Property Name As String
    Get
      Return "Clear All Computations"
    End Get
  End Property

  Public Overrides ReadOnly Property Description As String
    Get
      Return "Clear all computation values for all trees of specified plot(s)."
    End Get
  End Property

  Public Overrides ReadOnly Property ProcessIndex As Short
    Get
      Return 0
    End Get
  End Property

  Public Sub New(ByVal controller As Quarara.Core.UI.IModuleController, ByVal processor As IProcessor)
    MyBase.New(controller, processor)
  End Sub

  Public Overrides Sub Process()
    MyBase.Process()

    ' A count of zero selects the no-trees message below instead of the tree loop.
    SetItemCount(CurrentPlot.PlotTrees.Count)

    OnStepProcessing()

    If ItemCount = 0 Then
      'no trees
      OnStepProcessing(ProcessEventArgsMessage.Show, String.Format("{0}Plot {1}: No Trees", Space(3), CurrentPlot.PlotNumber.ToString()))
    Else
      ' The Using block disposes the tree list even when the loop ends early on cancel.
      Using _trees As IProcessList = Processor.GetTreeListForPlot(CurrentPlot)
        SetCurrentTree(_trees.NextItem)
        While CurrentTree IsNot Nothing
          'check user input
          If Processor.ProcessingCanceled Then Exit While

          'process tree
          OnStepProcessing("Tree")

          ' A cancel here stops the remaining periods, but the tree is still saved and counted
          ' before the While check exits.
          For Each _period In CurrentTree.CalculatedPeriods.Keys
            'clear the data
            If Processor.ProcessingCanceled Then Exit For
            Dim _calcData As Dictionary(Of String, String) = CurrentTree.CalculatedPeriods(_period)
            ' Fields are reached by position through ElementAt, so each step rescans the keys.
            For _calcField As Integer = 0 To _calcData.Keys.Count - 1
              Dim _fieldName As String = _calcData.Keys.ElementAt(_calcField)
              CurrentTree.ChangeCalculatedField(_period, _fieldName, "0")
            Next
          Next

          'save updates
          CurrentTree.Save()

          'increment processed item count
          Me.IncrementProcessedItemCount()

          'get next tree
          SetCurrentTree(_trees.NextItem)
        End While
        Me.ClearProcessedItemDetail()
      End Using
      ' Progress detail is cleared only in the branch that processed trees.
      ClearProcessingDetail()
    End If
  End Sub
End Class
