' Builds the page header of the tree report as child text elements. When requested, it first
' writes a title line holding the plot number, a centred report title and a page-count
' placeholder. It then writes the section's header lines, read from the ReportHeaders table in
' group and line order. Each line break added is paired with a call to report.NewLineWithoutWrite.
' The page total is not known while the header is built, so the placeholder is written first and
' overwritten later by InsertPageTotal.
Imports Quarara.Core.UI.TextReports
Imports Quarara.Business.Valsavik.Inventory

Public Class TreeListingHeaderElement
    Inherits TextReportElement
    Private Const LINEWIDTH As Integer = 140
    Private Const PLOTSPACE As Integer = 20
    Private Const PAGESPACE As Integer = 15


    Private Const PAGESELEMENT As String = "____"
    Private Const PACKETNUMBERELEMENT As String = "____"

    Public Sub New(ByVal controller As VALSAVIKController, ByVal aplot As IPlot, ByVal ReportSection As String,
                   ByRef intHdrForm As Integer, ByRef report As VALSAVIKTextReport, ByVal typeofreport As ReportType)

        Dim strLine1 As String = String.Empty
        Dim strLine2 As String = String.Empty
        Dim stringLine3 As String = String.Empty
        Dim stringLine4 As String = String.Empty

        ' The title block is written only when intHdrForm is 2; any other value gives just the
        ' stored header lines.
        If intHdrForm = 2 Then


            ' The string argument ignores the g0 format, so the plot number is only right-aligned
            ' in 7 columns.
            strLine1 = String.Format("PLOT NUMBER: {0,7:g0}", aplot.PlotNumber.ToString)
            strLine2 = String.Format("{0} - {1} {2}", controller.BusinessFacade.ProjectReservationName.ToUpper, controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear.ToString, GetReportName(typeofreport))

            stringLine3 = String.Format("PAGE {0,2} of ", report.PageCount.ToString)
            stringLine4 = "PACKET # "

            AddChildElement(strLine1)
            ' Centres strLine2 in 105 columns after strLine1. Example: a 45-character title gets
            ' (105 - 45) / 2 = 30 spaces before it.
            AddChildElement(Space(CInt((105 - strLine2.Length) / 2)))
            AddChildElement(strLine2)
            ' The pad brings spaces, title and pad to 120 - PAGESPACE = 105 columns. Example: 120
            ' - 30 - 45 - 15 = 30 spaces, since 30 + 45 + 30 = 105.
            AddChildElement(Space(120 - CInt((105 - strLine2.Length) / 2) - strLine2.Length - PAGESPACE))
            AddChildElement(stringLine3)
            AddChildElement(PAGESELEMENT)


            If typeofreport = ReportType.PlotTally Then
                AddChildElement(Environment.NewLine)
                report.NewLineWithoutWrite()
                ' Right-aligns the packet field to LINEWIDTH. With the 9-character label and
                ' 4-character placeholder this gives 140 - 9 - 4 = 127 spaces, so 'PACKET # ____'
                ' ends at column 140.
                AddChildElement(Space(LINEWIDTH - stringLine4.Length - PACKETNUMBERELEMENT.Length))
                AddChildElement(stringLine4)
                AddChildElement(PACKETNUMBERELEMENT)
                report.NewLineWithoutWrite()

            Else
                report.NewLineWithoutWrite()

            End If

        End If

        AddChildElement(Environment.NewLine)
        '-----------------------------------------------------------------------------************************************************************************************************************************************************************
        Using connection As New Data.OleDb.OleDbConnection(controller.DBConnectionString)
            connection.Open()
            Using cmdhead As Data.OleDb.OleDbCommand = connection.CreateCommand()
                cmdhead.CommandType = CommandType.Text
                cmdhead.CommandText = "SELECT ReportHeaders.ReportSection, " & _
                                      "       ReportHeaders.ReportGroup, " & _
                                      "       ReportHeaders.LineNumber, " & _
                                      "       ReportHeaders.Header " & _
                                      "FROM(ReportHeaders) " & _
                                      "WHERE  ReportHeaders.ReportSection = ? " & _
                                      "ORDER BY ReportHeaders.ReportSection, ReportHeaders.ReportGroup, ReportHeaders.LineNumber;"
                cmdhead.Parameters.AddWithValue("@ReportSection", ReportSection.ToString)

                Using cmdheadRdr As Data.OleDb.OleDbDataReader = cmdhead.ExecuteReader
                    If cmdheadRdr.HasRows Then
                        While cmdheadRdr.Read()
                            ' Each stored header row becomes one printed line.
                            Me.AddChildElement(cmdheadRdr("Header").ToString)
                            AddChildElement(Environment.NewLine)
                            report.NewLineWithoutWrite()
                        End While
                    End If
                End Using
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Report types other than the three listed yield an empty title.
    ''' </summary>
    Private Function GetReportName(ByVal typeofreport As ReportType) As String
        Dim name As String = String.Empty
        Select Case typeofreport
            Case ReportType.ErrorCheckListing
                name = "CFI PLOT ERROR CHECK REPORT"
            Case ReportType.PlotListing
                name = "CFI PLOT LISTING"
            Case ReportType.PlotTally
                name = "CFI PLOT TALLY (TREE DATA)"
        End Select

        Return name
    End Function

    ''' <summary>
    ''' Fills the page-count placeholder once the total is known. Example: 7 becomes '   7', keeping
    ''' the four-column width of '____'. A total of zero or less keeps the underscores.
    ''' </summary>
    Public Sub InsertPageTotal(ByVal pageTotal As Integer)
        Dim total As String = String.Empty
        If pageTotal > 0 Then
            total = String.Format("{0,4:g0}", pageTotal)
        Else
            total = "____"
        End If


        ' The packet field uses the same '____' text, so this depends on the page placeholder
        ' being added before it. The loop stops at the first exact match.
        For Each element As TextReportElement In ChildElements
            If element.Text.Equals(PAGESELEMENT) Then
                element.Text = element.Text.Replace(PAGESELEMENT, total)
                Exit For
            End If
        Next
    End Sub

End Class
