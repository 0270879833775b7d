' Supplies the IQueryDefinition members for analysis runs. Each of the six text methods throws
' NotImplementedException, so any caller asking this class for create, retrieve, update, delete,
' purge or list query text gets an exception instead of a string.
Namespace Analysis
	Public Class AnalysisRunQueryDefinition
		Implements IQueryDefinition

		Public Function CreateText() As String Implements IQueryDefinition.CreateText
			Throw New NotImplementedException()
		End Function

		Public Function RetrieveText() As String Implements IQueryDefinition.RetrieveText
			Throw New NotImplementedException()
		End Function

		Public Function UpdateText() As String Implements IQueryDefinition.UpdateText
			Throw New NotImplementedException()
		End Function

		Public Function DeleteText() As String Implements IQueryDefinition.DeleteText
			Throw New NotImplementedException()
		End Function

		Public Function PurgeText() As String Implements IQueryDefinition.PurgeText
			Throw New NotImplementedException()
		End Function

		Public Function ListText() As String Implements IQueryDefinition.ListText
			Throw New NotImplementedException()
		End Function
	End Class
End Namespace
