' Computes a stand density index for each tree on the current plot and writes it into the tree's
' calculated fields as rounded text, once for every period the tree has calculated values. Process
' counts the plot's trees and pulls them one at a time from the processor's tree list. For each
' tree it picks the formula by plot type, then saves the tree and advances the processed count.
' Cancellation is checked before each tree and before each period.
Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik
Imports Quarara.Core.UI

Public Class CalculateSDI
    Inherits ProcessingStepBase

#Region "Constructors"

    Public Sub New(ByVal controller As IModuleController, ByVal processor As IProcessor)
        MyBase.New(controller, processor)

    End Sub

#End Region

#Region "Properties"

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Calculate SDI"
        End Get
    End Property


    Public Overrides ReadOnly Property Description As String
        Get
            Return "Calculate tree SDI."
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            Return 12
        End Get
    End Property

#End Region

#Region "Methods"

    Public Overrides Sub Process()
        MyBase.Process()

        ' initialize the counters
        Me.SetItemCount(Me.CurrentPlot.PlotTrees.Count)
        Me.OnStepProcessing()

        ' With no trees, the step reports the plot number indented by three spaces and returns
        ' before the list is opened, so ClearProcessingDetail does not run on this path.
        If Me.ItemCount = 0 Then
            ' there are no trees to process.
            Me.OnStepProcessing(String.Format("{0}Plot {1}: No Trees",
                                              Space(3),
                                              Me.CurrentPlot.PlotNumber.ToString))
            Exit Sub
        End If

        ' initialize the tree processing list
        Using treeList As IProcessList = Me.Processor.GetTreeListForPlot(Me.CurrentPlot)
            Me.SetCurrentTree(treeList.NextItem)

            While Not Me.CurrentTree Is Nothing
                ' A cancel seen here stops before the tree is touched. A cancel seen in the period
                ' loop only ends that loop, so the partly updated tree is still saved and counted
                ' before this check ends the walk.
                If Me.Processor.ProcessingCanceled Then
                    Exit While
                End If

                Me.OnStepProcessing("Tree")

                For Each period As Integer In Me.CurrentTree.CalculatedPeriods.Keys
                    If Me.Processor.ProcessingCanceled Then
                        Exit For
                    End If

                    Dim pa As Single = 0
                    Dim dbh As Single = 0
                    Dim ba As Single = 0
                    Dim sdi As Single = 0

                    ' get the values that we'll be using calculate the SDI
                    pa = Me.CurrentTree.GetCalculatedPerAcreExpansionForPeriod(period)
                    dbh = Me.CurrentTree.GetCalculatedDBHForPeriod(period)
                    ba = Me.CurrentTree.GetCalculatedBasalAreaForPeriod(period)

                    ' the SDI calculation varies between plot types, so figure out which it is
                    Select Case CType(Me.CurrentPlot.PlotTypeID, PlotType)
                        Case PlotType.FixedRadius
                            ' reineke SDI = (DBH in inches / 10) ^ 1.605
                            sdi = CSng((dbh / 10) ^ 1.605)
                        Case PlotType.VariableRadius
                            ' Math.Abs uses the magnitude of the expansion factor, so a negative
                            ' stored value still gives a positive index.
                            sdi = CSng((Math.Abs(pa) / ba) * dbh / 40.271703432545905)
                    End Select

                    Me.CurrentTree.ChangeCalculatedField(period, "CalcTreeSDI", Math.Round(sdi, 1).ToString)

                Next period

                ' Saving once per tree, after all its periods, persists that tree's changed fields
                ' together.
                Me.CurrentTree.Save()
                Me.IncrementProcessedItemCount()
                Me.SetCurrentTree(treeList.NextItem)
            End While

            Me.ClearProcessedTreeDetail()
        End Using

        Me.ClearProcessingDetail()

    End Sub

#End Region

End Class
