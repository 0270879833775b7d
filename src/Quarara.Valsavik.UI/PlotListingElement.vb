' Builds the text of one plot's report section from layout tables in the application database and
' from the plot object passed in. The constructor opens one OleDb connection and reads how many
' 'Plot' report groups exist. For each group it appends that group's header lines, then one block
' per measurement year with a formatted value for every configured column, then an optional
' summary line. Column values come either from the plot's own properties or from its per-year
' measurement dictionary, and SetPrtVariables formats them. The report type decides which years
' are included and which of two formatted texts is appended.
Imports Quarara.Core.UI.TextReports
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Valsavik.UI.GenericReport.PrintReports
Imports System.Data
Imports System.Data.OleDb

''' <summary>
''' Everything is built in the constructor as child elements, in the order they will be rendered.
''' </summary>
Public Class PlotListingElement
    Inherits TextReportElement

    ''' <summary>Creates a text report element that corresponds to a plot listing.</summary>
    Public Sub New(controller As VALSAVIKController, typeofreport As ReportType, aplot As IPlot)
        'Assemble report elements

        Using connection As OleDbConnection = New OleDbConnection(controller.DBConnectionString)
            ' This one connection serves every query below, and each reader is closed by its Using
            ' block before the next query runs on it.
            connection.Open()

            'Gather number of groups
            Dim GroupCount As Integer
            Using command As OleDbCommand = connection.CreateCommand
                command.CommandType = CommandType.Text
                ' The HAVING clause limits the result to the 'Plot' section, so at most one row
                ' comes back and GroupCount is its highest group number. The loop below visits
                ' every number from 1 up to that maximum, so a number with no rows adds no headers
                ' and no column values.
                command.CommandText = "SELECT ReportColumns.ReportSection, Max(ReportColumns.ReportGroup) AS MaxOfReport_Group FROM ReportColumns GROUP BY ReportColumns.ReportSection HAVING ReportColumns.ReportSection='Plot';"

                Using reader As OleDbDataReader = command.ExecuteReader
                    ' With no 'Plot' rows GroupCount stays 0, the group loop does not run, and the
                    ' element ends up with no children.
                    If reader.HasRows Then
                        While reader.Read
                            GroupCount = CInt(reader("MaxOfReport_Group"))
                        End While
                    End If
                End Using
            End Using

            'For the given number of groups run report
            For group As Integer = 1 To GroupCount
                'Pull header list
                Using command As OleDbCommand = connection.CreateCommand
                    command.CommandType = CommandType.Text
                    ' This group's header lines come back in LineNumber order, and each is
                    ' followed by a line break so it renders on its own line.
                    command.CommandText = "SELECT ReportHeaders.ReportSection, " & _
                                          "       ReportHeaders.ReportGroup, " & _
                                          "       ReportHeaders.LineNumber, " & _
                                          "       ReportHeaders.Header" & _
                                          " FROM(ReportHeaders)" & _
                                          " WHERE " & _
                                          " ReportHeaders.ReportSection = 'Plot' and " & _
                                          "       ReportHeaders.ReportGroup = " & group.ToString & _
                                          " ORDER BY ReportHeaders.ReportSection, ReportHeaders.ReportGroup, ReportHeaders.LineNumber;"

                    Using reader As OleDbDataReader = command.ExecuteReader
                        If reader.HasRows Then
                            While reader.Read
                                AddChildElement(reader("Header").ToString())
                                AddChildElement(Environment.NewLine)
                            End While
                        End If
                    End Using
                End Using

                ' These two accumulators last across all years of the group and are handed to
                ' SetPrtVariables for every column; after the year loop, strVariable is printed
                ' for listings and error checks, and strVariable1 for tallies.
                Dim strVariable As String = String.Empty
                Dim strVariable1 As String = String.Empty
                ' Years are visited in the key order of the plot's Measurements collection.
                For Each year As Integer In aplot.Measurements.Keys
                    ' Only the tally sheet filters years, while listings and error checks print
                    ' every measured year. The filter keeps the current period plus the last and
                    ' tertiary periods when the project defines them. For example, with periods of
                    ' 2005, 2010 and 2015, a plot measured in 2000, 2005, 2010 and 2015 prints
                    ' only the last three years.
                    If typeofreport = ReportType.PlotTally Then
                        If Not controller.CFIProject.Periods.TertiaryMeasurementPeriod Is Nothing Then 'For TRIPLE
                            If year <> controller.CFIProject.Periods.TertiaryMeasurementPeriod.PeriodYear AndAlso
                                year <> controller.CFIProject.Periods.LastMeasurementPeriod.PeriodYear AndAlso
                                year <> controller.CFIProject.Periods.CurrentMeasurementPeriod.PeriodYear Then
                                Continue For
                            End If
                        Else
                            ' Without a tertiary period, a defined last period keeps two years;
                            ' otherwise only the current period's year is kept.
                            If Not controller.CFIProject.Periods.LastMeasurementPeriod Is Nothing Then 'For DOUBLE
                                If year <> controller.CFIProject.Periods.LastMeasurementPeriod.PeriodYear AndAlso
                                    year <> controller.CFIProject.Periods.CurrentMeasurementPeriod.PeriodYear Then
                                    Continue For
                                End If
                            Else 'For SINGLE
                                If year <> controller.CFIProject.Periods.CurrentMeasurementPeriod.PeriodYear Then
                                    Continue For
                                End If
                            End If
                        End If
                    End If

                    'Pull data list
                    Using command As OleDbCommand = connection.CreateCommand
                        command.CommandType = CommandType.Text
                        ' The column layout for this group is read again for each year, ordered by
                        ' ReportIndex, and the join to AppColumns supplies each column's source
                        ' table and stored name.
                        command.CommandText = "SELECT ReportColumns.ReportSection, " & _
                                              "       ReportColumns.ReportGroup, " & _
                                              "        ReportColumns.ReportIndex, " & _
                                              "        AppColumns.TableID, " & _
                                              "        AppColumns.ColumnName, " & _
                                              "        ReportColumns.FieldFormat, " & _
                                              "        ReportColumns.TallyFormat " & _
                                              " FROM AppColumns INNER JOIN ReportColumns ON AppColumns.ID = ReportColumns.ColumnID " & _
                                              " WHERE " & _
                                              " ReportColumns.ReportSection = 'Plot' AND " & _
                                              "       ReportColumns.ReportGroup = " & group.ToString & _
                                              " ORDER BY ReportColumns.ReportSection, ReportColumns.ReportGroup, ReportColumns.ReportIndex;"

                        Using reader As OleDbDataReader = command.ExecuteReader
                            If reader.HasRows Then
                                ' The year label is added only when the group has at least one
                                ' column, so an empty group adds just the line break that follows
                                ' the reader.
                                AddChildElement(CStr(year))
                                While reader.Read
                                    'Reset variables for every line.
                                    Dim strText As String = String.Empty
                                    Dim strText1 As String = String.Empty
                                    ' TableID selects the value source: 1 means a property of the
                                    ' plot itself, 2 or 3 a key in that year's measurement
                                    ' dictionary, and any other value a placeholder notice.
                                    Dim TableID As Integer = reader.GetInt32(reader.GetOrdinal("TableID"))
                                    Dim strValueToInsert As String = String.Empty
                                    'Pull specific columnname
                                    Dim strVariableName As String = UCase(reader("ColumnName").ToString)
                                    'Pull any additional required format Tally.
                                    Dim strFORMAT As String = reader("FieldFormat").ToString
                                    ' The upper-cased name is only passed on to SetPrtVariables
                                    ' and to the console, while the lookups below use the column
                                    ' name exactly as stored.
                                    Dim TallyFORMAT As String = reader("TallyFormat").ToString


                                    ' strValueToInsert is still empty here, so this console trace
                                    ' carries only the column name and year; the trace after the
                                    ' lookup shows the value.
                                    Console.WriteLine("*" & strVariableName & " " & year.ToString & "-" & strValueToInsert & "'")
                                    'Call the appropriate measurement record (Plot, Tree, Regen, Image) and make sure it exists.
                                    If TableID = 1 Then
                                        ' Plot-level columns are matched by their stored name. A
                                        ' name not listed here yields "ERR:(name)" as the value
                                        ' instead of an exception, so a misconfigured column shows
                                        ' up in the report text.
                                        Select Case reader.GetString(reader.GetOrdinal("ColumnName"))
                                            Case "Aspect"
                                                strValueToInsert = aplot.Aspect.ToString
                                            Case "Compartment"
                                                strValueToInsert = aplot.Compartment.ToString
                                            Case "CountyCode"
                                                strValueToInsert = aplot.CountyCode.ToString
                                            Case "Elevation"
                                                strValueToInsert = aplot.Elevation.ToString
                                            Case "HabitatType"
                                                strValueToInsert = aplot.HabitatType.ToString
                                            Case "Landform"
                                                strValueToInsert = aplot.Landform.ToString
                                            Case "ManagementUnit"
                                                strValueToInsert = aplot.ManagementUnit.ToString
                                            Case "PerAcreExpansion"
                                                strValueToInsert = aplot.PerAcreExpansion.ToString
                                            Case "PlotTypeID"
                                                strValueToInsert = aplot.PlotTypeID.ToString
                                            Case "QuadSheet"
                                                strValueToInsert = aplot.QuadSheet.ToString
                                            Case "SlopePercent"
                                                strValueToInsert = aplot.SlopePercent.ToString
                                            Case "SlopePosition"
                                                strValueToInsert = aplot.SlopePosition.ToString
                                            Case "SoilCode"
                                                strValueToInsert = aplot.SoilCode.ToString
                                            Case "StateCode"
                                                strValueToInsert = aplot.StateCode.ToString
                                            Case "UTMEastingCoordinate"
                                                strValueToInsert = aplot.UTMEastingCoordinate.ToString
                                            Case "UTMNorthingCoordinate"
                                                strValueToInsert = aplot.UTMNorthingCoordinate.ToString
                                            Case "UTMZone"
                                                strValueToInsert = aplot.UTMZone.ToString
                                            Case Else
                                                strValueToInsert = "ERR:(" & reader.GetString(reader.GetOrdinal("ColumnName")) & ")"
                                        End Select
                                        ' SetPrtVariables receives the raw value along with both
                                        ' text slots, both accumulators, the upper-cased name and
                                        ' the two formats. What is appended below is whatever
                                        ' strText and strText1 hold after it returns.
                                        SetPrtVariables(strValueToInsert, strText, strText1, strVariable, strVariable1, strVariableName, strFORMAT, TallyFORMAT)
                                    ElseIf TableID = 2 OrElse TableID = 3 Then
                                        ' Measurement columns are looked up in this year's
                                        ' dictionary. A missing key skips SetPrtVariables and
                                        ' fills both texts with a "Field Name: ...DNE" notice.
                                        If aplot.Measurements(year).ContainsKey(reader("ColumnName").ToString) Then
                                            strValueToInsert = aplot.Measurements.Item(year).Item(reader("ColumnName").ToString)
                                            SetPrtVariables(strValueToInsert, strText, strText1, strVariable, strVariable1, strVariableName, strFORMAT, TallyFORMAT)
                                        Else
                                            strText = "Field Name: " & reader("ColumnName").ToString & "DNE"
                                            strText1 = "Field Name: " & reader("ColumnName").ToString & "DNE"
                                        End If
                                    Else
                                        ' An unrecognised TableID also skips formatting and puts a
                                        ' "Table ID: ...DNE" notice in both texts.
                                        strText = "Table ID: " & reader("TableID").ToString & "DNE"
                                        strText1 = "Table ID: " & reader("TableID").ToString & "DNE"
                                    End If
                                    Console.WriteLine(" " & strVariableName & " " & year.ToString & "-" & strValueToInsert & "', '" & strText1 & "'")


                                    ' Report types other than the three listed here append nothing
                                    ' for the column.
                                    Select Case typeofreport
                                        Case ReportType.PlotListing, ReportType.ErrorCheckListing
                                            AddChildElement(strText)
                                        Case ReportType.PlotTally
                                            ' On a tally sheet only the current period's year can
                                            ' switch to strText1, which is used when the raw value
                                            ' is empty or the literal "-1". For example, a value
                                            ' of "-1" appends strText1 in the current year but
                                            ' strText in an earlier year.
                                            If year = controller.BusinessFacade.CurrentMeasurementPeriod.PeriodYear Then
                                                If Not String.IsNullOrEmpty(strValueToInsert.ToString) And strValueToInsert.ToString <> "-1" Then
                                                    AddChildElement(strText)
                                                Else
                                                    AddChildElement(strText1)
                                                End If
                                            Else
                                                AddChildElement(strText)
                                            End If
                                    End Select


                                End While
                            End If
                            ' Every year visited ends with a line break, even when the group has
                            ' no columns.
                            AddChildElement(Environment.NewLine)
                        End Using
                    End Using 'Close PRINT

                Next 'Close year

                ' After all years, the group's accumulated summary is printed once between blank
                ' lines, and only when it is not empty.
                Select Case typeofreport
                    Case ReportType.ErrorCheckListing
                        'Print the vars that needs to be printed for the Error Checklist
                        If strVariable <> "" Then
                            AddChildElement(Environment.NewLine)
                            AddChildElement(strVariable)
                            AddChildElement(Environment.NewLine)
                            AddChildElement(Environment.NewLine)
                        End If
                    Case ReportType.PlotListing
                        'Print the vars that needs to be printed for the Plot Listing
                        If strVariable <> "" Then
                            AddChildElement(Environment.NewLine)
                            AddChildElement(strVariable)
                            AddChildElement(Environment.NewLine)
                            AddChildElement(Environment.NewLine)
                        End If
                    Case ReportType.PlotTally
                        'Print the vars that needs to be printed for the Plot Tally
                        If strVariable1 <> "" Then
                            AddChildElement(Environment.NewLine)
                            AddChildElement(strVariable1)
                            AddChildElement(Environment.NewLine)
                            AddChildElement(Environment.NewLine)
                        End If
                End Select
            Next 'Close Group

        End Using


    End Sub

End Class
