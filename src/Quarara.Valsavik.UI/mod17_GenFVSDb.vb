Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Quarara.Core.UI

''' <summary>
''' Copies plot, tree and regeneration inventory data into the FVS_StandInit and FVS_TreeInit tables
''' of an OleDb database. Each row is an INSERT ... SELECT statement built from literal values.
''' ReadFVSInitialization fills FVSInitData (mapping rows for each table), strDamageConvert (damage
''' codes) and strFVSXWalk (code crosswalk), along with the group and crosswalk counts.
''' Gen_FVS_StandInit, Gen_FVS_TreeInit and Gen_FVS_TreeInitRegen read those arrays for each record,
''' on a connection the caller keeps open, and rely on FVS_XWalk, FVS_DamageConvert and
''' Set_Groupings for lookups, damage codes and group labels. Rows are keyed by "PLT" plus the
''' six-digit plot number, which is the key FVSDeletePlot uses to remove a plot's rows before
''' FVS_DropIndex drops the indexes. Each generated statement is written to the text report, and
''' failed inserts are shown in a message box rather than raised.
''' </summary>
Public Module mod17_GenFVSDb

    ''' <summary>
    ''' Removes the FVS rows of each listed plot, then drops the FVS table indexes on the same open
    ''' connection. The key is "PLT" plus the plot number zero-padded to six digits, so plot 42
    ''' gives 'PLT000042'. Gen_FVS_StandInit, Gen_FVS_TreeInit and Gen_FVS_TreeInitRegen write this
    ''' same Stand_ID, so both stand and tree rows of the plot are matched. Database errors are not
    ''' caught here and go to the caller.
    ''' </summary>
    Sub FVSDeletePlot(ByVal controller As Quarara.Core.UI.IModuleController, ByVal plotList As System.Collections.IList, ByVal _report As VALSAVIKTextReport)

        ' The controller must be a VALSAVIKController; DirectCast throws InvalidCastException for
        ' any other IModuleController.
        Dim cnString As String = DirectCast(controller, VALSAVIKController).DBConnectionString
        Using cn As OleDbConnection = New OleDbConnection(cnString)
            cn.Open()
            ' For Each casts each list element to IPlotNumberListItem, so an element of another
            ' type throws InvalidCastException before any of its statements run.
            For Each item As IPlotNumberListItem In plotList

                ' One command object serves both deletes by swapping CommandText. Each statement
                ' is written to the report before it runs, so if a delete fails, the failing
                ' statement is the last line logged.
                Using delcmd = cn.CreateCommand()
                    delcmd.CommandType = CommandType.Text
                    delcmd.CommandText = "Delete Rows from FVS_StandInit where Stand_ID = '" & "PLT" & item.PlotNumber.ToString("D6") & "'"
                    _report.WriteLine(delcmd.CommandText)
                    delcmd.ExecuteNonQuery()
                    delcmd.CommandText = "Delete Rows from FVS_TreeInit where Stand_ID = '" & "PLT" & item.PlotNumber.ToString("D6") & "'"
                    _report.WriteLine(delcmd.CommandText)
                    delcmd.ExecuteNonQuery()
                End Using
            Next
            ' Runs once after all plots rather than once per plot. It is reached only when every
            ' delete succeeded, because an exception leaves the Using block first.
            FVS_DropIndex(cn, controller)
        End Using

    End Sub

    Sub Gen_FVS_CreateTreeIndex(ByVal controller As Quarara.Core.UI.IModuleController)

        Dim cnString As String
        ' DirectCast throws InvalidCastException unless the controller is a VALSAVIKController.
        cnString = DirectCast(controller, VALSAVIKController).DBConnectionString

        ' The nested Using blocks dispose the command and close the connection when the method
        ' returns; no statement text is set or executed here.
        Using cn As OleDbConnection = New OleDbConnection(cnString)
            cn.Open()

            Using cmd As OleDbCommand = cn.CreateCommand
                cmd.CommandType = CommandType.Text
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Builds and inserts one FVS_StandInit row for aplot from the 65 mapping rows of worksheet 1
    ''' in FVSInitData, which ReadFVSInitialization fills in its first pass. Each mapping row
    ''' becomes one SQL literal, appended to a comma-separated list. That list is then placed after
    ''' the fixed INSERT ... SELECT column list, so the position of each value decides its column.
    ''' igroupcount and iXWalkCount are the counts ReadFVSInitialization returned for the Groups
    ''' rows and the crosswalk table.
    ''' </summary>
    Sub Gen_FVS_StandInit(ByVal cn As OleDbConnection, ByVal controller As Quarara.Core.UI.IModuleController, ByVal aplot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal igroupcount As Integer, ByVal iXWalkCount As Integer, ByVal RegionCode As String, ByVal FVSInitData(,,) As String, ByVal strDamageConvert(,) As String, ByVal strFVSXWalk(,) As String, ByRef _report As VALSAVIKTextReport)

        Dim iYear As Integer
        Dim sYear As String
        '
        Dim MsmtNum As Integer

        Dim tText As String
        Dim tName As String
        Dim tSource As String
        Dim tFormat As String
        Dim tLookup As String
        Dim tDefault As String
        Dim AddQuotesBeforeInsert As Boolean = False
        '
        Dim strValue As String
        Dim strAliasValue As String
        Dim strXWalkValue As String = ""
        Dim strTemp As String = ""
        Dim TextNeedsQuotes As Boolean = True
        '
        Dim sFVS_TableName As String

        Dim businessFacade As IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade
        Dim strInsSQLColumns As String = ""

        ' The first index of FVSInitData selects the table's set of mapping rows; 1 is the
        ' FVS_StandInit set written by the first query pass.
        Dim iData As Integer = 1

        Dim jPeriodLoop As Integer

        For jPeriodLoop = 1 To 65 'This is the number of fvs variables in the spreadsheet

            ' A comma goes before every value except the first. This keeps one value per mapping
            ' row, apart from the Stand_ID row, which adds two values in one step.
            If jPeriodLoop > 1 Then strInsSQLColumns = strInsSQLColumns & ","
            ' strValue starts as the SQL keyword null, so a branch that assigns nothing still
            ' yields a valid NULL literal.
            strValue = "null"
            strAliasValue = ""
            ' The slots follow the layout ReadFVSInitialization writes: 1 measurement number minus
            ' one, 2 period year, 3 FVS field name, 4 FVS data type, 5 lookup table name, 6
            ' literal FVS value, 7 CFI column name, 8 CFI table name, 9 the isText/NotText flag.
            ' Under these local names, tText is the CFI table name and strTemp is the literal
            ' value.
            sFVS_TableName = FVSInitData(iData, jPeriodLoop, 1)
            sYear = FVSInitData(iData, jPeriodLoop, 2)
            tDefault = FVSInitData(iData, jPeriodLoop, 3)
            tFormat = FVSInitData(iData, jPeriodLoop, 4)
            tLookup = FVSInitData(iData, jPeriodLoop, 5)
            strTemp = FVSInitData(iData, jPeriodLoop, 6)
            tName = FVSInitData(iData, jPeriodLoop, 7)
            tText = FVSInitData(iData, jPeriodLoop, 8)
            tSource = FVSInitData(iData, jPeriodLoop, 9)

            If tSource = "isTEXT" Then
                AddQuotesBeforeInsert = True
            End If

            ' Rows linked to a CFI table take their value from the plot. Rows without one use the
            ' Groups label or the literal value from slot 6, handled in the Else branch.
            If String.IsNullOrEmpty(tText) = False Then
                'database table of 'Plots', 'PlotMeasurements', 'PlotCustomMeasurements', Trees, TreeMeasurements', 'TreeCustomMeasurements', boolean, constant, etc
                If tText = "Plots" Or tText = "Trees" Then
                    MsmtNum = 0
                Else
                    If String.IsNullOrEmpty(FVSInitData(iData, jPeriodLoop, 1).ToString) = False Then
                        ' Slot 1 already holds MeasurementNumber minus one, so a stored 2, which
                        ' comes from measurement 3, gives MsmtNum 1 here.
                        MsmtNum = CType(FVSInitData(iData, jPeriodLoop, 1), Integer) - 1

                    Else
                        MsmtNum = -1
                    End If

                    iYear = CType(FVSInitData(iData, jPeriodLoop, 2), Integer)
                End If
                ' tText is re-read from slot 8. An empty table name becomes "XX", which matches no
                ' Case below, so strValue keeps its initial null.
                If String.IsNullOrEmpty(FVSInitData(iData, jPeriodLoop, 8)) = False Then
                    tText = FVSInitData(iData, jPeriodLoop, 8)
                Else
                    tText = "XX" 'This is a way to say if no value from the spreadsheet then leave null
                End If
                ' When the FVS field is Stand_ID or Stand_CN, the row adds two values: the quoted
                ' stand key and the bare plot number, for the Stand_ID and PlotNumber columns.
                ' Plot 42 gives 'PLT000042', 42. This is how 65 mapping rows can fill the 66
                ' columns listed in the INSERT.
                tDefault = FVSInitData(iData, jPeriodLoop, 3)
                'trap for the special case where this is set to the Stand_ID or Stand_CN
                If tDefault = "Stand_CN" Or tDefault = "Stand_ID" Then
                    'Create the stand id from the plot number padded with 0's, followed by the plot number
                    strValue = "'" & "PLT" & aplot.PlotNumber.ToString("D6") & "', " & aplot.PlotNumber.ToString()
                Else

                    ' Only Plots, PlotMeasurements and PlotCustomMeasurements are read here; any
                    ' other CFI table name leaves the value as null.
                    Select Case tText

                        Case "Plots"
                            ' A CFI column name not listed below leaves strValue as "null". The
                            ' crosswalk and empty checks after this Select still run on it.
                            Select Case tName
                                Case "Aspect"
                                    ' Aspect codes 1–8 and the compass letters map to degrees in
                                    ' 45-degree steps, with 0 and 9 also mapping to 0. For
                                    ' example, "3" or "E" becomes 90 and "NW" becomes 315. Any
                                    ' other text, such as an aspect already given in degrees,
                                    ' passes through unchanged.
                                    strValue = aplot.Aspect.ToString
                                    Select Case strValue
                                        Case "0"
                                            strValue = "0"
                                        Case "1"
                                            strValue = "0"
                                        Case "N"
                                            strValue = "0"
                                        Case "2"
                                            strValue = "45"
                                        Case "NE"
                                            strValue = "45"
                                        Case "3"
                                            strValue = "90"
                                        Case "E"
                                            strValue = "90"
                                        Case "4"
                                            strValue = "135"
                                        Case "SE"
                                            strValue = "135"
                                        Case "5"
                                            strValue = "180"
                                        Case "S"
                                            strValue = "180"
                                        Case "6"
                                            strValue = "225"
                                        Case "SW"
                                            strValue = "225"
                                        Case "7"
                                            strValue = "270"
                                        Case "W"
                                            strValue = "270"
                                        Case "8"
                                            strValue = "315"
                                        Case "NW"
                                            strValue = "315"
                                        Case "9"
                                            strValue = "0"
                                    End Select
                                Case "SlopePercent"
                                    strValue = aplot.SlopePercent.ToString
                                Case "Elevation"
                                    ' For the ElevFt column, a positive value under 100 is
                                    ' multiplied by 1000 (12 becomes 12000), a value of 100 or
                                    ' more is kept, and zero, negative or empty values become
                                    ' Null. A non-numeric elevation makes CType throw
                                    ' InvalidCastException.
                                    strValue = aplot.Elevation.ToString
                                    If tDefault = "ElevFt" Then
                                        If Len(strValue) > 0 Then
                                            If CType(strValue, Integer) <= 0 Then
                                                strValue = "Null"
                                            Else
                                                If CType(strValue, Integer) < 100 Then
                                                    strValue = (CType(strValue, Integer) * 1000).ToString
                                                End If
                                            End If
                                        Else
                                            strValue = "Null"
                                        End If
                                    Else
                                        ' For any other FVS column, a positive elevation is kept
                                        ' as it is, whether below 100 or not, and zero, negative
                                        ' or empty values become Null.
                                        If Len(strValue) > 0 Then
                                            If CType(strValue, Integer) <= 0 Then
                                                strValue = "Null"
                                            Else
                                                If CType(strValue, Integer) < 100 Then
                                                    strValue = aplot.Elevation.ToString
                                                End If
                                            End If
                                        Else
                                            strValue = "Null"
                                        End If
                                    End If

                                Case "StateCode"
                                    strValue = aplot.StateCode.ToString
                                Case "CountyCode"
                                    strValue = aplot.CountyCode.ToString
                                Case "PerAcreExpansion"
                                    strValue = aplot.PerAcreExpansion.ToString
                                Case "Compartment"
                                    strValue = aplot.Compartment.ToString
                            End Select
                            ' With a lookup table named, the plot value is replaced by its
                            ' crosswalked FVS code, found by FVS field name and CFI value. If no
                            ' crosswalk row matches, FVS_XWalk returns "Null", so the column is
                            ' written as NULL.
                            If tLookup <> "" Then
                                FVS_XWalk(tDefault, strValue, strXWalkValue, iXWalkCount, strFVSXWalk)
                                strValue = strXWalkValue
                            End If
                            ' An empty result is turned into the SQL keyword so the value list
                            ' never gets an empty slot between commas.
                            If strValue = "" Then strValue = "Null"
                        Case "PlotMeasurements", "PlotCustomMeasurements"
                            ' A field missing from this period's measurements leaves the value
                            ' null. The period year in iYear must be a key of aplot.Measurements.
                            If aplot.Measurements(iYear).ContainsKey(tName) Then
                                ' For MeasurementDate only the calendar year is written. If the
                                ' date is empty or "-1", the whole method returns at this point,
                                ' so no FVS_StandInit row is inserted for this plot.
                                If tName = "MeasurementDate" Then
                                    If String.IsNullOrEmpty(aplot.Measurements(iYear).Item(tName)) = False Then
                                        If aplot.Measurements(iYear).Item(tName).ToString <> "-1" Then
                                            strValue = Year(CDate(aplot.Measurements(iYear).Item(tName))).ToString

                                        Else
                                            Exit Sub
                                        End If

                                    Else
                                        Exit Sub
                                    End If
                                ElseIf tName = "StockabilityPct" Then
                                    ' The stockability percent defaults to 100 when the field is
                                    ' empty. For example, a value of "30" gives 30, and CType
                                    ' throws on a non-numeric value.
                                    Dim StockabilityFactor_asInteger As Integer
                                    If String.IsNullOrEmpty(aplot.Measurements(iYear).Item(tName)) = False Then
                                        StockabilityFactor_asInteger = CType(aplot.Measurements(iYear).Item(tName), Integer)
                                    Else
                                        StockabilityFactor_asInteger = 100
                                    End If
                                    ' For region "0P", the StockabilityFactor code decides the
                                    ' result. Codes 1 and 8 give 100; codes 2–7 and 9 give 100
                                    ' minus the percent, so 30 gives 70; a missing factor gives
                                    ' 100; and any other code leaves null. In every other region,
                                    ' the percent itself is written.
                                    If RegionCode = "0P" Then
                                        If String.IsNullOrEmpty(aplot.Measurements(iYear).Item("StockabilityFactor")) = False Then
                                            Select Case aplot.Measurements(iYear).Item("StockabilityFactor")
                                                Case "1"
                                                    strValue = "100"
                                                Case "2", "3", "4", "5", "6", "7", "9"
                                                    strValue = (100 - StockabilityFactor_asInteger).ToString()
                                                Case "8"
                                                    strValue = "100"
                                            End Select
                                        Else
                                            strValue = "100"
                                        End If
                                    Else
                                        strValue = StockabilityFactor_asInteger.ToString()
                                    End If
                                Else
                                    ' Empty measurement values become null. Otherwise the value
                                    ' may be crosswalked through the lookup table, and it is
                                    ' quoted when slot 4 says TEXT.
                                    If String.IsNullOrEmpty(aplot.Measurements(iYear).Item(tName)) = False Then
                                        strValue = aplot.Measurements(iYear).Item(tName).ToString
                                        If tLookup <> "" Then
                                            FVS_XWalk(tDefault, aplot.Measurements(iYear).Item(tName), strXWalkValue, iXWalkCount, strFVSXWalk)
                                            strValue = strXWalkValue
                                        End If
                                        If FVSInitData(iData, jPeriodLoop, 4) = "TEXT" Then
                                            ' Quotes are doubled before wrapping, so O'Hara
                                            ' becomes 'O''Hara' and stays a single SQL string
                                            ' literal.
                                            strValue = "'" & EscapeSqlText(strValue) & "'"
                                        End If
                                    Else
                                        strValue = "null"
                                    End If
                                End If
                            End If
                    End Select
                End If

                ' "-1" is the missing-value marker in the source data. The quoted form catches a
                ' TEXT field that was wrapped just above.
                If strValue = "'-1'" Or strValue = "-1" Then
                    strValue = "Null"
                End If
                strInsSQLColumns = strInsSQLColumns & strValue
            Else
                ' The Groups column starts as the quoted label 'All_Plots'. When Groups mapping
                ' rows exist, Set_Groupings replaces it through its ByRef argument with a longer
                ' quoted label list.
                If tDefault = "Groups" Then

                    strAliasValue = "'All_Plots'"

                    If igroupcount > 0 Then
                        Set_Groupings(cn, controller, aplot, strAliasValue, igroupcount, FVSInitData)

                    End If
                    strInsSQLColumns = strInsSQLColumns & strAliasValue
                Else
                    ' Rows without a CFI table insert the literal from slot 6. TEXT literals are
                    ' quoted with quotes doubled, and other literals go in as written, so they
                    ' must already be valid SQL. An empty literal, or the word null, becomes NULL.
                    If FVSInitData(iData, jPeriodLoop, 4) = "TEXT" Then

                        If String.IsNullOrEmpty(strTemp) = False Then
                            strInsSQLColumns = strInsSQLColumns & "'" & EscapeSqlText(strTemp) & "'"
                        Else
                            strInsSQLColumns = strInsSQLColumns & "Null"
                        End If
                    Else
                        If String.IsNullOrEmpty(strTemp) = False Then
                            If strTemp = "null" Then
                                strInsSQLColumns = strInsSQLColumns & "Null"
                            Else
                                strInsSQLColumns = strInsSQLColumns & strTemp
                            End If
                        Else
                            strInsSQLColumns = strInsSQLColumns & "Null"
                        End If
                    End If
                End If
            End If
        Next jPeriodLoop

        ' The list names 66 columns. The SELECT of literals that follows must provide exactly 66
        ' values in this order, or the database rejects the statement.
        Dim Insert_Command_String1 As String = "INSERT INTO FVS_StandInit ( Stand_ID, PlotNumber, Variant, Inv_Year, " &
                                          "Groups, AddFiles, FVSKeywords, Latitude, Longitude, Region,  " &
                                          "      Forest, District, Compartment, Location, Ecoregion, PV_Code, PV_Ref_Code, Age, " &
                                          "Aspect, Slope, Elevation, ElevFt, " &
                                          "        Basal_Area_Factor, Inv_Plot_Size, Brk_DBH, Num_Plots, NonStk_Plots, Sam_Wt, Stk_Pcnt, DG_Trans, DG_Measure, HTG_Trans, " &
                                          "        HTG_Measure, Mort_Measure, Max_BA, Max_SDI, Site_Species, Site_Index, Model_Type, Physio_Region, " &
                                          "Forest_Type, State, County, " &
                                          "        Fuel_Model, Fuel_0_25_H, Fuel_25_1_H, Fuel_1_3_H, Fuel_3_6_H, Fuel_6_12_H, Fuel_12_20_H, Fuel_20_35_H, Fuel_35_50_H, Fuel_gt_50_H, " &
                                          "        Fuel_0_25_S, Fuel_25_1_S, Fuel_1_3_S, Fuel_3_6_S, Fuel_6_12_S, Fuel_12_20_S, Fuel_20_35_S, Fuel_35_50_S, Fuel_gt_50_S, " &
                                          "        Fuel_Litter, Fuel_Duff, Photo_Ref, Photo_code ) " &
                                          "SELECT "

        Dim Insert_StandInit1 As OleDb.OleDbCommand = Nothing

        ' An OleDb error here only shows a message. The next Try then runs with whatever command
        ' object exists.
        Try
            Insert_StandInit1 = New OleDb.OleDbCommand(strInsSQLColumns, cn)
        Catch InsertEx As OleDb.OleDbException
            MsgBox("Error on Plot connection connect")
        End Try

        Try
            ' CommandText is replaced by the full statement, and the same text is logged before
            ' execution, so a failing INSERT appears in the report.
            Insert_StandInit1.CommandText = Insert_Command_String1 + strInsSQLColumns
            _report.WriteLine(Insert_Command_String1 + strInsSQLColumns)
            ' An OleDbException from the insert is shown in a message box and not rethrown, so the
            ' caller carries on with the next plot.
            Insert_StandInit1.ExecuteNonQuery()
        Catch InsertEx As OleDb.OleDbException
            MsgBox("Error on FVS Plot Insert command execute.")
        End Try
    End Sub

    ''' <summary>
    ''' Makes a value safe to place between single quotes in the generated SQL by doubling each
    ''' quote; "it's" becomes "it''s". Nothing becomes an empty string, so the literal is written as
    ''' ''.
    ''' </summary>
    Private Function EscapeSqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds the Groups label for aplot from the mapping rows of worksheet 4 and returns it
    ''' through strGroupValue, replacing the caller's value. Each row adds a "Name_value " token.
    ''' The token's value comes from a plot property of that name, or else from a measurement field
    ''' for the row's period year. The finished label is one quoted literal ending in All_Plots.
    ''' </summary>
    Private Sub Set_Groupings(ByVal cn As OleDbConnection, ByVal controller As Quarara.Core.UI.IModuleController, ByVal aplot As Quarara.Business.Valsavik.Inventory.IPlot, ByRef strGroupValue As String, ByVal igroupcount As Integer, ByVal FVSInitData(,,) As String)

        Dim MsmtNum As Integer
        Dim businessFacade As IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade
        Dim iYear As Integer
        Dim sMsmtNum, sYear, tDefault, tFormat, tLookup, tText, tName, tSource As String

        ' Worksheet 4 holds the Groups rows that ReadFVSInitialization reads in its fourth pass.
        ' igroupcount is the number of rows it read.
        Dim iFVS As Integer = 4
        Dim strTemp As String = ""
        Dim iElem As Integer

        ' The opening quote is written here and the closing quote is added after the loop, so
        ' every token lands inside one SQL string literal.
        strGroupValue = "'"

        For iElem = 1 To igroupcount

            sMsmtNum = FVSInitData(iFVS, iElem, 1)
            sYear = FVSInitData(iFVS, iElem, 2)
            tDefault = FVSInitData(iFVS, iElem, 3)
            tFormat = FVSInitData(iFVS, iElem, 4)
            tLookup = FVSInitData(iFVS, iElem, 5)
            strTemp = FVSInitData(iFVS, iElem, 6)
            tName = FVSInitData(iFVS, iElem, 7)
            tText = FVSInitData(iFVS, iElem, 8)
            tSource = FVSInitData(iFVS, iElem, 9)
            ' ReadFVSInitialization always writes numbers into slots 1 and 2, so these conversions
            ' succeed for the rows it filled. iYear is the period year used to index the plot's
            ' measurements.
            MsmtNum = CType(sMsmtNum, Integer)
            iYear = CType(sYear, Integer)

            ' A row with no CFI column name adds no token but does not stop the loop.
            If tName IsNot Nothing Then
                ' Reflection checks for a public property of that name on the plot's runtime type.
                ' CallByName then reads it late-bound. A property value of Nothing gives an empty
                ' value, as in "Compartment_".
                If aplot.GetType().GetProperty(tName) IsNot Nothing Then

                    strGroupValue = strGroupValue & EscapeSqlText(tName) & "_" & EscapeSqlText(CStr(CallByName(aplot, tName, CallType.Get))) & " "

                ElseIf aplot.HasMeasurementField(tName) AndAlso String.IsNullOrEmpty(aplot.GetMeasurementForPeriod(iYear, tName)) = False Then

                    'a cfide field was found in the dynamic field list
                    If aplot.Measurements(iYear).Item(tName).ToString() <> "-1" Then
                        strGroupValue = strGroupValue & EscapeSqlText(tName) & "_" & EscapeSqlText(aplot.Measurements(iYear).Item(tName).ToString()) & " "
                    Else
                        strGroupValue = strGroupValue & EscapeSqlText(tName) & "_" & "Null "
                    End If
                Else
                    ' The first row that is neither a property nor a filled measurement field ends
                    ' the scan. Tokens gathered so far are kept, and later rows are skipped.
                    Exit For
                End If
            End If
        Next

        ' With a Compartment property of 12 and an Owner field of "3", the result is
        ' 'Compartment_12 Owner_3  All_Plots'. The doubled space comes from each token's trailing
        ' space plus the separator added here.
        strGroupValue = strGroupValue & " " & "All_Plots'"

    End Sub

    ''' <summary>
    ''' Inserts one FVS_TreeInit row for a regeneration record. The row uses the same plot key as
    ''' the stand row, Tree_ID 0, history 0, the species, a DBH and a per-acre stem count. All other
    ''' columns are Null. The FVSInitData mapping rows are not consulted, so regeneration rows
    ''' always have this fixed shape.
    ''' </summary>
    Sub Gen_FVS_TreeInitRegen(ByVal cn As OleDbConnection, ByVal controller As Quarara.Core.UI.IModuleController, ByVal whichstatus As TreeTrackingType, ByVal aplot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal currentregen As Quarara.Business.Valsavik.Inventory.IRegen, ByVal FVSInitData(,,) As String, ByVal strDamageConvert(,) As String, ByRef _report As VALSAVIKTextReport)

        Dim Insert_Command_String1 As String = ""

        Dim businessFacade As IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade
        Dim currentTree As String = ""

        Dim strStand_ID As String = ""
        Dim strStandPlot_ID As String = ""
        Dim strPlot_ID As String = ""
        Dim strTree_ID As String = ""
        Dim strTree_Count As String = ""
        Dim strHistory As String = ""
        Dim strSpecies As String = ""
        Dim strDBH As String = ""
        Dim strDG As String = ""
        Dim strHt As String = ""
        Dim strHTG As String = ""
        Dim strHtTopK As String = ""
        Dim strCrRatio As String = ""
        Dim strDamage1 As String = ""
        Dim strSeverity1 As String = ""
        Dim strDamage2 As String = ""
        Dim strSeverity2 As String = ""
        Dim strDamage3 As String = ""
        Dim strSeverity3 As String = ""
        Dim strTreeValue As String = ""
        Dim strPrescription As String = ""
        Dim strAge As String = ""
        Dim strSlope As String = ""
        Dim strAspect As String = ""
        Dim strPV_Code As String = ""
        Dim strTopoCode As String = ""
        Dim strSitePrep As String = ""

        Insert_Command_String1 = "INSERT INTO FVS_TreeInit (" &
                        "             Stand_ID, StandPlot_ID, Plot_ID, Tree_ID, Tree_Count, History, Species, " &
                        "             DBH, DG, Ht, HTG, HtTopK, CrRatio, Damage1, Severity1, Damage2, Severity2, Damage3, Severity3, " &
                        "             TreeValue, Prescription, Age, Slope, Aspect, PV_Code, TopoCode, SitePrep ) " &
                        "SELECT "

        'we are only going here for the current year
        strStand_ID = "'PLT" & currentregen.PlotNumber.ToString("D6") & "'"
        ' Stand_ID and StandPlot_ID get the same quoted key. Plot_ID is the padded number without
        ' quotes, so it reaches the SQL as an unquoted literal such as 000042.
        strStandPlot_ID = "'PLT" & currentregen.PlotNumber.ToString("D6") & "'"
        strPlot_ID = currentregen.PlotNumber.ToString("D6")
        strTree_ID = "0"
        ' StemCount and CalcDBH must be numeric strings. CSng throws InvalidCastException on an
        ' empty or non-numeric value, which stops this record before anything is inserted.
        strTree_Count = currentregen.LogElements.Item("StemCount")

        strHistory = "0"
        ' The species code is quoted with quotes doubled, so it is inserted as text.
        strSpecies = "'" & EscapeSqlText(currentregen.LogElements.Item("SpeciesCode").ToString) & "'"
        strDBH = currentregen.CalcElements.Item("CalcDBH")
        ' A calculated DBH of zero is raised to 0.1, so a regeneration row never carries a zero
        ' diameter.
        If CSng(strDBH) = 0 Then
            strDBH = "0.1"
        End If
        If CSng(strDBH) = 0 Then
            strDBH = "0.1"
        End If

        Dim PlotAcres As Single = aplot.PerAcreExpansion
        ' The absolute value of the regeneration expansion factor is used, so a negative stored
        ' factor still gives a positive count. For example, 4 stems with a factor of -10 give a
        ' Tree_Count of 40.
        Dim RegenAcres As Single = Math.Abs(CSng(currentregen.CalcElements.Item("PerAcreExpansion")))
        'The stem count is multiplied by the regeneration expansion factor.
        strTree_Count = CStr(CSng(strTree_Count) * RegenAcres)

        ' Regeneration has no growth, damage or site data, so the remaining 20 columns are written
        ' as SQL NULL.
        strDG = "Null"
        strHTG = "Null"
        strHtTopK = "Null"
        strCrRatio = "Null"

        strHt = "Null"
        strDamage1 = "Null"
        strSeverity1 = "Null"
        strDamage2 = "Null"
        strSeverity2 = "Null"
        strDamage3 = "Null"
        strSeverity3 = "Null"
        strTreeValue = "Null"
        strPrescription = "Null"
        strAge = "Null"
        strSlope = "Null"
        strAspect = "Null"
        strPV_Code = "Null"
        strTopoCode = "Null"
        strSitePrep = "Null"
        ' Values follow the column list exactly: 27 columns, 27 values. A value added or removed
        ' here must be matched in the INSERT text above.
        Insert_Command_String1 = Insert_Command_String1 _
                                 & strStand_ID & "," _
                                 & strStandPlot_ID & "," _
                                 & strPlot_ID & "," _
                                 & strTree_ID & "," _
                                 & strTree_Count & "," _
                                 & strHistory & "," _
                                 & strSpecies & "," _
                                 & strDBH & "," _
                                 & strDG & "," _
                                 & strHt & "," _
                                 & strHTG & "," _
                                 & strHtTopK & "," _
                                 & strCrRatio & "," _
                                 & strDamage1 & "," _
                                 & strSeverity1 & "," _
                                 & strDamage2 & "," _
                                 & strSeverity2 & "," _
                                 & strDamage3 & "," _
                                 & strSeverity3 & "," _
                                 & strTreeValue & "," _
                                 & strPrescription & "," _
                                 & strAge & "," _
                                 & strSlope & "," _
                                 & strAspect & "," _
                                 & strPV_Code & "," _
                                 & strTopoCode & "," _
                                 & strSitePrep
        ' The statement is logged before execution, so a failing statement still appears in the
        ' report.
        _report.WriteLine(Insert_Command_String1)

        Dim Insert_TreeInit1 As OleDb.OleDbCommand = Nothing

        Try
            Insert_TreeInit1 = New OleDb.OleDbCommand(Insert_Command_String1, cn)
        Catch InsertEx As OleDb.OleDbException
            MsgBox("Error on Regen connection connect")
        End Try

        ' Execution errors show a message only and are not rethrown, so the caller moves on to the
        ' next record.
        Try
            Insert_TreeInit1.CommandText = Insert_Command_String1
            Insert_TreeInit1.ExecuteNonQuery()
        Catch InsertEx As OleDb.OleDbException
            MsgBox("Error on Regen command execute")
        End Try

    End Sub

    ''' <summary>
    ''' Builds and inserts one FVS_TreeInit row for atree from the 27 mapping rows of worksheet 2 in
    ''' FVSInitData. Each row's FVS field name, in slot 3, chooses which of the 27 column variables
    ''' it fills. The final value order comes from the fixed concatenation, not from the row order.
    ''' A column with no mapping row stays Null. Trees whose History resolves to 9 are not inserted.
    ''' </summary>
    Sub Gen_FVS_TreeInit(ByVal cn As OleDbConnection, ByVal controller As Quarara.Core.UI.IModuleController, ByVal whichstatus As TreeTrackingType, ByVal iXWalkCount As Integer, ByVal aplot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal atree As Quarara.Business.Valsavik.Inventory.ITree, ByVal FVSInitData(,,) As String, ByVal strDamageConvert(,) As String, ByVal strFVSXWalk(,) As String, ByRef _report As VALSAVIKTextReport)

        Dim Insert_Command_String1 As String = ""

        Dim businessFacade As IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade

        ' Every column starts as the SQL keyword Null, so a column no mapping row reaches still
        ' produces a valid value.
        Dim strStand_ID As String = "Null"
        Dim strStandPlot_ID As String = "Null"
        Dim strPlot_ID As String = "Null"
        Dim strTree_ID As String = "Null"
        Dim strTree_Count As String = "Null"
        Dim strHistory As String = "Null"
        Dim strSpecies As String = "Null"
        Dim strDBH As String = "Null"
        Dim strDG As String = "Null"
        Dim strHt As String = "Null"
        Dim strHTG As String = "Null"
        Dim strHtTopK As String = "Null"
        Dim strCrRatio As String = "Null"
        Dim strDamage1 As String = "Null"
        Dim strSeverity1 As String = "Null"
        Dim strDamage2 As String = "Null"
        Dim strSeverity2 As String = "Null"
        Dim strDamage3 As String = "Null"
        Dim strSeverity3 As String = "Null"
        Dim strTreeValue As String = "Null"
        Dim strPrescription As String = "Null"
        Dim strAge As String = "Null"
        Dim strSlope As String = "Null"
        Dim strAspect As String = "Null"
        Dim strPV_Code As String = "Null"
        Dim strTopoCode As String = "Null"
        Dim strSitePrep As String = "Null"

        Dim strDetails As String = ""

        Dim jPeriodLoop As Integer
        Dim strValue As String

        'for the tree init table
        Dim sYear As String
        Dim sFVS_TableName As String
        Dim UniqueTreeNumber As Integer
        Dim TreeMeasurementIndex As Integer

        Dim tText As String
        Dim tName As String
        Dim tSource As String
        Dim tFormat As String
        Dim tLookup As String
        Dim tDefault As String
        Dim AddQuotesBeforeInsert As Boolean = False
        '
        Dim strAliasValue As String
        Dim DamageValue As String = "Null"
        Dim SeverityValue As String = "Null"

        Dim TextNeedsQuotes As Boolean = True
        Insert_Command_String1 = "INSERT INTO FVS_TreeInit (" &
                                    "             Stand_ID, StandPlot_ID, Plot_ID, Tree_ID, Tree_Count, History, Species, " &
                                    "             DBH, DG, Ht, HTG, HtTopK, CrRatio, Damage1, Severity1, Damage2, Severity2, Damage3, Severity3, " &
                                    "             TreeValue, Prescription, Age, Slope, Aspect, PV_Code, TopoCode, SitePrep ) " &
                                    "SELECT "
        'for the tree init table
        Dim iData As Integer = 2 'This is the worksheet number for the FVS - Stand -Tree spreadsheet.

        For jPeriodLoop = 1 To 27 'This is the number of fvs variables in the spreadsheet
            strValue = "null"
            strAliasValue = ""
            sFVS_TableName = FVSInitData(iData, jPeriodLoop, 1)
            sYear = FVSInitData(iData, jPeriodLoop, 2)
            tDefault = FVSInitData(iData, jPeriodLoop, 3)
            tFormat = FVSInitData(iData, jPeriodLoop, 4)
            tLookup = FVSInitData(iData, jPeriodLoop, 5)
            strDetails = FVSInitData(iData, jPeriodLoop, 6)
            tName = FVSInitData(iData, jPeriodLoop, 7)
            tText = FVSInitData(iData, jPeriodLoop, 8)
            tSource = FVSInitData(iData, jPeriodLoop, 9)

            If tSource = "isTEXT" Then
                AddQuotesBeforeInsert = True
            End If

            ' A filled slot 1 sets the tree number. Slot 2 gives TreeMeasurementIndex, the period
            ' year used as the key into Measurements and CalculatedPeriods. An empty slot 1 keeps
            ' the index from the previous row, or 0 on the first row.
            If String.IsNullOrEmpty(sFVS_TableName) = False Then
                UniqueTreeNumber = CType(sFVS_TableName, Integer) - 1
                TreeMeasurementIndex = CType(sYear, Integer)
            End If

            ' Matching is on the exact FVS field name. A name not listed here leaves every column
            ' unchanged.
            Select Case tDefault

                'this is necessary for the FVS_TreeInit table of the FVS database
                Case "Stand_ID"
                    strStand_ID = "'PLT" & atree.PlotNumber.ToString("D6") & "'"
                Case "StandPlot_ID"
                    strStandPlot_ID = "'PLT" & atree.PlotNumber.ToString("D6") & "'"
                Case "Plot_ID"
                    strPlot_ID = atree.PlotNumber.ToString("D6")
                Case "Tree_ID"
                    strTree_ID = atree.TreeNumber.ToString
                Case "Tree_Count"
                    ' Tree_Count is the absolute per-acre expansion from the tree's calculated
                    ' period. For example, -6.018 becomes 6.018. CType throws if the key is
                    ' missing or the value is not numeric.
                    strTree_Count = Math.Abs(CType(atree.CalculatedPeriods.Item(TreeMeasurementIndex).Item("PerAcreExpansion"), Single)).ToString
                Case "History"

                    ' History is set from one of three tracking schemes, chosen by whichstatus,
                    ' and stays 0 if none applies. CInt throws if the chosen field is empty or not
                    ' numeric.
                    strHistory = "0"
                    If whichstatus = TreeTrackingType.[Class] Then
                        ' Tree class: codes 1–4 and 9 give 0, class 5 gives 7, classes 6–8 give 6,
                        ' and anything else gives 9. A 9 means the tree is not inserted.
                        Select Case CInt(atree.Measurements.Item(TreeMeasurementIndex).Item("TreeClass"))
                            Case 1, 2, 3, 4, 9
                                strHistory = "0"
                            Case 5
                                strHistory = "7"
                            Case 6, 7, 8
                                strHistory = "6"
                            Case Else
                                strHistory = "9"
                        End Select
                    ElseIf whichstatus = TreeTrackingType.Status Then
                        ' Tree status: Select Case stops at the first matching Case, so status 4
                        ' gives 0 and only status 5 gives 6. Any other status gives 9, and the
                        ' tree is then not inserted.
                        Select Case CInt(atree.Measurements.Item(TreeMeasurementIndex).Item("TreeStatus"))
                            Case 1, 2, 3, 4
                                strHistory = "0"
                            Case 4, 5
                                strHistory = "6"
                            Case Else
                                strHistory = "9"
                        End Select
                    ElseIf whichstatus = TreeTrackingType.History Then
                        ' Tree history: 0 and 5 give 0, 1 gives 7, and 3 and 4 give 6. Every other
                        ' value, including 2 and 9, gives 9, and the tree is then not inserted.
                        Select Case CInt(atree.Measurements.Item(TreeMeasurementIndex).Item("TreeHistory"))
                            Case 0
                                ' Measured First time
                                strHistory = "0"
                            Case 1
                                ' Died since last measurement
                                strHistory = "7"
                            Case 3, 4
                                ' Newly entered trees
                                strHistory = "6"
                            Case 5
                                ' Retired, no longer measured
                                strHistory = "0"
                            Case 9
                                ' Cut since last measurement
                                strHistory = "9"
                            Case Is > 5
                                strHistory = "9"
                            Case Else
                                strHistory = "9"
                        End Select
                    End If

                Case "Species"
                    ' The numeric species code is converted to text and quoted, so it goes in as
                    ' an FVS text value.
                    strSpecies = "'" & EscapeSqlText(atree.SpeciesCode.ToString) & "'"

                Case "DBH"
                    ' DBH is read from the calculated period. A "-1" marker is written as 0, and a
                    ' missing field stays Null.
                    strDBH = "Null"
                    If String.IsNullOrEmpty(tName) = False Then
                        If atree.CalculatedPeriods(TreeMeasurementIndex).ContainsKey(tName) Then
                            If atree.CalculatedPeriods.Item(TreeMeasurementIndex).Item(tName) <> "-1" Then
                                strDBH = atree.CalculatedPeriods.Item(TreeMeasurementIndex).Item(tName)
                            Else
                                strDBH = CType(0, Integer).ToString()
                            End If

                        End If
                    End If
                Case "DG"
                    ' DG, Ht and HTG are read from the calculated period. Unlike DBH, a "-1"
                    ' marker leaves these columns Null rather than 0.
                    strDG = "Null"
                    If String.IsNullOrEmpty(tName) = False Then
                        If atree.CalculatedPeriods(TreeMeasurementIndex).ContainsKey(tName) Then
                            If atree.CalculatedPeriods.Item(TreeMeasurementIndex).Item(tName) <> "-1" Then
                                strDG = atree.CalculatedPeriods.Item(TreeMeasurementIndex).Item(tName)
                            End If
                        End If
                    End If

                Case "Ht"
                    strHt = "Null"
                    If String.IsNullOrEmpty(tName) = False Then
                        If atree.CalculatedPeriods(TreeMeasurementIndex).ContainsKey(tName) Then
                            If atree.CalculatedPeriods.Item(TreeMeasurementIndex).Item(tName) <> "-1" Then
                                strHt = atree.CalculatedPeriods.Item(TreeMeasurementIndex).Item(tName)
                            End If
                        End If
                    End If

                Case "HTG"
                    strHTG = "Null"
                    If String.IsNullOrEmpty(tName) = False Then
                        If atree.CalculatedPeriods(TreeMeasurementIndex).ContainsKey(tName) Then
                            If atree.CalculatedPeriods.Item(TreeMeasurementIndex).Item(tName) <> "-1" Then
                                strHTG = atree.CalculatedPeriods.Item(TreeMeasurementIndex).Item(tName)
                            End If
                        End If
                    End If

                Case "HtTopK"
                    ' HtTopK is always written as 0, whatever the mapping row holds.
                    strHtTopK = "0"

                Case "CrRatio"
                    ' Crown ratio is read from the raw measurements, not the calculated period,
                    ' and "-1" becomes 0. When a lookup table is named, the value is crosswalked.
                    ' An unmatched value then becomes "Null", even if a ratio was found.
                    strCrRatio = "Null"
                    If String.IsNullOrEmpty(tName) = False Then
                        If atree.Measurements(TreeMeasurementIndex).ContainsKey(tName) Then
                            If atree.Measurements(TreeMeasurementIndex).Item(tName) <> "-1" Then
                                strCrRatio = atree.Measurements.Item(TreeMeasurementIndex).Item(tName)
                            Else
                                strCrRatio = CType(0, Integer).ToString()
                            End If
                        End If
                        If tLookup <> "" Then
                            FVS_XWalk(tDefault, strCrRatio, strAliasValue, iXWalkCount, strFVSXWalk)
                            strCrRatio = strAliasValue
                        End If
                    End If
                ' A Damage row fills both its damage and severity columns through
                ' FVS_DamageConvert. slot 6 selects the conversion, and 1, 2 or 3 sets which
                ' problem code the scan starts from. DamageValue and SeverityValue are reset
                ' inside each call, so one slot's result does not carry into the next.
                Case "Damage1"

                    If String.IsNullOrEmpty(tName) = False Then
                        FVS_DamageConvert(controller, tText, tName, strValue, strDetails, 1, DamageValue, SeverityValue, TreeMeasurementIndex, atree, strDamageConvert, _report)
                        strDamage1 = DamageValue
                        strSeverity1 = SeverityValue
                    End If
                ' Severity rows need no work of their own, because the matching Damage row already
                ' set them.
                Case "Severity1"
                Case "Damage2"
                    If String.IsNullOrEmpty(tName) = False Then
                        FVS_DamageConvert(controller, tText, tName, strValue, strDetails, 2, DamageValue, SeverityValue, TreeMeasurementIndex, atree, strDamageConvert, _report)
                        strDamage2 = DamageValue
                        strSeverity2 = SeverityValue
                    End If
                Case "Severity2"
                Case "Damage3"
                    If String.IsNullOrEmpty(tName) = False Then
                        FVS_DamageConvert(controller, tText, tName, strValue, strDetails, 3, DamageValue, SeverityValue, TreeMeasurementIndex, atree, strDamageConvert, _report)
                        strDamage3 = DamageValue
                        strSeverity3 = SeverityValue
                    End If
                Case "Severity3"
                Case "TreeValue"
                    ' TreeValue, Prescription and Age are read from the raw measurements. "-1" or
                    ' a missing field stays Null, and the value is crosswalked when a lookup table
                    ' is named. As with crown ratio, an unmatched crosswalk value becomes "Null".
                    strTreeValue = "Null"
                    If Not tName Is Nothing Then
                        If atree.Measurements(TreeMeasurementIndex).ContainsKey(tName) Then
                            If atree.Measurements.Item(TreeMeasurementIndex).Item(tName) <> "-1" Then
                                strTreeValue = atree.Measurements(TreeMeasurementIndex).Item(tName)
                            End If
                        End If
                        If tLookup <> "" Then
                            FVS_XWalk(tDefault, strTreeValue, strAliasValue, iXWalkCount, strFVSXWalk)
                            strTreeValue = strAliasValue
                        End If
                    End If

                Case "Prescription"

                    strPrescription = "Null"
                    If Not tName Is Nothing Then
                        If atree.Measurements(TreeMeasurementIndex).ContainsKey(tName) Then
                            If atree.Measurements.Item(TreeMeasurementIndex).Item(tName) <> "-1" Then
                                strPrescription = atree.Measurements(TreeMeasurementIndex).Item(tName)
                            End If
                        End If
                        If tLookup <> "" Then
                            FVS_XWalk(tDefault, strPrescription, strAliasValue, iXWalkCount, strFVSXWalk)
                            strPrescription = strAliasValue
                        End If
                    End If
                Case "Age", "TreeAge"
                    strAge = "Null"
                    If Not tName Is Nothing Then
                        If atree.Measurements(TreeMeasurementIndex).ContainsKey(tName) Then
                            If atree.Measurements.Item(TreeMeasurementIndex).Item(tName) <> "-1" Then
                                strAge = atree.Measurements(TreeMeasurementIndex).Item(tName)
                            End If
                        End If
                        If tLookup <> "" Then
                            FVS_XWalk(tDefault, strAge, strAliasValue, iXWalkCount, strFVSXWalk)
                            strAge = strAliasValue
                        End If
                    End If

                Case "Slope"
                    ' These site columns are always written as NULL on tree rows, whatever the
                    ' mapping rows hold.
                    strSlope = "Null"

                Case "Aspect"
                    strAspect = "Null"

                Case "PV_Code"
                    strPV_Code = "Null"

                Case "TopoCode"
                    strTopoCode = "Null"

                Case "SitePrep"
                    strSitePrep = "Null"

            End Select

        Next jPeriodLoop

        ' A History of 9 skips the insert entirely. A History left as "Null", with no mapping row
        ' for it, is still inserted.
        If strHistory <> "9" Then

            Insert_Command_String1 = Insert_Command_String1 _
                                     & strStand_ID & "," _
                                     & strStandPlot_ID & "," _
                                     & strPlot_ID & "," _
                                     & strTree_ID & "," _
                                     & strTree_Count & "," _
                                     & strHistory & "," _
                                     & strSpecies & "," _
                                     & strDBH & "," _
                                     & strDG & "," _
                                     & strHt & "," _
                                     & strHTG & "," _
                                     & strHtTopK & "," _
                                     & strCrRatio & "," _
                                     & strDamage1 & "," _
                                     & strSeverity1 & "," _
                                     & strDamage2 & "," _
                                     & strSeverity2 & "," _
                                     & strDamage3 & "," _
                                     & strSeverity3 & "," _
                                     & strTreeValue & "," _
                                     & strPrescription & "," _
                                     & strAge & "," _
                                     & strSlope & "," _
                                     & strAspect & "," _
                                     & strPV_Code & "," _
                                     & strTopoCode & "," _
                                     & strSitePrep
            ' The statement goes to the console as well as the report before it runs.
            Console.WriteLine(Insert_Command_String1)
            _report.WriteLine(Insert_Command_String1)

            Dim Insert_TreeInit1 As OleDb.OleDbCommand = Nothing

            Try
                Insert_TreeInit1 = New OleDb.OleDbCommand(Insert_Command_String1, cn)
            Catch InsertEx As OleDb.OleDbException
                MsgBox("Error on Tree connection connect")
            End Try

            ' An OleDb error writes "Bad" to the report after the statement and shows a message.
            ' The error is not rethrown, so the caller moves on to the next tree.
            Try
                Insert_TreeInit1.CommandText = Insert_Command_String1
                Insert_TreeInit1.ExecuteNonQuery()
            Catch InsertEx As OleDb.OleDbException
                _report.WriteLine("Bad")
                MsgBox("Error on Tree command execute")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Looks up the FVS code for one CFI value. Crosswalk rows are scanned from index 0 through
    ''' iXWalkCount, and the first row matching both the FVS field name (row item 1) and the CFI
    ''' code (row item 3) wins; its FVS code (row item 2) is returned in FVSValue. For example, with
    ''' a row of ("TreeValue", "1", "2"), field TreeValue and value "2" give "1". If nothing
    ''' matches, the result is the unquoted SQL keyword Null.
    ''' </summary>
    Sub FVS_XWalk(ByVal strFVSFieldName As String, ByVal CFIValue As String, ByRef FVSValue As String, ByVal iXWalkCount As Integer, ByVal strFVSXWalk As String(,))

        FVSValue = "Null"
        Dim XWalkFVS As String = ""

        'Grab the FVS value from the literal code from the spreadsheet and the cfide code from the database
        If iXWalkCount > 0 Then
            For i As Integer = 0 To iXWalkCount
                XWalkFVS = strFVSXWalk(1, i)
                If strFVSFieldName = strFVSXWalk(1, i) And CFIValue = strFVSXWalk(3, i) Then
                    FVSValue = strFVSXWalk(2, i)
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Converts one tree damage slot into FVS damage and severity codes. strFVSValue, the literal
    ''' from the mapping row, picks a conversion: a fixed defect code with the severity taken from a
    ''' field, a species-dependent mistletoe code, or, by default, a match of the tree's problem
    ''' codes against strDamageConvert. Results come back through DamageVal and SeverityVal, with
    ''' empty values turned into "Null".
    ''' </summary>
    Sub FVS_DamageConvert(ByVal controller As Quarara.Core.UI.IModuleController, ByVal strCFITableName As String, ByVal strCFIFieldName As String, ByRef strFieldValue As String, ByRef strFVSValue As String, ByVal DamageField As Integer, ByRef DamageVal As String, ByRef SeverityVal As String, ByVal iyear As Integer, ByVal atree As Quarara.Business.Valsavik.Inventory.ITree, ByVal strDamageConvert(,) As String, ByVal _report As VALSAVIKTextReport)

        DamageVal = "Null"
        SeverityVal = ""

        Select Case strFVSValue

            ' Cubic defect uses damage code 26. Its severity is the calculated field's value, and
            ' "-1" becomes 0. A missing or empty field leaves the severity empty, which becomes
            ' Null at the end.
            Case "CU Defect"
                'Damage code 26, severity from the calculated value
                DamageVal = "26"
                If atree.CalculatedPeriods(iyear).ContainsKey(strCFIFieldName) Then
                    If String.IsNullOrEmpty(atree.CalculatedPeriods(iyear).Item(strCFIFieldName)) = False Then
                        If atree.CalculatedPeriods.Item(iyear).Item(strCFIFieldName) <> "-1" Then
                            SeverityVal = atree.CalculatedPeriods.Item(iyear).Item(strCFIFieldName)
                        Else
                            SeverityVal = CType(0, Integer).ToString()
                        End If
                    End If
                End If

            ' Board defect uses damage code 27, and its severity follows the same rules as cubic
            ' defect.
            Case "BD Defect"
                DamageVal = "27"
                If atree.CalculatedPeriods(iyear).ContainsKey(strCFIFieldName) Then
                    If String.IsNullOrEmpty(atree.CalculatedPeriods.Item(iyear).Item(strCFIFieldName)) = False Then
                        If atree.CalculatedPeriods.Item(iyear).Item(strCFIFieldName) <> "-1" Then
                            SeverityVal = atree.CalculatedPeriods.Item(iyear).Item(strCFIFieldName)
                        Else
                            SeverityVal = CType(0, Integer).ToString()
                        End If
                    End If
                End If
            ' All defect uses damage code 25. Unlike the two cases above, it reads the field
            ' without checking first that the key exists.
            Case "All Defect"
                DamageVal = "25"
                If Not (String.IsNullOrEmpty(atree.CalculatedPeriods.Item(iyear).Item(strCFIFieldName))) Then
                    If atree.CalculatedPeriods.Item(iyear).Item(strCFIFieldName) <> "-1" Then
                        SeverityVal = atree.CalculatedPeriods.Item(iyear).Item(strCFIFieldName)
                    Else
                        SeverityVal = CType(0, Integer).ToString()
                    End If
                End If
            ' Mistletoe uses code 30, or a species-specific code 31–34 for species 108, 73, 202
            ' and 122. A measurement value of "-1" gives severity 0.
            Case "Dwarf Mistletoe"
                'Damage code depends on the species
                DamageVal = "30"
                If atree.SpeciesCode = 108 Then
                    DamageVal = "31"
                ElseIf atree.SpeciesCode = 73 Then
                    DamageVal = "32"
                ElseIf atree.SpeciesCode = 202 Then
                    DamageVal = "33"
                ElseIf atree.SpeciesCode = 122 Then
                    DamageVal = "34"
                End If
                ' For any field other than DMUML, the severity is the measured value as it stands.
                If strCFIFieldName <> "DMUML" Then
                    If String.IsNullOrEmpty(atree.Measurements(iyear).Item(strCFIFieldName)) = False Then
                        If atree.Measurements(iyear).Item(strCFIFieldName) <> "-1" Then
                            SeverityVal = atree.Measurements(iyear).Item(strCFIFieldName)
                        Else
                            SeverityVal = "0"
                        End If
                    End If
                Else
                    ' the severity is the sum of the first three digits
                    If String.IsNullOrEmpty(atree.Measurements(iyear).Item(strCFIFieldName)) = False Then
                        If atree.Measurements(iyear).Item(strCFIFieldName) <> "-1" Then
                            ' For DMUML, the severity is the sum of the first three characters,
                            ' each read with Val, so a non-digit counts 0. "3210" gives 3+2+1 = 6,
                            ' "45" gives 9, and a one-character "2" gives 2.
                            Dim TotalVal As Integer = 0
                            If Len(atree.Measurements(iyear).Item(strCFIFieldName)) >= 1 Then
                                TotalVal = CInt(Val(Mid(atree.Measurements(iyear).Item(strCFIFieldName), 1, 1)))
                            End If
                            If Len(atree.Measurements(iyear).Item(strCFIFieldName)) >= 2 Then
                                TotalVal = TotalVal + CInt(Val(Mid(atree.Measurements(iyear).Item(strCFIFieldName), 2, 1)))
                            End If
                            If Len(atree.Measurements(iyear).Item(strCFIFieldName)) >= 3 Then
                                TotalVal = TotalVal + CInt(Val(Mid(atree.Measurements(iyear).Item(strCFIFieldName), 3, 1)))
                            End If
                            SeverityVal = (TotalVal).ToString

                        Else
                            SeverityVal = "0"
                        End If
                    End If

                End If

            ' The default case starts both outputs at "Null". It then searches the problem codes
            ' in order, starting at Problem1 for slot 1, Problem2 for slot 2 or Problem3 for slot
            ' 3, and moves to the next problem field when no match is found.
            Case Else
                DamageVal = "Null"
                SeverityVal = "Null"

                ' each problem code of the tree measurement is compared with the CFI codes of the damage conversion table
                Dim myProblemVal As Integer
                Dim damageMatchFound As Boolean = False
                ' Each damage slot starts at its own problem: Damage1 at Problem1, Damage2 at
                ' Problem2 and Damage3 at Problem3. Without a match the next problem is tried.
                If DamageField = 1 Then
                    ' myProblemVal starts at 0 and keeps its previous value when a Problem field
                    ' is empty. An empty field is then compared using the earlier code, or 0 if
                    ' there was none.
                    If String.IsNullOrEmpty(atree.Measurements(iyear).Item("Problem1")) = False Then
                        myProblemVal = CType(atree.Measurements.Item(iyear).Item("Problem1"), Integer)
                    End If
                    ' Only rows 1–20 of the damage table are checked. A row whose CFI code (item
                    ' 3) equals the problem code supplies the FVS damage code (item 2). Rows never
                    ' filled hold Nothing, which VB treats as equal to "", so they are skipped.
                    For iData As Integer = 1 To 20
                        If strDamageConvert(iData, 3) <> "" Then
                            If myProblemVal = CType(strDamageConvert(iData, 3), Integer) Then
                                DamageVal = strDamageConvert(iData, 2)
                                _report.WriteLine("Found match in Problem1 ," & myProblemVal.ToString & "," & DamageVal.ToString)
                                ' A positive Severity1 gives severity 3 and zero or less gives 0,
                                ' and either result returns at once. An empty Severity1 keeps the
                                ' damage code, sets the severity to Null, and continues scanning
                                ' later rows.
                                If String.IsNullOrEmpty(atree.Measurements.Item(iyear).Item("Severity1")) = False Then
                                    If CType(atree.Measurements.Item(iyear).Item("Severity1"), Integer) > 0 Then
                                        SeverityVal = "3"
                                        _report.WriteLine("Found match in Severity1 ," & myProblemVal.ToString & "," & SeverityVal.ToString)
                                    Else
                                        SeverityVal = "0"
                                        _report.WriteLine("Found match in Severity1 Else ," & myProblemVal.ToString & "," & SeverityVal.ToString)
                                    End If
                                    damageMatchFound = True
                                    _report.WriteLine("Exiting Sub1" & DamageVal & "," & SeverityVal)
                                    Exit Sub
                                Else
                                    SeverityVal = "Null"

                                End If

                            End If

                        End If
                    Next
                End If
                ' Problem2 is searched by slot 1 when Problem1 found nothing, and by slot 2
                ' directly. Severity comes from Severity2 with the same 3-or-0 rule.
                If damageMatchFound = False AndAlso DamageField <= 2 Then
                    If String.IsNullOrEmpty(atree.Measurements.Item(iyear).Item("Problem2")) = False Then
                        myProblemVal = CType(atree.Measurements.Item(iyear).Item("Problem2"), Integer)
                    End If

                    For iData As Integer = 1 To 20
                        If strDamageConvert(iData, 3) <> "" Then
                            If myProblemVal = CType(strDamageConvert(iData, 3), Integer) Then
                                _report.WriteLine("Found match in Problem2 ," & myProblemVal.ToString & "," & DamageVal.ToString)
                                DamageVal = strDamageConvert(iData, 2)
                                If String.IsNullOrEmpty(atree.Measurements.Item(iyear).Item("Severity2")) = False Then
                                    If CType(atree.Measurements.Item(iyear).Item("Severity2"), Integer) > 0 Then
                                        SeverityVal = "3"
                                        _report.WriteLine("Found match in Severity1 ," & myProblemVal.ToString & "," & SeverityVal.ToString)
                                    Else
                                        SeverityVal = "0"
                                        _report.WriteLine("Found match in Severity2 Else ," & myProblemVal.ToString & "," & SeverityVal.ToString)
                                    End If
                                    damageMatchFound = True
                                    _report.WriteLine("Exiting Sub2" & DamageVal & "," & SeverityVal)
                                    Exit Sub
                                Else
                                    SeverityVal = "Null"
                                End If

                            End If
                        End If
                    Next
                End If
                ' Problem3 is the last field tried for every slot. A match with a filled Severity3
                ' ends the loop, and the final normalization still runs.
                If damageMatchFound = False Then
                    If String.IsNullOrEmpty(atree.Measurements.Item(iyear).Item("Problem3")) = False Then
                        myProblemVal = CType(atree.Measurements.Item(iyear).Item("Problem3"), Integer)
                    End If

                    For iData As Integer = 1 To 20
                        If strDamageConvert(iData, 3) <> "" Then
                            If myProblemVal = CType(strDamageConvert(iData, 3), Integer) Then
                                DamageVal = strDamageConvert(iData, 2)
                                If String.IsNullOrEmpty(atree.Measurements.Item(iyear).Item("Severity3")) = False Then
                                    If CType(atree.Measurements.Item(iyear).Item("Severity3"), Integer) > 0 Then
                                        SeverityVal = "3"
                                    Else
                                        SeverityVal = "0"
                                    End If
                                    damageMatchFound = True
                                    Exit For
                                End If
                            Else
                                ' A damage-table row with an empty CFI code resets the severity to
                                ' Null while the scan goes on.
                                SeverityVal = "Null"
                            End If
                        End If
                    Next
                End If

        End Select
        ' Cases that never set a value, such as a defect field that is absent, end with empty
        ' strings; these become the SQL keyword here.
        If DamageVal = "" Then DamageVal = "Null"
        If SeverityVal = "" Then SeverityVal = "Null"

    End Sub

    ''' <summary>
    ''' Drops each of the listed FVS_TreeInit and FVS_StandInit indexes on the caller's open
    ''' connection. Each DROP INDEX has its own Try with an empty Catch, so a missing index or a
    ''' failed drop does not stop the drops after it.
    ''' </summary>
    Sub FVS_DropIndex(ByVal cn As OleDbConnection, ByVal controller As Quarara.Core.UI.IModuleController)

        Using delcmd = cn.CreateCommand
            Try
                delcmd.CommandText = "Drop Index Stand_ID on FVS_TreeInit"
                delcmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                delcmd.CommandText = "Drop Index StandPlot_ID on FVS_TreeInit"
                delcmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                delcmd.CommandText = "Drop Index Plot_ID on FVS_TreeInit"
                delcmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                delcmd.CommandText = "Drop Index PV_Code on FVS_TreeInit"
                delcmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                delcmd.CommandText = "Drop Index TopoCode on FVS_TreeInit"
                delcmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                delcmd.CommandText = "Drop Index Tree_ID on FVS_TreeInit"
                delcmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                delcmd.CommandText = "Drop Index Stand_ID on FVS_StandInit"
                delcmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                delcmd.CommandText = "Drop Index Groups on FVS_StandInit"
                delcmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                delcmd.CommandText = "Drop Index PV_Code on FVS_StandInit"
                delcmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                delcmd.CommandText = "Drop Index PV_Ref_Code on FVS_StandInit"
                delcmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                delcmd.CommandText = "Drop Index Photo_code on FVS_StandInit"
                delcmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                delcmd.CommandText = "Drop Index Num_Plots on FVS_StandInit"
                delcmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the configuration that the Gen_ methods read. Four queries fill FVSInitData, one per
    ''' table: 1 FVS_StandInit, 2 FVS_TreeInit, 3 FVS_Regen and 4 Groups. Rows are ordered by
    ''' FieldNumber and stored from index 1 with nine slots each. The method then fills
    ''' strDamageConvert from FVSDamageCodes and strFVSXWalk from FVSCrossWalk, and returns the
    ''' Groups row count and the last crosswalk index through the ByRef arguments. The caller must
    ''' size FVSInitData and strDamageConvert so every row index written here fits.
    ''' </summary>
    Sub ReadFVSInitialization(ByRef cn As OleDbConnection, ByVal controller As Quarara.Core.UI.IModuleController, ByRef FVSInitData(,,) As String, ByRef strDamageConvert(,) As String, ByRef strFVSXWalk(,) As String, ByRef igroupcount As Integer, ByRef iXWalkCount As Integer)
        Dim businessFacade As IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade

        Dim FVSColumnIndex As Integer
        Dim tName As String
        Dim tText As String
        Dim tSource As String
        Dim tFormat As String
        Dim tLookup As String
        Dim tDefault As String
        Dim strFVSTableName As String = "FVS_StandInit"

        'Fills three arrays: 1. FVS Tables in form of FVSYear, worksheetcolumn(0 based), 
        '2.DamageCodeTable(row, 0=label, 1=code, 2=CFI_Code), CrossWalkTable(RowNumber, 0=FVS Variable, 1=FVS Value,2=CFI_Field,3=CFI_Value) 
        Dim iSQLSelect As Integer = 1

        ' Runs exactly four passes. iSQLSelect both picks the table name and becomes the first
        ' index of FVSInitData.
        Do
            Select Case iSQLSelect
                Case 1
                    strFVSTableName = "FVS_StandInit"
                Case 2
                    strFVSTableName = "FVS_TreeInit"
                Case 3
                    strFVSTableName = "FVS_Regen"
                Case 4
                    strFVSTableName = "Groups"
            End Select
            Dim FVSInitCmd As OleDb.OleDbCommand = cn.CreateCommand
            Try
                With FVSInitCmd
                    .CommandType = CommandType.Text
                    ' The RIGHT JOINs keep mapping rows that have no linked CFI column. Those rows
                    ' come back with empty CFIFieldName, CFITableName and ActiveField, and are
                    ' stored with Nothing in slots 7 and 8.
                    .CommandText = "SELECT FVSInitializationData.FieldNumber, " &
                          "              FVSInitializationData.FVSTableName, " &
                          "               FVSInitializationData.FVSFieldName, " &
                          "               FVSInitializationData.FVSFieldDataType, " &
                          "               FVSInitializationData.FVSValue, " &
                          "               FVSInitializationData.ColumnID, " &
                          "               FVSInitializationData.MeasurementNumber, " &
                          "               FVSInitializationData.FVSLookupTable, " &
                          "               AppTables.TableName as CFITableName, " &
                          "               AppColumns.ColumnName as CFIFieldName, " &
                          "             AppColumns.Active as ActiveField" &
                          " FROM AppTables RIGHT JOIN (AppColumns RIGHT JOIN FVSInitializationData ON AppColumns.ID = FVSInitializationData.ColumnID) ON AppTables.ID = AppColumns.TableID" &
                          " WHERE  FVSInitializationData.FVSTableName = '" & strFVSTableName & "'" &
                          " ORDER BY FVSInitializationData.FieldNumber;"

                    Dim aReader As OleDb.OleDbDataReader = .ExecuteReader
                    Try

                        Dim ipos As Integer = -1
                        FVSColumnIndex = 0
                        If aReader.HasRows Then
                            Do While aReader.Read()
                                FVSColumnIndex = FVSColumnIndex + 1
                                ' A linked CFI column marked inactive stops the whole load after a
                                ' message. The remaining passes, the damage table and the
                                ' crosswalk are then not read, and igroupcount and iXWalkCount
                                ' keep their incoming values.
                                If String.IsNullOrEmpty(aReader("CFIFieldName").ToString()) = False Then
                                    tName = (aReader("CFIFieldName").ToString())

                                    If String.IsNullOrEmpty(aReader("ActiveField").ToString()) = False Then
                                        If CType(aReader("ActiveField"), Boolean) = False Then
                                            MsgBox("Table: " & strFVSTableName.ToString & " Field " & (aReader("CFIFieldName").ToString()) & " is Not Active in Database. Processing Stopped")
                                            Exit Sub
                                        End If
                                    End If
                                Else
                                    tName = Nothing
                                End If
                                Dim iYear As Integer
                                Dim iPeriodYear As Integer
                                ' MeasurementNumber is reduced by one, so 3 becomes 2, and the
                                ' period year of MeasurementPeriods at that index is stored. If
                                ' the reduced number exceeds the current period's Number, it is
                                ' set to 1 and the current period's year is used instead. An empty
                                ' number stores -1 together with the current period year.
                                If String.IsNullOrEmpty(aReader("MeasurementNumber").ToString()) = False Then
                                    iYear = CType(aReader("MeasurementNumber"), Integer) - 1
                                    If iYear > businessFacade.CurrentMeasurementPeriod.Number Then
                                        iYear = 1
                                        iPeriodYear = businessFacade.MeasurementPeriods.CurrentMeasurementPeriod.PeriodYear
                                    Else
                                        iPeriodYear = DirectCast(businessFacade.MeasurementPeriods(iYear), Quarara.Business.Valsavik.ProjectManagement.IProjectPeriod).PeriodYear
                                    End If

                                Else
                                    iYear = -1
                                    iPeriodYear = businessFacade.MeasurementPeriods.CurrentMeasurementPeriod.PeriodYear
                                End If

                                'these are only the column headers and the numbers associated for use in the looping.
                                'these columns will have lookups to get the heading values from the crosswalk or lookup tables
                                If String.IsNullOrEmpty(aReader("FVSFieldName").ToString()) = False Then
                                    tDefault = aReader("FVSFieldName").ToString()

                                Else
                                    tDefault = Nothing
                                End If
                                If String.IsNullOrEmpty(aReader("FVSFieldDataType").ToString()) = False Then
                                    tFormat = aReader("FVSFieldDataType").ToString()
                                Else
                                    tFormat = Nothing
                                End If
                                If String.IsNullOrEmpty(aReader("FVSLookupTable").ToString()) = False Then
                                    tLookup = aReader("FVSLookupTable").ToString()
                                Else
                                    tLookup = Nothing
                                End If
                                If String.IsNullOrEmpty(aReader("FVSValue").ToString()) = False Then
                                    tText = aReader("FVSValue").ToString()
                                Else
                                    tText = Nothing
                                End If
                                If String.IsNullOrEmpty(aReader("CFITableName").ToString()) = False Then
                                    tSource = aReader("CFITableName").ToString()
                                Else
                                    tSource = Nothing
                                End If

                                ' Slot 9 holds "isText" only when the data type is exactly TEXT,
                                ' and "NotText" otherwise.
                                Dim tFormatString As String = "NotText"
                                If aReader("FVSFieldDataType").ToString() = "TEXT" Then
                                    tFormatString = "isText"

                                End If
                                ' The message only warns when a row falls outside 4 passes by 66
                                ' rows. The writes below still happen, and they throw
                                ' IndexOutOfRangeException if the caller's array is smaller.
                                If iSQLSelect > 4 Or FVSColumnIndex > 66 Then
                                    MsgBox("stop")
                                End If
                                ' The slot order written here is the layout that
                                ' Gen_FVS_StandInit, Gen_FVS_TreeInit and Set_Groupings read back
                                ' by position, so changing it means changing all three methods.
                                FVSInitData(iSQLSelect, FVSColumnIndex, 1) = (iYear).ToString
                                FVSInitData(iSQLSelect, FVSColumnIndex, 2) = iPeriodYear.ToString
                                FVSInitData(iSQLSelect, FVSColumnIndex, 3) = tDefault
                                FVSInitData(iSQLSelect, FVSColumnIndex, 4) = tFormat
                                FVSInitData(iSQLSelect, FVSColumnIndex, 5) = tLookup
                                FVSInitData(iSQLSelect, FVSColumnIndex, 6) = tText
                                FVSInitData(iSQLSelect, FVSColumnIndex, 7) = tName
                                FVSInitData(iSQLSelect, FVSColumnIndex, 8) = tSource
                                FVSInitData(iSQLSelect, FVSColumnIndex, 9) = tFormatString
                            Loop
                        End If
                    Finally
                        ' always call Close when done reading.
                        aReader.Dispose()
                        aReader = Nothing
                    End Try
                End With
            Finally
                FVSInitCmd.Dispose()
                FVSInitCmd = Nothing
            End Try
            ' After the Groups pass, the row count becomes igroupcount, which Set_Groupings uses
            ' as its loop bound.
            If iSQLSelect = 4 Then
                igroupcount = FVSColumnIndex
            End If
            iSQLSelect = iSQLSelect + 1
        Loop While iSQLSelect <= 4

        ' ADD Damage Conversion list
        Using DamageCmd = cn.CreateCommand
            With DamageCmd
                .CommandType = CommandType.Text
                ' Damage rows are stored from index 1 with item 1 as the label, item 2 as the FVS
                ' damage code and item 3 as the CFI code. FVS_DamageConvert scans only rows 1–20
                ' of this table.
                .CommandText = "SELECT FVSDamageCodes.FVSDamageLabel, FVSDamageCodes.FVSDamageCode, FVSDamageCodes.CFICode FROM FVSDamageCodes Order By FVSDamageCodes.FVSDamageLabel"
                Dim aReader As OleDb.OleDbDataReader = .ExecuteReader
                Try

                    Dim ipos As Integer = 0
                    If aReader.HasRows Then
                        Do While aReader.Read()
                            ipos = ipos + 1
                            If String.IsNullOrEmpty(aReader("FVSDamageLabel").ToString()) = False Then
                                strDamageConvert(ipos, 1) = (aReader("FVSDamageLabel").ToString())
                            Else
                                strDamageConvert(ipos, 1) = ""
                            End If
                            If String.IsNullOrEmpty(aReader("FVSDamageCode").ToString()) = False Then
                                strDamageConvert(ipos, 2) = aReader("FVSDamageCode").ToString()
                            Else
                                strDamageConvert(ipos, 2) = ""
                            End If
                            If String.IsNullOrEmpty(aReader("CFICode").ToString()) = False Then
                                strDamageConvert(ipos, 3) = (aReader("CFICode").ToString())
                            Else
                                strDamageConvert(ipos, 3) = ""
                            End If
                        Loop
                    End If

                Finally
                    ' always call Close when done reading.
                    aReader.Dispose()
                    aReader = Nothing
                End Try
            End With
        End Using

        Using XWalkCmd = cn.CreateCommand
            With XWalkCmd
                .CommandType = CommandType.Text
                .CommandText = "SELECT FVSCrossWalk.FVSVariable, FVSCrossWalk.FVSCode, FVSCrossWalk.FVSLabel, FVSCrossWalk.CFIVariable, FVSCrossWalk.CFICode" &
                    " FROM FVSCrossWalk ORDER BY FVSVariable, CFICode"
                Dim aReader As OleDb.OleDbDataReader = .ExecuteReader
                Try

                    ' iXWalkCount ends as the index of the last row stored, or -1 when the
                    ' crosswalk table is empty. FVS_XWalk loops up to and including this index.
                    iXWalkCount = -1
                    If aReader.HasRows Then
                        Do While aReader.Read()
                            'All entries will be cycled thru in the crosswalk comparision.
                            iXWalkCount = iXWalkCount + 1
                            ' ReDim Preserve can resize only the last dimension, so the array
                            ' grows one row at a time along its second index while keeping earlier
                            ' rows. The rows are stored with item 1 as the FVS variable, item 2 as
                            ' the FVS code and item 3 as the CFI code.
                            ReDim Preserve strFVSXWalk(3, iXWalkCount)
                            If String.IsNullOrEmpty(aReader("FVSVariable").ToString()) = False Then
                                strFVSXWalk(1, iXWalkCount) = (aReader("FVSVariable").ToString())
                            Else
                                strFVSXWalk(1, iXWalkCount) = ""
                            End If
                            If String.IsNullOrEmpty(aReader("FVSCode").ToString()) = False Then
                                strFVSXWalk(2, iXWalkCount) = (aReader("FVSCode").ToString())
                            Else
                                strFVSXWalk(2, iXWalkCount) = ""
                            End If
                            If String.IsNullOrEmpty(aReader("CFICode").ToString()) = False Then
                                strFVSXWalk(3, iXWalkCount) = (aReader("CFICode").ToString())
                            Else
                                strFVSXWalk(3, iXWalkCount) = ""
                            End If
                        Loop
                    End If

                Finally
                    ' always call Close when done reading.
                    aReader.Dispose()
                    aReader = Nothing
                End Try
            End With
        End Using

    End Sub
End Module
