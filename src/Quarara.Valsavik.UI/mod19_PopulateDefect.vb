Option Explicit On
Option Strict On

Imports Quarara.Business.Valsavik
Imports System.Data.OleDb
Imports Quarara.Core.UI

Public Module mod19_PopulateDefect

    ''' <summary>
    ''' Walks the plot's measurements in key order and writes a growth period and last growing
    ''' season onto the following period's row. cn must already be open for ExecuteNonQuery to run.
    ''' </summary>
    Public Sub Calc_GMPLGS(ByVal cn As OleDbConnection, controller As IModuleController, aPlot As Inventory.IPlot, ByRef report As VALSAVIKTextReport)


        Dim j As Integer = -1
        Dim qry As String = ""

        Dim plotnum As String = aPlot.PlotNumber.ToString

        Dim ToumeyYear As Integer = 0
        j = -1

        For Each per_key In aPlot.Measurements.Keys

            Dim measure_date As Date
            Dim msrMonth As Integer
            Dim msrYear As Integer
            Dim flddate As String
            Dim tMonth As Integer
            Dim tYear As Integer

            ' j is the zero-based position of this measurement. The update pairs PeriodNumber j
            ' with j+1.
            j = j + 1
            flddate = "MeasurementDate"

            ' get the date
            If aPlot.Measurements(per_key).ContainsKey(flddate) Then
                If Not String.IsNullOrEmpty(aPlot.Measurements(per_key).Item(flddate)) Then
                    measure_date = CDate(aPlot.Measurements(per_key).Item(flddate))
                Else
                    ' CDate(Nothing) is Date.MinValue, which the next check treats as no date.
                    measure_date = CDate(Nothing)
                End If
            Else
                measure_date = CDate(Nothing)
            End If

            ' Set up for JUMS measurement dates
            If measure_date <> CDate(Nothing) Then
                msrMonth = Month(measure_date)
                msrYear = Year(measure_date)
            Else
                msrMonth = -1
                msrYear = -1
            End If

            ' JUMS measurements use year before.. that is the last full growing season before the measurement

            ' A measurement without a date is skipped: its row and ToumeyYear stay as they are.
            If msrMonth = -1 Then Continue For

            ' Check if measurement was before June 1, use year before as last growing season
            If (msrMonth <= 5) Then
                tYear = msrYear - 1
            Else
                tYear = msrYear
            End If

            ' get growth
            If j > 0 AndAlso ToumeyYear > 0 Then
                ' This is the years since the last dated measurement's season. For example,
                ' 2014 - 2009 = 5. ToumeyYear advances on every dated measurement.
                tMonth = tYear - ToumeyYear
            Else
                tMonth = 0
            End If
            ToumeyYear = tYear

            Using cmdx As OleDbCommand = cn.CreateCommand
                ' Rows change only when both periods already hold a LastGrowingSeason, so this
                ' never fills a null season.
                qry = "UPDATE (Plots INNER JOIN PlotMeasurements ON Plots.PlotKey = PlotMeasurements.PlotKey)        INNER JOIN PlotMeasurements AS PlotMeasurements_1 ON Plots.PlotKey = PlotMeasurements_1.PlotKey SET PlotMeasurements_1.GMP = " _
                      & tMonth.ToString & ",    PlotMeasurements_1.LastGrowingSeason = " _
                      & tYear.ToString & " WHERE PlotMeasurements.PeriodNumber=" _
                      & j.ToString & " AND       PlotMeasurements_1.PeriodNumber=" _
                      & (j + 1).ToString & "  AND       PlotMeasurements.LastGrowingSeason Is Not Null AND PlotMeasurements_1.LastGrowingSeason Is Not Null AND Plots.PlotNumber = ?" & ";"

                ' Any failure is caught and discarded, so the remaining periods are still
                ' processed.
                Try
                    With cmdx
                        .CommandText = qry
                        .Parameters.AddWithValue("?", plotnum)
                        .ExecuteNonQuery()
                    End With
                Catch ex As Exception
                End Try
            End Using

        Next

    End Sub

End Module
