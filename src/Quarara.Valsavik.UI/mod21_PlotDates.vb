' Works out, for each measurement of a plot, a field-season year from its stored date and the
' years elapsed since the previous measurement, filling local arrays.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI

Public Module mod21_PlotDates

    Public Sub SetPlotDates(ByVal controller As IModuleController, ByRef aplot As IPlot, ByVal intCurrentMeas As Integer, ByRef _report As VALSAVIKTextReport)
        Dim strMeasDate As String = ""

        Dim db = CType(controller, VALSAVIKController).BusinessFacade
        Dim currentMeasure = db.CurrentMeasurementPeriod.Number
        ' VB array bounds are inclusive, so each array holds currentMeasure + 1 slots; a plot with
        ' more measurements than that runs past the arrays.
        Dim dtMeas(currentMeasure) As String
        Dim intMeas(currentMeasure) As Integer
        Dim intInterval(currentMeasure) As Integer

        Dim intMeasIdx As Integer = -1
        ' The index follows the order of the dictionary keys, not the measurement numbers
        ' themselves.
        For Each intMeasure As Integer In aplot.Measurements.Keys
            intMeasIdx += 1
            strMeasDate = "MeasurementDate"

            If aplot.Measurements.Item(intMeasure).ContainsKey(strMeasDate) Then
                ' An empty date or the text "-1" is treated the same as a missing date.
                If Not String.IsNullOrEmpty(aplot.Measurements.Item(intMeasure).Item(strMeasDate)) And aplot.Measurements.Item(intMeasure).Item(strMeasDate) <> "-1" Then dtMeas(intMeasIdx) = aplot.Measurements.Item(intMeasure).Item(strMeasDate) Else dtMeas(intMeasIdx) = ""
            Else
                dtMeas(intMeasIdx) = ""
            End If

            If dtMeas(intMeasIdx) <> "" Then
                ' Dates before May count toward the previous year: 15 March 2009 gives 2008, while
                ' 1 June 2009 gives 2009. CDate parses with the current culture.
                If Month(CDate(dtMeas(intMeasIdx))) < 5 Then intMeas(intMeasIdx) = Year(CDate(dtMeas(intMeasIdx))) - 1 Else intMeas(intMeasIdx) = Year(CDate(dtMeas(intMeasIdx)))
                ' Index 0 always gets an interval of 0. For years 2004, 2009 and 2014 the
                ' intervals are 0, 5 and 5.
                If intMeasIdx > 0 Then intInterval(intMeasIdx) = CInt(intMeas(intMeasIdx)) - CInt(intMeas(intMeasIdx - 1)) Else intInterval(intMeasIdx) = 0
            Else
                ' A missing date yields year 0 and interval 0.
                intMeas(intMeasIdx) = 0
                intInterval(intMeasIdx) = 0
            End If
        Next
    End Sub

End Module
