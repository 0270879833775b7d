Imports System.Collections.Generic
Imports System.Text

''' <summary>
''' Represent text or another report element to include in a  text report that be old and visualized.
''' </summary>
''' <remarks></remarks>
Public Class TextReportElement
    Public Sub New()
    End Sub

    Private ElementText As String
    ''' <summary>
    ''' Get/set element text
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property Text() As String
        Get
            Return ElementText
        End Get
        Set(ByVal value As String)
            ElementText = value
        End Set
    End Property

    ''' <summary>
    ''' This stays Nothing until the first child is added, so readers of ChildElements must allow
    ''' for Nothing.
    ''' </summary>
    Private ElementChildElements As List(Of TextReportElement) = Nothing
    ''' <summary>
    ''' Gets the report element collection for the current element
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property ChildElements() As List(Of TextReportElement)
        Get
            Return ElementChildElements
        End Get
    End Property

    ''' <summary>
    ''' Compiles and returns the element text including text from any children elements
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        If Not ChildElements Is Nothing Then
            If ChildElements.Count > 0 Then
                ' Children are added depth first with no separator. Text "A" with children "B" and
                ' "C" gives "ABC", so line breaks must be part of the texts themselves.
                Dim b As New StringBuilder(Me.Text)
                For Each elem As TextReportElement In ChildElements
                    b.Append(elem.ToString)
                Next
                Return b.ToString
            Else
                Return Me.Text
            End If
        Else
            Return Me.Text
        End If
    End Function

    ''' <summary>
    ''' Count and return the number of lines of text contained in the current element.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetNumberOfLines() As Integer
        ' Counts the NewLine separators in the built text, not the lines. "a" + NewLine + "b"
        ' splits into 2 parts and returns 1, and text with no line break returns 0.
        Dim s As String() = If(Me.ToString, String.Empty).Split(New String() {Environment.NewLine}, StringSplitOptions.None)
        Return s.Count - 1
    End Function

    ''' <summary>
    ''' Constructs and adds a new element to the report element collection
    ''' </summary>
    ''' <param name="element"></param>
    ''' <remarks></remarks>
    Public Overridable Sub AddChildElement(ByVal element As TextReportElement)
        ' The list is created even when element is Nothing, so after this call ChildElements is an
        ' empty list rather than Nothing.
        If ChildElements Is Nothing Then ElementChildElements = New List(Of TextReportElement)
        If Not element Is Nothing Then ElementChildElements.Add(element)
    End Sub

    ''' <summary>
    ''' Constructs a new element with a value and adds it to the report element collection
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Overridable Sub AddChildElement(ByVal value As String)
        Dim t As New TextReportElement
        t.Text = value
        AddChildElement(t)
    End Sub

    ''' <summary>
    ''' Removes a report element from the collection
    ''' </summary>
    ''' <param name="element"></param>
    ''' <remarks></remarks>
    Public Overridable Sub RemoveChildElement(ByVal element As TextReportElement)
        ' Removing an element that is Nothing or not in the list is silently ignored. Contains and
        ' Remove compare with Equals, which is reference equality unless it is overridden.
        If Not ChildElements Is Nothing AndAlso Not element Is Nothing AndAlso ChildElements.Contains(element) Then
            ElementChildElements.Remove(element)
        End If
    End Sub


End Class
