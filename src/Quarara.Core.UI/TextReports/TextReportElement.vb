' Builds report text as a tree of elements: each has its own text and an optional list of
' children, and rendering concatenates the tree depth first without adding separators. Line counts
' are derived from that rendered text.
Imports System.Text

Namespace TextReports
    Public Class TextReportElement

        Private ElementText As String
        Private ElementChildElements As List(Of TextReportElement) = Nothing

        Public Sub New()

        End Sub

        Public Overridable Property Text As String
            Get
                Return Me.ElementText
            End Get
            Set(value As String)
                Me.ElementText = value
            End Set
        End Property

        Public Overridable ReadOnly Property ChildElements As List(Of TextReportElement)
            Get
                Return Me.ElementChildElements
            End Get
        End Property

        Public Overrides Function ToString() As String

            ' Own text comes first, then each child rendered recursively; a Nothing Text gives an
            ' empty start when there are children.
            If Me.ChildElements IsNot Nothing AndAlso Me.ChildElements.Count > 0 Then

                Dim sb As StringBuilder = New StringBuilder(Me.Text)

                For Each c As TextReportElement In Me.ChildElements
                    sb.Append(c.ToString)
                Next

                Return sb.ToString

            Else

                Return Me.Text

            End If

        End Function

        Public Overridable Function GetNumberOfLines() As Integer

            ' Counts newline separators: text a, newline, b, newline splits into three pieces and
            ' gives 2, and text with no newline gives 0.
            Return (Me.ToString.Split(New String() {Environment.NewLine}, StringSplitOptions.None).Count - 1)

        End Function

        Public Overridable Sub AddChildElement(element As TextReportElement)

            ' The list is created lazily, even when element is Nothing, so ChildElements stays
            ' Nothing only until the first call.
            If Me.ChildElements Is Nothing Then
                Me.ElementChildElements = New List(Of TextReportElement)
            End If

            If element IsNot Nothing Then
                Me.ElementChildElements.Add(element)
            End If

        End Sub

        Public Overridable Sub AddChildElement(value As String)

            Dim c As TextReportElement = New TextReportElement
            c.Text = value
            Me.AddChildElement(c)

        End Sub

        Public Overridable Sub RemoveChildElement(element As TextReportElement)

            If Me.ChildElements IsNot Nothing AndAlso element IsNot Nothing AndAlso Me.ChildElements.Contains(element) Then

                Me.ElementChildElements.Remove(element)

            End If

        End Sub

    End Class
End Namespace
