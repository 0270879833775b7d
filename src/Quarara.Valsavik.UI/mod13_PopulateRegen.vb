Imports System.Data.OleDb
Imports System.Globalization
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Entities

Public Module mod13_PopulateRegen
    Public Sub PopulateRegeneration(controller As Quarara.Core.UI.IModuleController, aplot As Inventory.IPlot, regenitem As Inventory.IRegen, PerAcreExpansion As Single())
        ' Defaults to 1 when the log has no MinorPlot entry.
        Dim i As Integer = 1
        Dim key As String
        Dim DBH, BA, RegenSDI, BAFactor As Single
        DBH = 0
        BA = 0
        RegenSDI = 0

        key = "MinorPlot"
        If regenitem.LogElements.ContainsKey(key) Then
            i = regenitem.LogElements(key)
        End If
        Dim ExpFac As Single = regenitem.CalcElements("PerAcreExpansion")

        key = "IDBH"
        If regenitem.LogElements.ContainsKey(key) Then
            If (Not String.IsNullOrEmpty(regenitem.LogElements(key)) AndAlso CSng(regenitem.LogElements(key)) > -1) Then
                ' IDBH is stored in tenths, so 45 gives a DBH of 4.5. An empty or negative value
                ' leaves DBH and BA at zero. CSng accepts fractions but CInt rounds them, so
                ' "45.6" becomes 4.6.
                DBH = CInt(regenitem.LogElements(key)) * 0.1
                ' Basal area from diameter: 4.5 gives 0.005454 * 20.25 = 0.110.
                BA = Math.Round(0.005454 * DBH ^ 2, 3)
            Else
                DBH = 0
                BA = 0
            End If
        End If
        ' SDI is computed only for a positive DBH; the second form divides by BA, which rounds to 0
        ' for a DBH of 0.3 or less, so it also needs a positive BA. Otherwise it is written as 0.
        If DBH > 0 Then
            If ExpFac < 0 Then
                RegenSDI = Math.Abs(ExpFac) * DBH / (10 ^ 1.605)
            ElseIf BA > 0 Then
                RegenSDI = Math.Abs(ExpFac) / BA * DBH / (10 ^ 1.605)
            End If
        End If

        ' Numbers enter the SQL text through ToString with the invariant culture, so the decimal
        ' separator is always a point.
        Dim CmdCalc As String = ("UPDATE RegenMeasurements " _
                    & "       INNER JOIN RegenCalculations ON RegenMeasurements.MeasurementID = RegenCalculations.CalculationID " _
                    & "SET    RegenCalculations.CalculationID = [RegenMeasurements]![MeasurementID], " _
                    & "       RegenCalculations.RegenMeasKey = [RegenMeasurements]![RegenMeasKey], " _
                    & "       RegenCalculations.CalcDBH = " & DBH.ToString(CultureInfo.InvariantCulture) & ", " _
                    & "       RegenCalculations.CalcBA = " & BA.ToString(CultureInfo.InvariantCulture) & ", " _
                    & "       RegenCalculations.CalcRegenSDI = " & RegenSDI.ToString(CultureInfo.InvariantCulture) & " " _
                    & "WHERE  RegenCalculations.CalculationID= '{" & Replace(regenitem.LogElements("MeasurementID"), "'", "''") & "}'")

        Using CnCalc = New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
            CnCalc.Open()

            Using cmd As OleDbCommand = CnCalc.CreateCommand()
                With cmd
                    .CommandText = CmdCalc
                    .ExecuteNonQuery()
                End With
            End Using
        End Using
    End Sub
End Module
