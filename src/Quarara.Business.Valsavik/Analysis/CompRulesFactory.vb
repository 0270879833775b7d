' Maps each ComparatorType to the ICompRules class for that comparison and passes the field name
' and value set through unchanged; for example, InList yields an InListCompRules.
Namespace Analysis
	Public Class CompRulesFactory
		Public Function DefineCompRules(ByVal type As ComparatorType, ByVal fieldname As String, ByVal value As String) As ICompRules
			Select Case type
				Case ComparatorType.EqualTo
					Return New EqualToCompRules(fieldname, value)
				Case ComparatorType.NotEqualTo
					Return New NotEqualToCompRules(fieldname, value)
				Case ComparatorType.GreaterThan
					Return New GreaterThanCompRules(fieldname, value)
				Case ComparatorType.GreaterThanOrEqualTo
					Return New GreaterThanEqualToCompRules(fieldname, value)
				Case ComparatorType.LessThan
					Return New LessThanCompRules(fieldname, value)
				Case ComparatorType.LessThanOrEqualTo
					Return New LessThanEqualToCompRules(fieldname, value)
				Case ComparatorType.InList
					Return New InListCompRules(fieldname, value)
				Case ComparatorType.NotInList
					Return New NotInListCompRules(fieldname, value)
				Case ComparatorType.InRange
					Return New InRangeCompRules(fieldname, value)
				Case ComparatorType.NotInRange
					Return New NotInRangeCompRules(fieldname, value)
			End Select
			' A type value with no matching Case, such as an integer outside the listed members,
			' returns Nothing.
			Return Nothing
		End Function

	End Class
End Namespace
