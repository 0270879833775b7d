' Serves as the base for the comparison rules. It stores the field name and value set given at
' construction, leaves Evaluate to each subclass, and bases equality on an identity value that
' subclasses supply through GetIdValue.
Imports Quarara.Business.Valsavik.Inventory

Namespace Analysis
	Public MustInherit Class ComparatorRulesBase
		Implements ICompRules

		Private _FieldName As String
		Private _ValueSet As String

		Public MustOverride Function Evaluate(plot As IPlot, measurementYear As Integer) As Boolean Implements ICompRules.Evaluate
		Public Overridable ReadOnly Property FieldName As String Implements ICompRules.FieldName
			Get
				Return _FieldName
			End Get
		End Property

		Public Overridable ReadOnly Property ValueSet As String Implements ICompRules.ValueSet
			Get
				Return _ValueSet
			End Get
		End Property

		Protected Overridable Function GetIdValue() As Object
			Return Nothing
		End Function

		''' <summary>
		''' Two rules are equal only when they share a runtime type and a non-Nothing identity
		''' value. This base returns Nothing, so a subclass that does not override GetIdValue never
		''' equals anything, itself included.
		''' </summary>
		Public Overrides Function Equals(ByVal obj As Object) As Boolean
			Dim ownValue As Object = GetIdValue()
			If Me.GetType().Equals(obj.GetType()) AndAlso Not ownValue Is Nothing Then
				Dim other As ComparatorRulesBase = DirectCast(obj, ComparatorRulesBase)
				Return other.GetIdValue().Equals(ownValue)
			End If
			Return False
		End Function

		' ReSharper disable once MemberCanBeProtected.Global
		Public Sub New(ByVal name As String, ByVal value As String)
			_FieldName = name
			_ValueSet = value
		End Sub
	End Class
End Namespace
