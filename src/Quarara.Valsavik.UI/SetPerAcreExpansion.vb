' A processing step whose Process raises one empty progress event, runs its registered antecedents
' through the base class, and then clears its plot, item and counter state. Any work it does comes
' from those antecedents.
Imports Quarara.Business.Valsavik.Inventory
Public Class SetPerAcreExpansion
    Inherits ProcessingStepBase

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Set Per Acre Expansion"
        End Get
    End Property

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Populate the Per-Acre Expansion information for specified plot(s), plot tree(s), and plot regen item(s)."
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            Return 2
        End Get
    End Property

    Public Sub New(controller As Quarara.Core.UI.IModuleController, processor As IProcessor)
        MyBase.New(controller, processor)
    End Sub

    Public Overrides Sub Process()

        OnStepProcessing()
        MyBase.Process()
        ClearProcessingDetail()

    End Sub
End Class
