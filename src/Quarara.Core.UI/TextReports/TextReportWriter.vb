' A StreamWriter base for text reports drawn with box characters: it adds border constants, page
' layout properties and a GenerateReport hook that derived classes must override. The constructors
' only forward to the matching StreamWriter constructors, so writing, encoding, buffering and file
' handling behave exactly as in StreamWriter. Derived classes combine the constants and layout
' values to draw their own pages.
Imports System.IO
Imports System.Text

Namespace TextReports
    Public Class TextReportWriter
        Inherits StreamWriter

        ' ═  ╬  ════   ║    ╔  ═╦═  ╗  ╓  ─┬─  ╖    ┌  ─┬─ ┐  
        ' ║  ║           ║    ╠  ═╬═  ╣  ╟  ─┼─  ╢    ├  ─┼─ ┤ 
        ' ║  ╒  ────   ║    ╚  ═╩═  ╝  ╙  ─┴─  ╜    └  ─┴─ ┘ 

        Protected Const REPORTHORIZONTALBORDER As String = "═" 'Chr(205)
        ''' <summary>
        ''' Double tees join a double-line divider to the outer frame, and single tees join a
        ''' single-line divider, as in the drawing above.
        ''' </summary>
        Protected Const REPORTTOPDOUBLETEE As String = "╦" 'Chr(203)
        Protected Const REPORTTOPSINGLETEE As String = "╤" 'Chr(209)
        Protected Const REPORTBOTTOMDOUBLETEE As String = "╩" 'Chr(202)
        Protected Const REPORTBOTTOMSINGLETEE As String = "╧" 'Chr(207)
        Protected Const REPORTVERTICALBORDER As String = "║" 'Chr(186)
        Protected Const REPORTLEFTTOPBORDER As String = "╔" 'Chr(201)
        Protected Const REPORTLEFTDOUBLETEE As String = "╠" 'Chr(204)
        Protected Const REPORTLEFTSINGLETEE As String = "╟" 'Chr(199)
        Protected Const REPORTLEFTBOTTOMBORDER As String = "╚" 'Chr(200)
        Protected Const REPORTRIGHTTOPBORDER As String = "╗" 'Chr(187)
        Protected Const REPORTRIGHTDOUBLETEE As String = "╣" 'Chr(185)
        Protected Const REPORTRIGHTSINGLETEE As String = "╢" 'Chr(182)
        Protected Const REPORTRIGHTBOTTOMBORDER As String = "╝" 'Chr(188)

        ''' <summary>
        ''' LinesPerPage, ColumnsPerPage, PageCount and LineCount are plain storage: nothing in this
        ''' class reads or updates them, so they change only when other code sets them.
        ''' </summary>
        Private ReportLinesPerPage As Integer
        Public Property LinesPerPage As Integer
            Get
                Return Me.ReportLinesPerPage
            End Get
            Set(value As Integer)
                Me.ReportLinesPerPage = value
            End Set
        End Property

        Private ReportColumnsPerPage As Integer
        Public Property ColumnsPerPage As Integer
            Get
                Return Me.ReportColumnsPerPage
            End Get
            Set(value As Integer)
                Me.ReportColumnsPerPage = value
            End Set
        End Property

        Private ReportPageCount As Integer
        Public Property PageCount As Integer
            Get
                Return Me.ReportPageCount
            End Get
            Set(value As Integer)
                Me.ReportPageCount = value
            End Set
        End Property

        Private ReportLineCount As Integer
        Public Property LineCount As Integer
            Get
                Return Me.ReportLineCount
            End Get
            Set(value As Integer)
                Me.ReportLineCount = value
            End Set
        End Property

#Region "Constructors"
        ''' <summary>
        ''' Path constructors create a file or, with append, extend one; stream constructors write
        ''' to a stream the caller opened.
        ''' </summary>
        Public Sub New(path As String)

            MyBase.New(path)

        End Sub
        Public Sub New(path As String, append As Boolean)

            MyBase.New(path, append)

        End Sub
        Public Sub New(path As String, append As Boolean, encoding As Encoding)

            MyBase.New(path, append, encoding)

        End Sub
        Public Sub New(path As String, append As Boolean, encoding As Encoding, bufferSize As Integer)

            MyBase.New(path, append, encoding, bufferSize)

        End Sub
        Public Sub New(stream As Stream)

            MyBase.New(stream)

        End Sub
        Public Sub New(stream As Stream, encoding As Encoding)

            MyBase.New(stream, encoding)

        End Sub
        Public Sub New(stream As Stream, encoding As Encoding, bufferSize As Integer)

            MyBase.New(stream, encoding, bufferSize)

        End Sub
#End Region

        Public Overridable Sub GenerateReport()

            ' Calling the base version always throws, so a report is produced only by an override.
            Throw New NotImplementedException("GenerateReport method must be implemented in derived class.")

        End Sub

    End Class
End Namespace
