' Tests whether a plot's value for the field equals the value set. The value is read by
' reflection, either from a plot property of that name or, failing that, from the plot's per-year
' Measurements dictionary.
Imports Quarara.Business.Valsavik.Inventory

Namespace Analysis
	Public Class EqualToCompRules
		Inherits ComparatorRulesBase

		Public Sub New(ByVal name As String, ByVal value As String)
			MyBase.New(name, value)
		End Sub

		''' <summary>
		''' Combines the type name from ToString with the field and value set, so two EqualTo rules
		''' on the same field and value compare equal.
		''' </summary>
		Protected Overrides Function GetIdValue() As Object
			Return Me.ToString() & MyBase.FieldName & MyBase.ValueSet
		End Function

		Public Overrides Function Evaluate(plot As IPlot, measurementYear As Integer) As Boolean
			Dim retval As String = String.Empty
			' A direct property of that name takes priority over the Measurements lookup.
			If plot.GetType().GetProperty(FieldName) IsNot Nothing Then
				retval = CStr(CallByName(plot, FieldName, CallType.Get))
			ElseIf plot.GetType().GetProperty("Measurements") IsNot Nothing Then
				Dim retDict As SortedDictionary(Of Integer, Dictionary(Of String, String)) = CType(CallByName(plot, "Measurements", CallType.Get), SortedDictionary(Of Integer, Dictionary(Of String, String)))
				' A missing year or field gives a false result.
				Dim yearDict As Dictionary(Of String, String) = Nothing
				If Not retDict.TryGetValue(measurementYear, yearDict) OrElse Not yearDict.TryGetValue(FieldName, retval) Then
					Return False
				End If
			End If

			' The comparison is ordinal and case-sensitive. If Measurements holds "Height" = "12"
			' for year 3, ValueSet "12" gives True but "12.0" gives False.
			If String.Equals(retval, ValueSet) Then
				Return True
			End If
			Return False

		End Function
	End Class
End Namespace
