' Builds one tree's block in a text report as child text elements. For each measurement year on
' the plot, it queries ReportColumns joined to AppColumns for report groups 1 and 2 of the given
' section. For each configured column it looks up the tree's value and passes it with the column's
' formats to PrintReports.SetPrtVariables. It then appends either the header-style or the
' tree-info-style string, depending on the report type. A plot tally keeps only the project's
' recent measurement years, while the other report types use every year. One OleDb connection is
' opened for the whole block and serves every group query.
Imports Quarara.Core.UI.TextReports
Imports System.Text
Imports Quarara.Valsavik.UI.GenericReport
Imports Quarara.Business.Valsavik.Inventory

Public Class TreeListingElement
    Inherits TextReportElement

    ''' <summary>
    ''' All output is produced here in the constructor, so the element's content is fixed once it is
    ''' constructed.
    ''' </summary>
    Public Sub New(ByVal controller As VALSAVIKController, ByVal ReportSection As String, ByVal aplot As IPlot,
                   ByVal atree As ITree, ByRef report As VALSAVIKTextReport, ByVal typeofreport As ReportType)

        ' Only groups 1 and 2 are queried; a group with no ReportColumns rows still contributes a
        ' line break.
        Dim startGroup As Integer = 1
        Dim endGroup As Integer = 2
        Dim strHdr1 As String = ""
        Dim strHdr2 As String = ""

        Dim TreeInfo As String = ""


        Dim intGroup As Integer
        Dim headerlevel As String
        '-----------------------------------------------------------------------------************************************************************************************************************************************************************
        Using connection As New Data.OleDb.OleDbConnection(controller.DBConnectionString)
            connection.Open()
            '-----------------------------------------------------------------------------************************************************************************************************************************************************************
            Dim strTreeInfo2 As String = String.Empty

            '-----------------------------------------------------------------------------************************************************************************************************************************************************************
            For Each j As Integer In aplot.Measurements.Keys
                ' For a plot tally, years are filtered against the project's periods. With a
                ' tertiary period, the tertiary, last and current years pass; with only a last
                ' period, last and current pass; otherwise only the current year passes. Example:
                ' if only a current period exists, every other year on the plot is skipped.
                If typeofreport = ReportType.PlotTally Then
                    If Not controller.CFIProject.Periods.TertiaryMeasurementPeriod Is Nothing Then
                        If j <> controller.CFIProject.Periods.TertiaryMeasurementPeriod.PeriodYear AndAlso j <> controller.CFIProject.Periods.LastMeasurementPeriod.PeriodYear AndAlso j <> controller.CFIProject.Periods.CurrentMeasurementPeriod.PeriodYear Then
                            Continue For
                        End If
                    ElseIf Not controller.CFIProject.Periods.LastMeasurementPeriod Is Nothing Then
                        If j <> controller.CFIProject.Periods.LastMeasurementPeriod.PeriodYear AndAlso j <> controller.CFIProject.Periods.CurrentMeasurementPeriod.PeriodYear Then
                            Continue For
                        End If
                    Else
                        If j <> controller.CFIProject.Periods.CurrentMeasurementPeriod.PeriodYear Then
                            Continue For
                        End If
                    End If

                End If
                ' intPeriod is used both for the year printed before each group and as the key
                ' into the tree's Measurements below.
                Dim intPeriod As Integer = j
                '------------------------------------------------------------------------- rows
                For intGroup = startGroup To endGroup
                    '----------------------------------------------------------------------------------
                    headerlevel = ""
                    TreeInfo = ""

                    '-----------------------------------------------------------------------------************************************************************************************************************************************************************
                    Using cmdGroup As Data.OleDb.OleDbCommand = connection.CreateCommand()
                        cmdGroup.CommandType = CommandType.Text
                        ' Ordering by ReportIndex fixes the left-to-right order of the columns in
                        ' each printed group line.
                        cmdGroup.CommandText = "SELECT ReportColumns.ReportSection, " & _
                                                "       ReportColumns.ReportGroup, " & _
                                                "        ReportColumns.ReportIndex, " & _
                                                "        AppColumns.TableID, " & _
                                                "        AppColumns.ColumnName, " & _
                                                "        ReportColumns.FieldFormat, " & _
                                                "        ReportColumns.TallyFormat " & _
                                                " FROM AppColumns " & _
                                                "INNER JOIN ReportColumns ON AppColumns.ID = ReportColumns.ColumnID " & _
                                                " WHERE  ReportColumns.ReportSection = ? AND " & _
                                                "       ReportColumns.ReportGroup = " & intGroup.ToString & " " & _
                                                "ORDER BY ReportColumns.ReportSection, ReportColumns.ReportGroup, ReportColumns.ReportIndex;"
                        ' OleDb binds parameters by position, so the name given here is not used
                        ' for matching, and this value fills the single ? placeholder.
                        cmdGroup.Parameters.AddWithValue("@ReportSection", ReportSection.ToString)

                        Using cmdGroupRdr As Data.OleDb.OleDbDataReader = cmdGroup.ExecuteReader
                            ' The period year is printed only for groups that have columns, ahead
                            ' of their values.
                            If cmdGroupRdr.HasRows Then
                                'Print the group info on the right
                                AddChildElement((intPeriod))
                                '---------------------------------------------------------------------------------------
                                While cmdGroupRdr.Read
                                    '---------------------------------------------------------------------------------------
                                    headerlevel = ""
                                    TreeInfo = ""

                                    ' These are declared fresh for each column, so text from the
                                    ' previous column cannot carry into this one's output.
                                    Dim strHdr3 As String = String.Empty
                                    Dim strTreeInfo3 As String = String.Empty
                                    Dim tblID As Integer = cmdGroupRdr.GetInt32(cmdGroupRdr.GetOrdinal("TableID"))
                                    Dim aValue As String = String.Empty
                                    ' varName is upper-cased for the formatter, but the Select
                                    ' below compares the stored name with its original casing. A
                                    ' row storing 'treenumber' therefore falls through to the ERR
                                    ' text.
                                    Dim varName As String = UCase(cmdGroupRdr("ColumnName").ToString)
                                    Dim fieldFmt As String = cmdGroupRdr("FieldFormat").ToString
                                    Dim tallyFmt As String = cmdGroupRdr("TallyFormat").ToString
                                    '---------------------------------------------------------------------------------------
                                    Select Case tblID
                                        ' Table 8 columns read properties of the tree itself. Only
                                        ' TreeNumber and SpeciesCode are recognised, and any other
                                        ' name prints ERR:(name).
                                        Case 8
                                            Select Case cmdGroupRdr.GetString(cmdGroupRdr.GetOrdinal("ColumnName"))
                                                Case "TreeNumber"
                                                    aValue = atree.TreeNumber.ToString
                                                Case "SpeciesCode"
                                                    aValue = atree.SpeciesCode.ToString
                                                Case Else
                                                    aValue = "ERR:(" + cmdGroupRdr.GetString(cmdGroupRdr.GetOrdinal("ColumnName")) + ")"
                                            End Select
                                            '-----------------------------------------------------------------------------------------------------------------
                                            PrintReports.SetPrtVariables(aValue, strHdr3, strTreeInfo3, strHdr1, strHdr2, varName, fieldFmt, tallyFmt)
                                            '----------------------------------------------------------------------------------------------------------------------
                                        Case 10, 11
                                            ' Tables 10 and 11 read the tree's measurement
                                            ' dictionary for this year, keyed by column name. A
                                            ' missing key writes the name followed by DNE to both
                                            ' strings and leaves aValue empty.
                                            If atree.Measurements(intPeriod).ContainsKey(cmdGroupRdr("ColumnName").ToString) Then
                                                aValue = atree.Measurements(intPeriod).Item(cmdGroupRdr("ColumnName").ToString)
                                                PrintReports.SetPrtVariables(aValue, strHdr3, strTreeInfo3, strHdr1, strHdr2, varName, fieldFmt, tallyFmt)
                                            Else
                                                strHdr3 = "Field Name: " & cmdGroupRdr("ColumnName").ToString & "DNE"
                                                strTreeInfo3 = "Field Name: " & cmdGroupRdr("ColumnName").ToString & "DNE"
                                            End If
                                        Case Else
                                            ' Any other table ID writes the same DNE marker to
                                            ' both strings without calling the formatter.
                                            strHdr3 = "Table ID: " & cmdGroupRdr("TableID").ToString & "DNE"
                                            strTreeInfo3 = "Table ID: " & cmdGroupRdr("TableID").ToString & "DNE"
                                    End Select
                                    '----------------------------------------------------------------------------------------------------------------------

                                    'Whether to print on  first line or not
                                    Select Case typeofreport

                                        ' Listings print the header-style string for every column.
                                        Case ReportType.ErrorCheckListing, ReportType.PlotListing
                                            AddChildElement((strHdr3))
                                        Case ReportType.PlotTally
                                            ' For a tally, only the current year's row depends on
                                            ' the value: a non-empty value other than '-1' prints
                                            ' strHdr3, and otherwise strTreeInfo3 is printed.
                                            ' Example: aValue '-1', or an empty aValue from an
                                            ' unmatched column, selects strTreeInfo3. Earlier
                                            ' years print strHdr3.
                                            If intPeriod = controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear Then

                                                If Not String.IsNullOrEmpty(aValue.ToString) And aValue.ToString <> "-1" Then
                                                    AddChildElement((strHdr3))
                                                Else
                                                    AddChildElement((strTreeInfo3))
                                                End If
                                            Else
                                                AddChildElement((strHdr3))
                                            End If
                                    End Select
                                End While                       '------------------------------------------- groups end 
                            End If
                            ' Ends the group's line whether or not it had columns, so each kept
                            ' year yields two lines.
                            AddChildElement(Environment.NewLine)
                        End Using                       'cmdGroupRdr
                    End Using                       'cmdGroup
                Next
            Next

            ' After all years, trailing line breaks separate this tree's block from what follows.
            AddChildElement(Environment.NewLine)
            AddChildElement(strTreeInfo2)
            AddChildElement(Environment.NewLine)
            AddChildElement(Environment.NewLine)
        End Using         'connection
    End Sub

End Class
