' Sets every calculated field of a tree to "0" in each of its calculated periods, going through
' ChangeCalculatedField rather than editing the period dictionaries directly.
Imports Quarara.Business.Valsavik.Inventory

Public Module mod01_ClearFields

#Region "ClearCalcFields"
    Public Sub ClearCalcFields(ByVal currentTree As ITree)
        For Each period As Integer In currentTree.CalculatedPeriods.Keys
            Dim values As Dictionary(Of String, String) = currentTree.CalculatedPeriods(period)
            ' Field names are read by index from the period's dictionary.
            For i As Integer = 0 To values.Keys.Count - 1
                Dim fieldName As String = values.Keys.ElementAt(i)
                currentTree.ChangeCalculatedField(period, fieldName, "0")
            Next
        Next
    End Sub
#End Region

End Module
