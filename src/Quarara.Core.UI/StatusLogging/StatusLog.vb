' Collects status log categories in a dictionary keyed by string, which
' StatusLogCategory.AddMeToLog fills by category ID; AddLogCategory throws on a duplicate key.
Namespace StatusLogging

    Public Class StatusLog

        Private _StatusLogCategories As New Dictionary(Of String, StatusLogCategory)
        Public ReadOnly Property StatusLogItems As Dictionary(Of String, StatusLogCategory)
            Get
                Return Me._StatusLogCategories
            End Get
        End Property

        Public Sub AddLogCategory(key As String, item As StatusLogCategory)

            Me._StatusLogCategories.Add(key, item)

        End Sub

        Public Sub WriteLog()

        End Sub

    End Class

End Namespace
