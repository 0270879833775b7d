Imports System.IO

''' <summary>A simple text report controller for the Valsavik application reports that 
''' enforces the r4300-13 report standards. This class assumes standard lettersize vertical 
''' orientation paper and supports between 0 and 100 lines per page.
''' </summary>
''' <remarks></remarks>
Public Class VALSAVIKTextReport
    Const LinePerPageMax As Integer = 100
    'Public members
    'Read only properties
    Dim _SW As StreamWriter
    ''' <summary>The report's stream writer.</summary>
    ReadOnly Property ReportStream As StreamWriter
        Get
            Return _SW
        End Get
    End Property
    'Read/Write properties
    Dim _LinesPerPage As Integer = 0
    ''' <summary>The number of lines printed per page.</summary>
    Property LinesPerPage As Integer
        Get
            Return _LinesPerPage
        End Get
        Set(ByVal Value As Integer)
            ' Clamps to 0 to LinePerPageMax, so 150 becomes 100 and -5 becomes 0.
            If Value < 0 Then Value = 0
            If Value > LinePerPageMax Then Value = LinePerPageMax

            _LinesPerPage = Value
        End Set
    End Property
    Dim _PageCount As Integer = 1
    ''' <summary>The current page count.</summary>
    ReadOnly Property PageCount As Integer
        Get
            Return _PageCount
        End Get
    End Property
    ''' <summary>
    ''' The line count is one-based, and ResetLineCount returns it to 1.
    ''' </summary>
    Dim _LineCount As Integer = 1
    ''' <summary>The current line within the page.</summary>
    Property LineCount As Integer
        Get
            Return _LineCount
        End Get
        Set(ByVal Value As Integer)
            _LineCount = Value
        End Set
    End Property
    Dim _TabPosition As Integer = 0
    ''' <summary>The current tab position.</summary>
    Property TabPosition As Integer
        Get
            Return _TabPosition
        End Get
        Set(ByVal Value As Integer)
            _TabPosition = Value
        End Set
    End Property
    Public Sub New(ByVal astreamwriter As StreamWriter, ByVal linesperpage As Integer)
        _SW = astreamwriter
        ' The value is stored as passed, so the 0 to 100 clamp in the LinesPerPage setter does not
        ' apply here.
        _LinesPerPage = linesperpage
    End Sub
    ''' <summary>Closes the file writer.</summary>
    Public Sub Close()
        ' This closes the underlying StreamWriter, and later writes through this report throw.
        _SW.Close()
    End Sub
    ''' <summary>Writes a string to the report.</summary>
    Public Sub Write(ByVal value As String)
        ' This does not advance LineCount, even when value holds line breaks.
        _SW.Write(value)
    End Sub
    ''' <summary>Writes a line to the report (the line count is incremented).</summary>
    Public Sub WriteLine(ByVal value As String)
        _SW.WriteLine(value)
        _LineCount += 1
    End Sub
    ''' <summary>Increments by one the line count without writing anything.</summary>
    Public Sub NewLineWithoutWrite()
        _LineCount += 1
    End Sub
    ''' <summary>Resets the line count to one.</summary>
    Public Sub ResetLineCount()
        _LineCount = 1
    End Sub
    ''' <summary>Writes a page break (Chr(12)), increments the page count by one, and resets the line count.</summary>
    Public Sub NewPage()
        ' Chr(12) is a form feed, which makes a printer start a new sheet.
        _SW.Write(Chr(12))
        _PageCount += 1
        ResetLineCount()
        ResetTab()
    End Sub
    ''' <summary>Writes a section break (Chr(12)), resets the page count to one, and resets the line count.</summary>
    Public Sub NewSection()
        _SW.Write(Chr(12))
        ' Unlike NewPage, page numbering starts again at 1 for the new section.
        ResetPageCount()
        ResetLineCount()
        ResetTab()
    End Sub
    ''' <summary>Increments by one the page count, resets the line count, and resets the tab postion.</summary>
    Public Sub NewPageWithoutWrite()
        ' This changes the counters only, and no form feed reaches the stream.
        _PageCount += 1
        ResetLineCount()
        ResetTab()
    End Sub
    ''' <summary>Resets the page count to one.</summary>
    Public Sub ResetPageCount()
        _PageCount = 1
    End Sub
    ''' <summary>Resets the tab position to zero.</summary>
    Public Sub ResetTab()
        _TabPosition = 0
    End Sub
End Class
