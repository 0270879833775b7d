' Defect step for every tree on the current plot. Trees are pulled one at a time from the facade's
' tree calculation list. For each calculated period, the measured board-foot and cubic-foot defect
' is copied into the CalcBDFTDefect and CalcCUFTDefect fields, and then the tree is saved. The
' progress total comes from the plot's PlotTrees count, while the trees themselves come from the
' calculation list.
Imports Quarara.Core.UI
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Core

Public Class SetTreeDefects : Inherits ProcessingStepBase

#Region " Public Properties "

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Set Tree Defect"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Populate the defect information for all trees of specified plot(s)."
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessIndex() As Int16
        Get
            Return 6S
        End Get
    End Property

#End Region

#Region " Public Constructors "

    Public Sub New(ByVal controller As IModuleController, ByVal processor As IProcessor)
        MyBase.New(controller, processor)
    End Sub

#End Region

#Region " Public Methods "

    Public Overrides Sub Process()

        Dim facade As IValsavikBusinessFacade = CType(Controller, IVALSAVIKController).BusinessFacade

        Dim BDFTDefect As Single
        Dim CUFTDefect As Single

        MyBase.Process()

        SetItemCount(CurrentPlot.PlotTrees.Count)
        OnStepProcessing()

        If ItemCount = 0 Then
            OnStepProcessing(String.Format("{0}Plot {1}: No Trees",
                                           Space(3),
                                           CurrentPlot.PlotNumber.ToString()))
        Else

            ' The Using block disposes the list when the loop ends or when cancellation exits it.
            Using tcList As IProcessList = facade.GetTreeCalculationList(CurrentPlot.PlotKey)

                SetCurrentTree(CType(tcList.NextItem(), ITree))

                ' The walk ends when NextItem returns Nothing, and each tree is saved before the
                ' next one is fetched.
                While Not CurrentTree Is Nothing

                    If Processor.ProcessingCanceled Then
                        Exit While
                    End If

                    OnStepProcessing("Tree")

                    For Each k As Int32 In CurrentTree.CalculatedPeriods.Keys

                        BDFTDefect = 0F
                        CUFTDefect = 0F

                        If Processor.ProcessingCanceled Then
                            ' Leaving only the period loop still saves and counts the tree with
                            ' the periods done so far; the While check then stops before the next
                            ' tree.
                            Exit For
                        End If

                        BDFTDefect = CurrentTree.GetMeasuredBDFTDefectForPeriod(k)
                        CUFTDefect = CurrentTree.GetMeasuredCUFTDefectForPeriod(k)

                        ' Single.ToString uses the current culture, so 12.5 may be stored as
                        ' "12,5" on a system that uses a comma as the decimal separator.
                        CurrentTree.ChangeCalculatedField(k, "CalcBDFTDefect", BDFTDefect.ToString())
                        CurrentTree.ChangeCalculatedField(k, "CalcCUFTDefect", CUFTDefect.ToString())

                    Next

                    CurrentTree.Save()

                    IncrementProcessedItemCount()
                    SetCurrentTree(CType(tcList.NextItem(), ITree))

                End While

                ClearProcessedItemDetail()

            End Using

            ClearProcessingDetail()

        End If

    End Sub

#End Region

End Class
