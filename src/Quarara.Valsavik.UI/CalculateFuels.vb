' Calculates fuel loads for the current plot's transects by passing the controller, the plot and
' the current measurement period to Fuels_Calc_Transects. Progress messages report the clock time
' just before and just after the work.
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI
''' <summary>
''' Processing step 17. It computes the fuel loads of the plot's transects (mod14_CalcFuels) between
''' its start and end times.
''' </summary>
Public Class CalculateFuels
    Inherits ProcessingStepBase
#Region " Inherited Processing Step Properties "
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Calculate Fuels"
        End Get
    End Property
    Public Overrides ReadOnly Property Description As String
        Get
            Return "Calculate fuels data."
        End Get
    End Property
    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            Return 17
        End Get
    End Property
#End Region
#Region " Constructors "
    Public Sub New(controller As IModuleController, processor As CFIProcessor)
        MyBase.New(controller, processor)
    End Sub
#End Region
#Region " Step Processing "
    Public Overrides Sub Process()

        OnStepProcessing(String.Format("{0} start time: {1}", Name, Now.ToLongTimeString))

        MyBase.Process()
        ' The period is passed by its number, not by its year, and the last argument is passed as
        ' Nothing.
        Fuels_Calc_Transects(Controller, CurrentPlot, Processor.GetCurrentMeasurementPeriod.Number, Nothing)

        OnStepProcessing(String.Format("{0} end time: {1}", Name, Now.ToLongTimeString))

    End Sub
#End Region

End Class
