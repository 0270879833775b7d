' Reads per-period plot measurements stored as strings and turns them into typed values for
' processing. Each getter asks the plot for one named field of the given period year. An empty
' string or "-1" counts as absent and yields NoStatus or 0; any other text is converted to the
' target type. IsMeasuredInPeriod builds on the status getter to decide whether a plot counts as
' measured in that year.
Imports Quarara.Business.Valsavik.Inventory

Friend Module PlotProcessingExtensions

    ''' <summary>
    ''' Statuses that count as a measurement; any other status, including NoStatus, makes
    ''' IsMeasuredInPeriod return False.
    ''' </summary>
    Dim PlotStatusMeasuredCodes As IList(Of PlotMeasurementStatusType) = _
            New List(Of PlotMeasurementStatusType)({
                PlotMeasurementStatusType.Initial, PlotMeasurementStatusType.ReMeasure, PlotMeasurementStatusType.Reestablished})

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPlotMeasurementStatusForPeriod(plot As IPlot, periodYear As Integer) As PlotMeasurementStatusType
        ' The field is fetched again for each test and for the conversion, so all three calls must
        ' return the same text. Text such as "3" goes through CInt and is cast to the enum;
        ' non-numeric text raises an exception rather than falling back to NoStatus.
        If String.IsNullOrEmpty(plot.GetMeasurementForPeriod(periodYear, "PlotStatus")) OrElse
           plot.GetMeasurementForPeriod(periodYear, "PlotStatus").Equals("-1") Then
            Return PlotMeasurementStatusType.NoStatus
        Else
            Return CType(CInt(plot.GetMeasurementForPeriod(periodYear, "PlotStatus")), PlotMeasurementStatusType)
        End If
    End Function


    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSiteIndexSpeciesForPeriod(plot As IPlot, periodYear As Integer) As Short
        ' Zero doubles as the missing value, so callers cannot tell an absent site index species
        ' from a stored 0. The same empty-or-"-1" rule applies to the age and total height getters
        ' below, and values outside the Short range make CType throw.
        Dim sivalue As Short = 0
        If Not String.IsNullOrEmpty(plot.GetMeasurementForPeriod(periodYear, "SISpecies")) AndAlso
           Not plot.GetMeasurementForPeriod(periodYear, "SISpecies").Equals("-1") Then
            sivalue = CType(plot.GetMeasurementForPeriod(periodYear, "SISpecies"), Short)
        End If
        Return sivalue
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSiteIndexAgeForPeriod(plot As IPlot, periodYear As Integer) As Short
        Dim sivalue As Short = 0
        If Not String.IsNullOrEmpty(plot.GetMeasurementForPeriod(periodYear, "SIAge")) AndAlso
           Not plot.GetMeasurementForPeriod(periodYear, "SIAge").Equals("-1") Then
            sivalue = CType(plot.GetMeasurementForPeriod(periodYear, "SIAge"), Short)
        End If
        Return sivalue
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSiteIndexTotalHeightForPeriod(plot As IPlot, periodYear As Integer) As Short
        Dim sivalue As Short = 0
        If Not String.IsNullOrEmpty(plot.GetMeasurementForPeriod(periodYear, "SITotalHeight")) AndAlso
           Not plot.GetMeasurementForPeriod(periodYear, "SITotalHeight").Equals("-1") Then
            sivalue = CType(plot.GetMeasurementForPeriod(periodYear, "SITotalHeight"), Short)
        End If
        Return sivalue
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetGrowthMeasurementPeriodForPeriod(plot As IPlot, periodYear As Integer) As Integer
        Dim gmp As Integer = 0
        If Not String.IsNullOrEmpty(plot.GetMeasurementForPeriod(periodYear, "GMP")) AndAlso
           Not plot.GetMeasurementForPeriod(periodYear, "GMP").Equals("-1") Then
            ' Converted to Integer, unlike the Short site index getters, so values above 32767 are
            ' accepted; the last growing season getter below follows the same pattern.
            gmp = CType(plot.GetMeasurementForPeriod(periodYear, "GMP"), Integer)
        End If
        Return gmp
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetLastGrowingSeasonForPeriod(plot As IPlot, periodYear As Integer) As Integer
        Dim lgs As Integer = 0
        If Not String.IsNullOrEmpty(plot.GetMeasurementForPeriod(periodYear, "LastGrowingSeason")) AndAlso
           Not plot.GetMeasurementForPeriod(periodYear, "LastGrowingSeason").Equals("-1") Then
            lgs = CType(plot.GetMeasurementForPeriod(periodYear, "LastGrowingSeason"), Integer)
        End If
        Return lgs
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsMeasuredInPeriod(plot As IPlot, periodYear As Integer) As Boolean
        Return PlotStatusMeasuredCodes.Contains(GetPlotMeasurementStatusForPeriod(plot, periodYear))
    End Function
End Module
