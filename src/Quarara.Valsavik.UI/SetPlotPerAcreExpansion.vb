Imports Quarara.Business.Valsavik.Inventory
Public Class SetPlotPerAcreExpansion
    Inherits ProcessingStepBase

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Set Plot Per Acre Expansion"
        End Get
    End Property

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Populate the Per-Acre Expansion information for specified plot(s)."
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            Return 3
        End Get
    End Property


    Public Sub New(controller As Quarara.Core.UI.IModuleController, processor As IProcessor)
        MyBase.New(controller, processor)

    End Sub

    ''' <summary>
    ''' Runs the base step first, then walks the plot's measurement periods and sets the plot's
    ''' per-acre expansion once for each period.
    ''' </summary>
    Public Overrides Sub Process()

        MyBase.Process()
        ' Progress counts one item per measurement period.
        SetItemCount(CurrentPlot.Measurements.Keys.Count)
        OnStepProcessing()
        For Each mkey In CurrentPlot.Measurements.Keys
            ' A cancel stops the walk early, but the processing detail below is still cleared.
            If Processor.ProcessingCanceled Then Exit For
            OnStepProcessing("Measurement Period")
            If CurrentPlot.Measurements(mkey).Count > -1 Then _
                 CurrentPlot.PerAcreExpansion = CShort(Processor.PerAcreExpansionList(0S))
            IncrementProcessedItemCount()
        Next

        ClearProcessingDetail()

    End Sub
End Class
