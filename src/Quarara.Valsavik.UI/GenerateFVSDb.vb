' Writes FVS database rows for the current plot, its trees and its regeneration items, logging to
' a text report opened over the controller's output file. Process runs the prerequisite steps and
' hands the plot to FVSDeletePlot. It then reads the initialization arrays once with
' ReadFVSInitialization and passes those same arrays, with hadTreeData, hadReg and the company
' prefix, to the stand, tree and regen generators. Each phase opens its own OleDb connection. Once
' the report is open, a Finally block closes it whatever happens afterwards.
Imports System.Data.OleDb
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Core
Public Class GenerateFVSDb
    Inherits ProcessingStepBase

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Generate FVSDb"
        End Get
    End Property

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Generate FVS Db data."
        End Get
    End Property


    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            Return 20
        End Get
    End Property

    '*****************Generate FVS databases  ******************
    Public Sub New(ByVal controller As Quarara.Core.UI.IModuleController, ByVal processor As IProcessor)
        MyBase.New(controller, processor)
    End Sub

    Public Overrides Sub Process()
        Dim report As VALSAVIKTextReport = Nothing
        ' The arrays are sized here and passed to ReadFVSInitialization before any generator uses
        ' them. FVSVarSeg is declared with upper bounds of -1, so it starts with no elements in
        ' either dimension.
        Dim FVSItems(4, 66, 9) As String
        Dim FVSParms(20, 3) As String
        Dim FVSVarSeg(-1, -1) As String
        Dim hadTreeData = 0
        Dim hadReg = 0
        ' Company prefix: the first two characters of the project reservation code, or fewer if
        ' the code is shorter.
        Dim compId As String = Mid(CType(Controller, IVALSAVIKController).ProjectReservationCode, 1, 2)
        ' Prerequisite steps run after compId is taken and before the report is opened.
        MyBase.Process()
        Try
            ' The report overwrites the output file (append is False) in UTF-8. If construction
            ' throws, the Catch makes one more attempt. A second failure leaves Process before the
            ' Try/Finally that closes the report.
            report = New VALSAVIKTextReport(New System.IO.StreamWriter(CType(Controller, VALSAVIKController).OutputFile, False, System.Text.Encoding.UTF8), 80)
        Catch
            If report IsNot Nothing Then report.Close()
            report = New VALSAVIKTextReport(New System.IO.StreamWriter(CType(Controller, VALSAVIKController).OutputFile, False, System.Text.Encoding.UTF8), 80)
        End Try
        Try
        ' The plot goes to FVSDeletePlot wrapped in a one-item list, before any stand, tree or
        ' regen rows are generated.
        FVSDeletePlot(Controller, New List(Of IPlotNumberListItem) From {New PlotNumberListItem(CurrentPlot.PlotID, CurrentPlot.PlotNumber)}, report)
        Using cn = New System.Data.OleDb.OleDbConnection(CType(Controller, IVALSAVIKController).DBConnectionString)
            cn.Open()
            ' Must run before Gen_FVS_StandInit and both loops, which all receive the arrays and
            ' flags passed here.
            ReadFVSInitialization(cn, Controller, FVSItems, FVSParms, FVSVarSeg, hadTreeData, hadReg)
            Gen_FVS_StandInit(cn, Controller, CurrentPlot, hadTreeData, hadReg, compId, FVSItems, FVSParms, FVSVarSeg, report)
        End Using
        SetItemCount(CurrentPlot.PlotTrees.Count)
        OnStepProcessing()
        If ItemCount > 0 Then
            Using processList = Processor.GetTreeListForPlot(CurrentPlot)
                SetCurrentTree(processList.NextItem)
                ' One connection is shared by every tree in the loop rather than opened per tree.
                Using cn = New System.Data.OleDb.OleDbConnection(CType(Controller, IVALSAVIKController).DBConnectionString)
                    cn.Open()
                    While CurrentTree IsNot Nothing
                        If Processor.ProcessingCanceled Then Exit While
                        Gen_FVS_TreeInit(cn, Controller, Processor.TreeTracking, hadReg, CurrentPlot, CurrentTree, FVSItems, FVSParms, FVSVarSeg, report)
                        ' Each tree is saved right after its FVS rows are generated, so trees
                        ' handled before a cancel keep their saved state.
                        CurrentTree.Save()
                        IncrementProcessedItemCount()
                        SetCurrentTree(processList.NextItem)
                    End While
                End Using
                ClearProcessedItemDetail()
            End Using
        Else
            OnStepProcessing($"{Space(3)}Plot {CurrentPlot.PlotNumber.ToString()}: No Trees")
        End If
        ' Leaving here skips the regen phase, Gen_FVS_CreateTreeIndex and ClearProcessingDetail,
        ' though the Finally still closes the report.
        If Processor.ProcessingCanceled Then Exit Sub ' Premature exit
        SetItemCount(CurrentPlot.PlotRegen.Count)
        OnStepProcessing(String.Empty)
        If ItemCount > 0 Then
            Using processList = Processor.GetRegenListForPlot(CurrentPlot)
                SetCurrentRegen(processList.NextItem)
                Using cn = New System.Data.OleDb.OleDbConnection(CType(Controller, IVALSAVIKController).DBConnectionString)
                    cn.Open()
                    While CurrentRegen IsNot Nothing
                        If Processor.ProcessingCanceled Then Exit While
                        OnStepProcessing("Regen")
                        ' Only regen whose period number matches the current measurement period
                        ' produces rows. The rest are still counted as processed, so the processed
                        ' count can reach ItemCount.
                        If Processor.GetPeriodForYear(CurrentRegen.PeriodYear).Number.Equals(Processor.GetCurrentMeasurementPeriod.Number) Then
                            Gen_FVS_TreeInitRegen(cn, Controller, Processor.TreeTracking, CurrentPlot, CurrentRegen, FVSItems, FVSParms, report)
                        End If
                        IncrementProcessedItemCount()
                        SetCurrentRegen(processList.NextItem)
                    End While
                End Using
            End Using
            ClearProcessedItemDetail()
        Else
            OnStepProcessing($"{Space(3)}Plot {CurrentPlot.PlotNumber.ToString()}: No Regen")
        End If
        ' Runs after both phases even when the plot had no trees or no regen. It also runs after a
        ' cancel during the regen loop, because that cancel only exits the While.
        If True Then Gen_FVS_CreateTreeIndex(Controller)
        Finally
            report.Close()
        End Try
        ' Reached only when no exception escaped and the early cancel exit after the tree loop was
        ' not taken.
        ClearProcessingDetail()
    End Sub
End Class
