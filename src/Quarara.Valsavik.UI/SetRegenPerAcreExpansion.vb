' Per-acre expansion step for regeneration records on the current plot. Each regen listed on the
' plot is loaded through the business facade. Its MinorPlot log element picks an entry from the
' processor's PerAcreExpansionList. That value is written into the regen's PerAcreExpansion calc
' element, and the regen is saved. Progress goes through the base class counters, and the
' processor's cancel flag is checked before each regen.
Imports Quarara.Core.UI
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory

Public Class SetRegenPerAcreExpansion : Inherits ProcessingStepBase

#Region " Public Properties "

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Set Regen Per Acre Expansion"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Populate the Per-Acre Expansion information for specified regen item(s)."
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessIndex() As Int16
        Get
            ' Index 5 falls between SetTreePerAcreExpansion (4) and SetTreeDefects (6).
            Return 5S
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

        Dim regenList As New List(Of IRegen)
        ' Declared outside the loop, so a regen without a MinorPlot element reuses the previous
        ' regen's value, or 0 for the first regen.
        Dim minorPlot As Int16

        MyBase.Process()

        SetItemCount(CurrentPlot.PlotRegen.Count)
        OnStepProcessing()

        If ItemCount = 0 Then
            OnStepProcessing(String.Format("{0}Plot {1}: No Regen",
                                           Space(3),
                                           CurrentPlot.PlotNumber.ToString()))
        Else


            For Each regen As IPlotRegenListItem In CurrentPlot.PlotRegen

                If Processor.ProcessingCanceled Then
                    Exit For
                End If

                SetCurrentRegen(facade.GetRegen(regen.RegenKey))
                OnStepProcessing("Regen")

                If CurrentRegen.LogElements.ContainsKey("MinorPlot") Then

                    minorPlot = CType(CurrentRegen.LogElements("MinorPlot"), Int16)
                    ' Negative minor plots are clamped, so -1 becomes 0 and reads the expansion
                    ' stored under key 0.
                    If minorPlot < 0S Then minorPlot = 0S

                End If

                ' A minor plot that has no expansion leaves the element unchanged.
                If CurrentRegen.CalcElements.ContainsKey("PerAcreExpansion") AndAlso Processor.PerAcreExpansionList.ContainsKey(minorPlot) Then

                    CurrentRegen.ChangeCalcElement("PerAcreExpansion", Processor.PerAcreExpansionList(minorPlot).ToString())

                End If

                ' The regen is saved and counted even when no element changed.
                CurrentRegen.Save()
                IncrementProcessedItemCount()

            Next

            ClearProcessingDetail()

        End If

    End Sub

#End Region

End Class
