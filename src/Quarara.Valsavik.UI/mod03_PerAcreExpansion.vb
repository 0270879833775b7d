' Stores per-acre expansion factors on a tree's calculated periods, using the MinorPlot
' measurement as an index into the given array to pick each period's factor.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory

Public Module mod03_PerAcreExpansion

#Region "PerAcre_Plot"
    Public Sub PerAcre_Plot(ByVal PerAcreExpansion() As Single, ByVal aplot As IPlot, ByRef BadCalc As Boolean)
        Dim fieldName As String = "Per_Acre_Expansion"
    End Sub
#End Region

#Region "PerAcre_Tree"
    Public Sub PerAcre_Tree(ByVal PerAcreExpansion() As Single, ByVal atree As ITree, ByRef BadCalc As Boolean)
        Dim MinorPlot As Integer
        For Each period As Integer In atree.CalculatedPeriods.Keys
            ' Without a MinorPlot field, MinorPlot stays 0 and the first factor is used; negative
            ' values are clamped to 0.
            If atree.HasMeasurementField("MinorPlot") Then
                MinorPlot = CInt(atree.Measurements(period)("MinorPlot"))
                If MinorPlot < 0 Then MinorPlot = 0
            End If
            If Not atree.HasCalculatedField("PerAcreExpansion") Then Continue For
            ' For example, MinorPlot 3 with a three-element array skips the period and sets
            ' BadCalc for the caller.
            If MinorPlot >= PerAcreExpansion.Length Then
                BadCalc = True
                Continue For
            End If
            atree.ChangeCalculatedField(period, "PerAcreExpansion", PerAcreExpansion(MinorPlot).ToString)
        Next
    End Sub
#End Region

End Module
