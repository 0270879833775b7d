''' <summary>
''' Computes a per-tree stand density index value for each calculated period from that period's
''' PerAcreExpansion, CalcDBH and CalcBA fields, and stores it as CalcTreeSDI.
''' </summary>
Public Module mod09_SDI
    Private site2
    Private ispc
    Private site1
    Private isi
    Private iRes As Short
    Private tht
    Private age As Single

    Private CalcSI As Double

    Sub Tree_StandDensityIndex(atree As Business.Valsavik.Inventory.ITree)

        Dim strTPA As String = "Per_Acre_Expansion"

        strTPA = "CalcTreeSDI"

        Dim sngPerAcreExpansion As Single
        Dim sngDBH As Single
        Dim sngTreeBA As Single
        Dim newValue As Single

        ' The inputs are declared outside the loop, so a period missing a field reuses the
        ' previous period's value, or 0 in the first period.
        For Each MeasurementID In atree.CalculatedPeriods.Keys

            strTPA = "PerAcreExpansion"
            If atree.CalculatedPeriods(MeasurementID).ContainsKey(strTPA) Then
                sngPerAcreExpansion = CSng(atree.CalculatedPeriods(MeasurementID)(strTPA))
            End If

            strTPA = "CalcDBH"
            If atree.CalculatedPeriods(MeasurementID).ContainsKey(strTPA) Then
                sngDBH = CSng(atree.CalculatedPeriods(MeasurementID)(strTPA))
            End If

            strTPA = "CalcBA"
            If atree.CalculatedPeriods(MeasurementID).ContainsKey(strTPA) Then
                sngTreeBA = CSng(atree.CalculatedPeriods(MeasurementID)(strTPA))
            End If

            ' Example for a negative expansion: DBH 20 gives 2^1.605 ≈ 3.04. In the other branch,
            ' a CalcBA of 0 divides Singles by zero, which yields Infinity or NaN rather than an
            ' error.
            If sngPerAcreExpansion < 0 Then
                newValue = (sngDBH / 10) ^ 1.605
            Else
                newValue = Math.Abs(sngPerAcreExpansion) / sngTreeBA * sngDBH / 40.271703432545905
            End If

            atree.ChangeCalculatedField(MeasurementID, "CalcTreeSDI", newValue.ToString)
        Next

    End Sub

End Module
