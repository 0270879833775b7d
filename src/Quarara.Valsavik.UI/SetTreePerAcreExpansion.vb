' Per-acre expansion step for trees on the current plot. Each tree from the facade's tree
' calculation list is visited period by period. The period's MinorPlot measurement selects a value
' from the processor's PerAcreExpansionList, and that value replaces the period's PerAcreExpansion
' calculated field. Trees are saved one by one and counted toward progress, and the processor's
' cancel flag is checked both per tree and per period.
Imports Quarara.Core.UI
Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory

Public Class SetTreePerAcreExpansion : Inherits ProcessingStepBase

#Region " Public Properties "

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Set Tree Per Acre Expansion"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Populate the Per-Acre Expansion information for specified tree(s)."
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessIndex() As Int16
        Get
            ' Index 4 is the lowest of the three steps here, ahead of regen expansion (5) and
            ' defects (6).
            Return 4S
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
        ' Shared across periods and trees, so a period with no MinorPlot measurement keeps the
        ' last value read, or 0 before any value is read.
        Dim minorPlot As Int16

        MyBase.Process()

        SetItemCount(CurrentPlot.PlotTrees.Count)
        OnStepProcessing()

        If ItemCount = 0 Then
            OnStepProcessing(String.Format("{0}Plot {1}: No Trees",
                                           Space(3),
                                           CurrentPlot.PlotNumber.ToString()))
        Else

            Using tcList As IProcessList = facade.GetTreeCalculationList(CurrentPlot.PlotKey)

                SetCurrentTree(CType(tcList.NextItem(), ITree))

                While Not CurrentTree Is Nothing

                    If Processor.ProcessingCanceled Then
                        Exit While
                    End If

                    OnStepProcessing("Tree")

                    For Each k As Int32 In CurrentTree.CalculatedPeriods.Keys

                        If Processor.ProcessingCanceled Then
                            Exit For
                        End If

                        ' Each calculated period key k also indexes Measurements, so the minor
                        ' plot is read from the same period.
                        If CurrentTree.Measurements(k).ContainsKey("MinorPlot") Then

                            minorPlot = CType(CurrentTree.Measurements(k)("MinorPlot"), Int16)
                            ' A value of -3 is clamped to 0 and looked up under key 0.
                            If minorPlot < 0S Then minorPlot = 0S

                        End If

                        ' Periods without a PerAcreExpansion field, or with a minor plot that has
                        ' no expansion, are left unchanged.
                        If CurrentTree.CalculatedPeriods(k).ContainsKey("PerAcreExpansion") AndAlso Processor.PerAcreExpansionList.ContainsKey(minorPlot) Then
                            Dim perAcreExpansion As Single
                            ' Example: if the list maps 2 to 20, a period with MinorPlot 2 gets a
                            ' PerAcreExpansion of "20".
                            perAcreExpansion = Processor.PerAcreExpansionList(minorPlot)

                            CurrentTree.ChangeCalculatedField(k, "PerAcreExpansion", perAcreExpansion.ToString)

                        End If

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
