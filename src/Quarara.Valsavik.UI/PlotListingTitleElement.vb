' Builds the single heading line for a plot report. The line has the plot number on the left, a
' centred title made of the project name, the current period year and the report name, and a page
' counter on the right. The counter's total stays a placeholder until InsertPageTotal fills it in.
Imports Quarara.Core.UI.TextReports

Public Class PlotListingTitleElement
    Inherits TextReportElement

    Private Const LINEWIDTH As Integer = 140
    Private Const PLOTSPACE As Integer = 20
    Private Const PAGESPACE As Integer = 15
    Private Const PAGESELEMENT As String = "____"

    Public Sub New(controller As VALSAVIKController, typeofreport As ReportType, plotNumber As Integer, pageNumber As Integer)
        Dim plot As String = String.Empty
        Dim title As String = String.Empty
        Dim page As String = String.Empty

        'Call Assemble report elements
        plot = String.Format("PLOT NUMBER: {0,7:g0}", plotNumber)
        title = String.Format("{0} - {1} {2}", controller.BusinessFacade.ProjectReservationName.ToUpper, controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear.ToString(), GetReportName(typeofreport))
        page = String.Format("PAGE {0,2} of ", pageNumber.ToString())

        AddChildElement(plot)
        ' 'PLOT NUMBER: ' plus a 7-wide number takes 20 characters (PLOTSPACE), and 'PAGE nn of '
        ' plus the 4-character placeholder takes 15 (PAGESPACE). For a 45-character title the left
        ' gap is (140-35-45)/2 = 30 and the right gap is 140-20-30-45-15 = 30, which fills 140
        ' columns.
        AddChildElement(Space(CInt((LINEWIDTH - 35 - title.Length) / 2)))
        AddChildElement(title)
        AddChildElement(Space(LINEWIDTH - PLOTSPACE - CInt((LINEWIDTH - 35 - title.Length) / 2) - title.Length - PAGESPACE))
        AddChildElement(page)
        AddChildElement(PAGESELEMENT)
        AddChildElement(Environment.NewLine)
    End Sub

    Private Function GetReportName(typeofreport As ReportType) As String
        Dim reportname As String = String.Empty

        ' Report types not listed here leave the name empty.
        Select Case typeofreport
            Case ReportType.ErrorCheckListing
                reportname = "CFI PLOT ERROR CHECK"
            Case ReportType.PlotListing
                reportname = "CFI PLOT LISTING"
            Case ReportType.PlotTally
                reportname = "CFI PLOT TALLY SHEET"
        End Select

        Return reportname
    End Function

    ''' <summary>
    ''' Replaces the first child whose text is exactly the placeholder with the total, right-aligned
    ''' in four characters. A total of zero or less leaves the placeholder unchanged.
    ''' </summary>
    Public Sub InsertPageTotal(pageTotal As Integer)
        Dim total As String = String.Empty

        If (pageTotal > 0) Then
            total = String.Format("{0,4:g0}", pageTotal)
        Else
            total = PAGESELEMENT
        End If

        For Each element As TextReportElement In Me.ChildElements
            If element.Text.Equals(PAGESELEMENT) Then
                element.Text = element.Text.Replace(PAGESELEMENT, total)
                Exit For
            End If
        Next
    End Sub

End Class
