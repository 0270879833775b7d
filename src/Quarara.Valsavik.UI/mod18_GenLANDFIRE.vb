''' <summary>
''' Exports inventory data from the application database into a separate Access database with
''' numbered target tables, from 1PlotData through 6FuelsData_1000hr, plus
''' [7LANDFIRE-CFI_Code_Definitions]. Gen_LANDFIREMain opens the target database through a file
''' dialog. Each GenLANDFIRE_ writer then reads its table's crosswalk rows through LF_ReadXWalk,
''' turns each row into a SQL literal with the matching GetCFI…DataVal helper, and runs one INSERT …
''' SELECT built from those literals. Values are matched to target columns by position, so the
''' crosswalk rows, sorted by FieldNumber, must line up one-to-one with the column list written into
''' each INSERT. GenLANDFIRE_1Plot first clears the plot's rows from every numbered table through
''' DeleteLFData, so it must run before the tree, seedling and sapling writers for the same plot.
''' </summary>
Module mod18_GenLANDFIRE
    Dim WhichFormat As String
    ''' <summary>
    ''' This asks the user for the target database and opens a new connection into cnLF, replacing
    ''' any connection the caller passed. The caller owns the returned connection and must close it.
    ''' If the dialog is cancelled, cnLF is left as passed.
    ''' </summary>
    Public Sub Gen_LANDFIREMain(cn As OleDb.OleDbConnection, ByRef cnLF As OleDb.OleDbConnection, controller As Core.UI.IModuleController)

#Region "Declarations"
        Dim strFileBasePath As String = ""
        Dim LFdbConnectionString As String = ""
#End Region

        ' The empty string passed in comes back unchanged when the dialog is cancelled, so the
        ' empty check below is what tells a cancel apart from a chosen file.
        LFdbConnectionString = OpenLFdb(LFdbConnectionString)
        If String.IsNullOrEmpty(LFdbConnectionString) Then Exit Sub
        cnLF = New OleDb.OleDbConnection(LFdbConnectionString)
        ' If Open throws, for example because the file is missing or the provider cannot be
        ' loaded, the exception reaches the caller. By then cnLF already refers to the new,
        ' unopened connection and no longer to the one passed in.
        cnLF.Open()

    End Sub

    ''' <summary>
    ''' Shows an .mdb file picker. On OK it overwrites the ByRef argument with a Jet connection
    ''' string for the chosen file and returns that string. On cancel, both the argument and the
    ''' return value keep whatever the caller passed. Choosing inv.mdb gives
    ''' "PROVIDER=Microsoft.Jet.OLEDB.4.0;Data Source=" followed by the full path of inv.mdb.
    ''' </summary>
    Public Function OpenLFdb(ByRef LFdbConnectionString As String) As String

        Dim dbname As String
        ' The Jet 4.0 OLE DB provider exists only for 32-bit processes, so connections built from
        ' this string open only when the application runs as 32-bit.
        Dim dbprovider As String = "PROVIDER=Microsoft.Jet.OLEDB.4.0"
        Dim FileDialog As New OpenFileDialog

        FileDialog.Filter = "CFI Databases|*.mdb"
        FileDialog.Title = "Manually Locate Database"
        If FileDialog.ShowDialog = DialogResult.OK Then
            dbname = FileDialog.FileName
            LFdbConnectionString = String.Format("{0};Data Source={1}", dbprovider, dbname)
        End If
        Return LFdbConnectionString

    End Function

    ''' <summary>
    ''' Writes one 1PlotData row for aplot. ReadLFValues can hold 101 crosswalk rows, but the loop
    ''' reads only rows 0 to 27, one for each column named in the INSERT.
    ''' </summary>
    Public Sub GenLANDFIRE_1Plot(cn As OleDb.OleDbConnection, cnLF As OleDb.OleDbConnection, controller As Core.UI.IModuleController, aplot As Business.Valsavik.Inventory.IPlot, CurrentMeasurementYear As Integer, ResCode As String, ByRef report As VALSAVIKTextReport)
        If cnLF Is Nothing Then Exit Sub ' no target database: the file dialog was cancelled

#Region "Declarations"
        Dim LFTableName As String
        Dim LFFieldNumber As String
        Dim CFITableName As String
        Dim CFIFieldName As String
        Dim MeasurementNumber As String
        Dim čThisField As String = ""
        Dim i As Integer
        Dim strFields As String = ""
        Dim strValues As String = ""
        Dim ReadLFValues(100, 6) As String
        ' DirectCast throws InvalidCastException unless controller is a VALSAVIKController; this
        ' check runs before any SQL is built.
        Dim bm As Business.Valsavik.IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade

#End Region

        'add a record in 1PlotData table
        DeleteLFData(cnLF, aplot)
        ' The DeleteLFData call just before has already removed this plot's rows from every
        ' numbered target table, so rerunning a plot replaces its data instead of duplicating it.
        ' In each crosswalk row, columns 2 to 6 hold the LANDFIRE data type, LANDFIRE field name,
        ' application table name, application column name and measurement number. The loop below
        ' reads them into variables whose names do not follow that layout.
        LF_ReadXWalk(cn, controller, "1PlotData", ReadLFValues)
        i = 1
        ' The 28 target columns are filled by crosswalk rows 0 to 27 in order. Adding or
        ' reordering a column needs the same change in the crosswalk's FieldNumber order and in
        ' the loop bound. Jet accepts a SELECT of literals with no FROM, which inserts exactly one
        ' row.
        strFields = "INSERT INTO 1PlotData ( ReservationCode, PlotNumber,  Lat, [Long], UTMX, UTMY, UTMZone, MeasurementDate, SlopePercent, AspectDegrees," &
                         " [Landform/SlopePosition], ElevationFeet, HabitatType, CoverType, StandSize, CrownDensity, CanopyClosure," &
                         " CuttingTreatment, CuttingDate, FollowupTreatment, FollowupDate, PlotFeature, UniformityPct," &
                         " Stockability, StockabiltiyPct, StandAge, StandDamage, [Fuel Model] )  SELECT "
        strValues = ""

        ' CuttingTreatment is only the row index. If the crosswalk has fewer than 28 rows, the
        ' later entries stay Nothing. Nothing equals "" in a VB string comparison, so those
        ' columns take the else branch and are written as Null.
        For CuttingTreatment As Integer = 0 To 27
            LFTableName = ReadLFValues(CuttingTreatment, 2)
            LFFieldNumber = ReadLFValues(CuttingTreatment, 3)
            CFITableName = ReadLFValues(CuttingTreatment, 4)
            CFIFieldName = ReadLFValues(CuttingTreatment, 5)
            MeasurementNumber = ReadLFValues(CuttingTreatment, 6)
            čThisField = ""
            ' Mapped rows get their literal from GetCFIPlotDataVal. That method can leave
            ' čThisField empty, for an unknown field or a missing or -1 date, and the empty check
            ' further down then writes Null.
            If CFIFieldName <> "" Then
                GetCFIPlotDataVal(CFITableName, CFIFieldName, LFTableName, CurrentMeasurementYear, MeasurementNumber, čThisField, aplot)
            Else
                ' Unmapped rows become Null, except the ReservationCode column. That column is
                ' always quoted here, with apostrophes doubled, whatever the crosswalk data type
                ' says: a code of AB'C is written as 'AB''C'.
                If LFFieldNumber = "ReservationCode" Then
                    čThisField = čThisField & "'" & Replace(ResCode, "'", "''") & "'"
                Else
                    čThisField = čThisField & "Null"
                End If
            End If

            ' Traces the target field, mapped column and final literal to the console for each
            ' column; it does not change the SQL.
            Console.WriteLine(LFFieldNumber & "," & CFIFieldName & ",," & čThisField)
            If Not String.IsNullOrEmpty(čThisField) Then
                strValues = strValues & čThisField
            Else
                strValues = strValues & "Null"
            End If
            ' Commas go only between values, so 28 values give 27 commas and the statement ends on
            ' the last literal.
            If Not CuttingTreatment = 27 Then strValues = strValues & ","
        Next

        ' The command is created on cnLF, so the row lands in the target database even though the
        ' crosswalk was read through cn.
        Using LFcmd As OleDb.OleDbCommand = cnLF.CreateCommand
            With LFcmd
                .CommandText = strFields & strValues
                ' The full statement is logged before it runs, so if ExecuteNonQuery throws on a
                ' bad literal, the report already holds the SQL that failed.
                report.WriteLine("Running GenLANDFIRE_1Plot")
                report.WriteLine(LFcmd.CommandText)
                .ExecuteNonQuery()
            End With
        End Using

    End Sub   'GenLANDFIRE_1Plot

    ''' <summary>
    ''' Writes one 2TreeData row for atree using the same positional scheme as GenLANDFIRE_1Plot,
    ''' with 17 columns filled from crosswalk rows 0 to 16. It deletes nothing itself, so it relies
    ''' on GenLANDFIRE_1Plot having cleared the plot's rows first.
    ''' </summary>
    Public Sub GenLANDFIRE_2Tree(cn As OleDb.OleDbConnection, cnLF As OleDb.OleDbConnection, controller As Core.UI.IModuleController, aplot As Business.Valsavik.Inventory.IPlot, atree As Business.Valsavik.Inventory.ITree, CurrentMeasurementYear As Integer, ResCode As String, ByRef report As VALSAVIKTextReport)
        If cnLF Is Nothing Then Exit Sub ' no target database: the file dialog was cancelled

#Region "Declarations"
        Dim LFTableName As String
        Dim LFFieldNumber As String
        Dim CFITableName As String
        Dim CFIFieldName As String
        Dim MeasurementNumber As String
        Dim čThisField As String = ""
        Dim i As Integer
        Dim strFields As String = ""
        Dim strValues As String = ""
        ' Holds at most 28 crosswalk rows; LF_ReadXWalk throws IndexOutOfRangeException if the
        ' 2TreeData crosswalk returns more.
        Dim ReadLFValues(27, 6) As String
        Dim bm As Business.Valsavik.IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade

#End Region

        'add a record in 2treeData table
        LF_ReadXWalk(cn, controller, "2TreeData", ReadLFValues)
        i = 1
        strFields = "INSERT INTO 2TreeData ( ReservationCode, PlotNumber, TreeNumber, PerAcreExpansion, SpeciesCode, CalcDBH, " &
                        "       MeasuredHeight, CalculatedHeight, [TreeHistory/Class/Status], " &
                        "       Problem1, Severity1, Problem2, Severity2, Problem3, Severity3, MistletoeDMRRating, CompactedCrownRatio ) SELECT "
        strValues = ""

        ' CuttingTreatment is the crosswalk row index and also the position of the target column
        ' in the INSERT list above.
        For CuttingTreatment As Integer = 0 To 16
            LFTableName = ReadLFValues(CuttingTreatment, 2)
            LFFieldNumber = ReadLFValues(CuttingTreatment, 3)
            CFITableName = ReadLFValues(CuttingTreatment, 4)
            CFIFieldName = ReadLFValues(CuttingTreatment, 5)
            MeasurementNumber = ReadLFValues(CuttingTreatment, 6)
            čThisField = ""
            If Not CFIFieldName = "" Then
                ' GetCFITreeDataVal picks the Measurements or CalculatedPeriods entry using the
                ' measurement number from column 6.
                GetCFITreeDataVal(CFITableName, CFIFieldName, LFTableName, CurrentMeasurementYear, MeasurementNumber, čThisField, atree)
            Else
                ' Unlike the plot writer, quoting here depends on the crosswalk data type. A TEXT
                ' ReservationCode row becomes 'AB''C', while a non-TEXT one is written bare as
                ' AB''C. Any other unmapped row ends as Null, because the else branch overwrites
                ' the opening apostrophe.
                If UCase(LFTableName) = "TEXT" Then
                    čThisField = "'"
                End If
                If LFFieldNumber = "ReservationCode" Then
                    čThisField = čThisField & Replace(ResCode, "'", "''")
                Else
                    čThisField = "Null"
                End If
                If UCase(LFTableName) = "TEXT" AndAlso LFFieldNumber = "ReservationCode" Then
                    čThisField = čThisField + "'"
                End If
            End If

            Console.WriteLine(LFFieldNumber & "," & CFIFieldName & ",," & čThisField)

            If Not String.IsNullOrEmpty(čThisField) Then
                strValues = strValues & čThisField
            Else
                strValues = strValues & "Null"
            End If
            ' 17 values joined by 16 commas; the bound must match the last index of the loop.
            If Not CuttingTreatment = 16 Then strValues = strValues & ","
        Next


        Using LFcmd As OleDb.OleDbCommand = cnLF.CreateCommand
            With LFcmd


                .CommandText = strFields & strValues
                report.WriteLine("Running GenLANDFIRE_2Tree")
                report.WriteLine(LFcmd.CommandText)

                ' A failure here propagates to the caller after the statement has already been
                ' logged.
                .ExecuteNonQuery()
            End With
        End Using

    End Sub   'GenLANDFIRE_2Tree


    ''' <summary>
    ''' Writes a 3SeedlingData row for one regen record, using five columns filled from crosswalk
    ''' rows 0 to 4. Unlike the plot and tree writers, it does not log its statement to report.
    ''' </summary>
    Public Sub GenLANDFIRE_3Seedlings(cn As OleDb.OleDbConnection, cnLF As OleDb.OleDbConnection, controller As Core.UI.IModuleController, aplot As Business.Valsavik.Inventory.IPlot, CurrentRegen As Business.Valsavik.Inventory.IRegen, CurrentMeasurementYear As Integer, ResCode As String, ByRef report As VALSAVIKTextReport)
        If cnLF Is Nothing Then Exit Sub ' no target database: the file dialog was cancelled

#Region "Declarations"
        Dim LFTableName As String
        Dim LFFieldNumber As String
        Dim CFITableName As String
        Dim CFIFieldName As String
        Dim MeasurementNumber As String
        Dim NotUsed As String
        Dim čThisField As String = ""
        Dim i As Integer
        Dim strFields As String = ""
        Dim strValues As String = ""
        Dim ReadLFValues(27, 6) As String
        Dim bm As Business.Valsavik.IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade

#End Region

        'add a record in 3SeedlingData table
        LF_ReadXWalk(cn, controller, "3SeedlingData", ReadLFValues)
        'ADDED the 3Seedlings because some data values (e.g., Stocking Tally) do not vary from record to record.  In those cases we will enter the first record.
        NotUsed = ReadLFValues(1, 6)                'NotUsed set mean "do not write anything to NotUsed variable)
        ' The year filter comes from the MeasurementNumber column (index 6) of the second
        ' crosswalk row (index 1). That row's measurement number therefore also chooses which
        ' period's regen record is exported, and changing it changes which record is written.
        If CurrentRegen.PeriodYear <> NotUsed Then  'if current year is not the year in the NotUsed field, then TRUE, don't write out a Seedling record
            Exit Sub
        End If
        i = 1
        strFields = "INSERT INTO 3SeedlingData ( ReservationCode, PlotNumber, SpeciesCode, Tally, PerAcreExpansion ) SELECT "
        strValues = ""

        ' Five target columns, so crosswalk rows 0 to 4; the comma test below uses the same last
        ' index.
        For CuttingTreatment As Integer = 0 To 4
            LFTableName = ReadLFValues(CuttingTreatment, 2)
            LFFieldNumber = ReadLFValues(CuttingTreatment, 3)
            CFITableName = ReadLFValues(CuttingTreatment, 4)
            CFIFieldName = ReadLFValues(CuttingTreatment, 5)
            MeasurementNumber = ReadLFValues(CuttingTreatment, 6)
            čThisField = ""
            If Not CFIFieldName = "" Then
                ' GetCFISeedSapDataVal reads currentRegenItem's own dictionaries by field name.
                ' The measurement number only has to be numeric text, because that helper converts
                ' it with CInt.
                GetCFISeedSapDataVal(CFITableName, CFIFieldName, LFTableName, CurrentMeasurementYear, MeasurementNumber, čThisField, CurrentRegen)
            Else
                ' ReservationCode handling matches GenLANDFIRE_2Tree: the value is quoted only
                ' when the crosswalk data type is TEXT.
                If UCase(LFTableName) = "TEXT" Then
                    čThisField = "'"
                End If
                If LFFieldNumber = "ReservationCode" Then
                    čThisField = čThisField & Replace(ResCode, "'", "''")
                Else
                    čThisField = "Null"
                End If
                If UCase(LFTableName) = "TEXT" AndAlso LFFieldNumber = "ReservationCode" Then
                    čThisField = čThisField + "'"
                End If
            End If

            Console.WriteLine(LFFieldNumber & "," & CFIFieldName & ",," & čThisField)
            If Not String.IsNullOrEmpty(čThisField) Then
                strValues = strValues & čThisField
            Else
                strValues = strValues & "Null"
            End If
            If Not CuttingTreatment = 4 Then strValues = strValues & ","
        Next

        Using LFcmd As OleDb.OleDbCommand = cnLF.CreateCommand
            With LFcmd
                .CommandText = strFields & strValues
                ' Any exception here propagates to the caller with no report entry for this
                ' statement.
                .ExecuteNonQuery()
            End With
        End Using

    End Sub
    ''' <summary>
    ''' Same flow as GenLANDFIRE_3Seedlings, but for 4SaplingData, with six columns filled from
    ''' crosswalk rows 0 to 5. It uses the same year filter taken from the second crosswalk row.
    ''' </summary>
    Public Sub GenLANDFIRE_4Saplings(cn As OleDb.OleDbConnection, cnLF As OleDb.OleDbConnection, controller As Core.UI.IModuleController, aplot As Business.Valsavik.Inventory.IPlot, CurrentRegen As Business.Valsavik.Inventory.IRegen, CurrentMeasurementYear As Integer, ResCode As String, ByRef report As VALSAVIKTextReport)
        If cnLF Is Nothing Then Exit Sub ' no target database: the file dialog was cancelled

#Region "Declarations"
        Dim LFTableName As String
        Dim LFFieldNumber As String
        Dim CFITableName As String
        Dim CFIFieldName As String
        Dim MeasurementNumber As String
        Dim NotUsed As String
        Dim čThisField As String = ""
        Dim i As Integer
        Dim strFields As String = ""
        Dim strValues As String = ""
        Dim ReadLFValues(27, 6) As String
        Dim bm As Business.Valsavik.IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade

#End Region

        'add a record in 4SaplingData table
        LF_ReadXWalk(cn, controller, "4SaplingData", ReadLFValues)

        'see code in Sub GenLANDFIRE_3Seedlings(cn As OleDb.OleDbConnection, cnLF As OleDb.OleDbConnection, controller As Core.UI.IModuleController, aplot As Business.Valsavik.Inventory.IPlot, CurrentRegen As Business.Valsavik.Inventory.IRegen, CurrentMeasurementYear As Integer, ResCode As String, ByRef report As VALSAVIKTextReport)
        NotUsed = ReadLFValues(1, 6)                'NotUsed set mean "do not write anything to NotUsed variable)
        ' The year check runs before any SQL is built, so a regen record from another period costs
        ' only the crosswalk read.
        If CurrentRegen.PeriodYear <> NotUsed Then  'if current year is not the year in the NotUsed field, then TRUE, don't write out a Sapling record
            Exit Sub
        End If

        i = 1
        strFields = "INSERT INTO 4SaplingData ( ReservationCode, PlotNumber, SpeciesCode, DiameterClass, Tally, PerAcreExpansion ) SELECT "
        strValues = ""

        ' Six target columns, so crosswalk rows 0 to 5; the comma test below must use the same
        ' last index.
        For CuttingTreatment As Integer = 0 To 5
            LFTableName = ReadLFValues(CuttingTreatment, 2)
            LFFieldNumber = ReadLFValues(CuttingTreatment, 3)
            CFITableName = ReadLFValues(CuttingTreatment, 4)
            CFIFieldName = ReadLFValues(CuttingTreatment, 5)
            MeasurementNumber = ReadLFValues(CuttingTreatment, 6)
            čThisField = ""
            If Not CFIFieldName = "" Then
                GetCFISeedSapDataVal(CFITableName, CFIFieldName, LFTableName, CurrentMeasurementYear, MeasurementNumber, čThisField, CurrentRegen)
            Else
                If UCase(LFTableName) = "TEXT" Then
                    čThisField = "'"
                End If
                If LFFieldNumber = "ReservationCode" Then
                    čThisField = čThisField & Replace(ResCode, "'", "''")
                Else
                    čThisField = "Null"
                End If
                If UCase(LFTableName) = "TEXT" AndAlso LFFieldNumber = "ReservationCode" Then
                    čThisField = čThisField + "'"
                End If
            End If

            Console.WriteLine(LFFieldNumber & "," & CFIFieldName & ",," & čThisField)
            If Not String.IsNullOrEmpty(čThisField) Then
                strValues = strValues & čThisField
            Else
                strValues = strValues & "Null"
            End If
            If Not CuttingTreatment = 5 Then strValues = strValues & ","
        Next

        Using LFcmd As OleDb.OleDbCommand = cnLF.CreateCommand
            With LFcmd
                .CommandText = strFields & strValues
                .ExecuteNonQuery()
            End With
        End Using

    End Sub


    ''' <summary>
    ''' Loads one target table's crosswalk into ReadCols, starting at row 0 and ordered by
    ''' FieldNumber. Each row has seven columns: LANDFIRETableName, FieldNumber,
    ''' LANDFIREFieldDataType, LANDFIREFieldName, application table name, application column name
    ''' and MeasurementNumber. The outer joins keep crosswalk rows with no mapped application
    ''' column; those get Nothing in columns 4 and 5, which the writers treat as unmapped. Rows past
    ''' the last one read are left untouched. A crosswalk with more rows than the array's first
    ''' dimension throws.
    ''' </summary>
    Public Sub LF_ReadXWalk(cn As OleDb.OleDbConnection, controller As Core.UI.IModuleController, LFTableName As String, ByRef ReadCols(,) As String)
        Dim thissql As String
        Dim ColCount As Integer
        Dim RowCount As Integer
        Using cmd As OleDb.OleDbCommand = cn.CreateCommand     'get list of all crosswalk records for this table
            With cmd
                .CommandType = CommandType.Text
                thissql = "SELECT LANDFIREXWalk.LANDFIRETableName, " &
                       " LANDFIREXWalk.FieldNumber,  " &
                       "        LANDFIREXWalk.LANDFIREFieldDataType, " &
                       "        LANDFIREXWalk.LANDFIREFieldName, " &
                       "        AppTables.TableName, " &
                       "        AppColumns.ColumnName, " &
                       "        LANDFIREXWalk.MeasurementNumber " &
                       " FROM AppTables " &
                       "        RIGHT JOIN (LANDFIREXWalk " &
                       "        LEFT JOIN AppColumns ON LANDFIREXWalk.ColumnID = AppColumns.ID) ON AppTables.ID = AppColumns.TableID " &
                       " WHERE (((LANDFIREXWalk.LANDFIRETableName)=?)) " &
                       " ORDER BY FieldNumber;"

                .CommandText = thissql
                ' OleDb binds ? markers by position and ignores the parameter name, so only the
                ' order of the Add calls matters.
                .Parameters.AddWithValue("@LFTableName", LFTableName)
                Using reader As OleDb.OleDbDataReader = .ExecuteReader
                    ' Starting at -1 makes the first Read fill row 0, which is where every writer
                    ' loop begins.
                    RowCount = -1
                    If reader.HasRows Then
                        While reader.Read
                            RowCount = RowCount + 1
                            For ColCount = 0 To 6
                                ' DBNull.ToString gives an empty string, so both database nulls
                                ' and empty text are stored as Nothing.
                                If Not String.IsNullOrEmpty(reader.Item(ColCount).ToString) Then
                                    ReadCols(RowCount, ColCount) = reader.Item(ColCount).ToString
                                Else
                                    ReadCols(RowCount, ColCount) = Nothing
                                End If

                            Next
                        End While
                    End If
                End Using
            End With
        End Using

    End Sub

    ''' <summary>
    ''' Reads every crosswalk row, not just one table's, joined to tblFieldName_Definitions. It
    ''' fills ReadCols from row 1 instead of row 0, with a different layout: index 4 is ColumnID, 5
    ''' is MeasurementNumber and 6 is Data_Table. Field_Name, the eighth query column, is not
    ''' copied.
    ''' </summary>
    Public Sub LF_ReadXWalkOldDataFormat(cn As OleDb.OleDbConnection, controller As Core.UI.IModuleController, LFTableName As String, ByRef ReadCols(,) As String)
        'DEPRECATED.  The legacy data format with CFI Error Constraint reference has been deprecated.
        Dim ColCount As Integer
        Dim RowCount As Integer
        Using cmd As OleDb.OleDbCommand = cn.CreateCommand     'get list of all crosswalk records
            With cmd
                .CommandType = CommandType.Text
                .CommandText = "SELECT LANDFIREXWalk.LANDFIRETableName, " &
                       " LANDFIREXWalk.FieldNumber,  " &
                       "        LANDFIREXWalk.LANDFIREFieldDataType, " &
                       "        LANDFIREXWalk.LANDFIREFieldName, " &
                       "        AppTables.TableName, " &
                       "        AppColumns.ColumnName, " &
                       "        LANDFIREXWalk.MeasurementNumber " &
                       " FROM AppTables " &
                       "        RIGHT JOIN (LANDFIREXWalk " &
                       "        LEFT JOIN AppColumns ON LANDFIREXWalk.ColumnID = AppColumns.ID) ON AppTables.ID = AppColumns.TableID " &
                       " WHERE (((LANDFIREXWalk.LANDFIRETableName)=' & LFTableName & "

                ' This assignment replaces the previous CommandText, so only this query runs. It
                ' has no WHERE clause, so the LFTableName argument does not narrow the result.
                .CommandText = "SELECT LANDFIREXWalk.LANDFIRETableName, " &
                       " LANDFIREXWalk.FieldNumber,  " &
                       "        LANDFIREXWalk.LANDFIREFieldDataType, " &
                       "        LANDFIREXWalk.LANDFIREFieldName, " &
                       "        LANDFIREXWalk.ColumnID, " &
                       "        LANDFIREXWalk.MeasurementNumber, " &
                       "        tblFieldName_Definitions.Data_Table, " &
                       "        tblFieldName_Definitions.Field_Name " &
                       " FROM LANDFIREXWalk INNER JOIN tblFieldName_Definitions ON LANDFIREXWalk.ColumnID = tblFieldName_Definitions.FieldNameID;"

                Using reader As OleDb.OleDbDataReader = .ExecuteReader
                    ' RowCount is incremented before each row is stored, so row 0 of ReadCols is
                    ' never written.
                    RowCount = 0
                    If reader.HasRows Then
                        While reader.Read
                            RowCount = RowCount + 1
                            For ColCount = 0 To 6
                                If Not String.IsNullOrEmpty(reader.Item(ColCount).ToString) Then
                                    ReadCols(RowCount, ColCount) = reader.Item(ColCount).ToString
                                Else
                                    ReadCols(RowCount, ColCount) = Nothing
                                End If

                            Next
                        End While
                    End If
                End Using
            End With
        End Using

    End Sub

    ''' <summary>
    ''' Turns one crosswalk mapping into a SQL literal for the INSERT built by GenLANDFIRE_1Plot and
    ''' writes it to CFIValue. Plots fields come from aplot's properties. PlotMeasurements and
    ''' PlotCustomMeasurements fields come from the measurement entry selected by MeasurementNumber.
    ''' Any other non-empty table name gives Null. In the branches that only show a message or exit
    ''' early, CFIValue is left empty, and the caller writes that as Null.
    ''' </summary>
    Public Sub GetCFIPlotDataVal(CFITableName As String, CFIFieldName As String, LANDFIREFieldDataType As String, CurrentMeasurementYear As Integer, MeasurementNumber As String, ByRef CFIValue As String, aplot As Business.Valsavik.Inventory.IPlot)

#Region "Declarations"

        ' Non-numeric MeasurementNumber text throws InvalidCastException here, before the table
        ' name is checked, whichever table the row maps to.
        Dim ThisMeasurement As Integer = CInt(MeasurementNumber)
#End Region

        If Not String.IsNullOrEmpty(CFITableName) Then
            Dim Msr As Integer = CInt(MeasurementNumber)
            ' Plots values are written as their ToString, with no quotes and no data-type check.
            ' Only an exact "-1" result is turned into Null at the end.
            If CFITableName = "Plots" Then
                Select Case CFIFieldName
                    Case "PlotNumber"
                        CFIValue = aplot.PlotNumber.ToString
                    Case "Aspect"
                        CFIValue = aplot.Aspect.ToString
                    Case "Landform"
                        CFIValue = aplot.Landform.ToString
                    Case "SlopePosition"
                        CFIValue = aplot.SlopePosition.ToString
                    Case "SlopePercent"
                        CFIValue = aplot.SlopePercent.ToString
                    Case "Elevation"
                        CFIValue = aplot.Elevation.ToString
                    Case "StateCode"
                        CFIValue = aplot.StateCode.ToString
                    Case "CountyCode"
                        CFIValue = aplot.CountyCode.ToString
                    Case "HabitatType"
                        CFIValue = aplot.HabitatType.ToString
                    Case "PerAcreExpansion"
                        CFIValue = aplot.PerAcreExpansion.ToString
                    Case "Compartment"
                        CFIValue = aplot.Compartment.ToString
                    Case "UTMEastingCoordinate"
                        CFIValue = aplot.UTMEastingCoordinate.ToString
                    Case "UTMNorthingCoordinate"
                        CFIValue = aplot.UTMNorthingCoordinate.ToString
                    Case "UTMZone"
                        CFIValue = aplot.UTMZone.ToString
                    Case Else
                        ' After the message, CFIValue stays empty, and the caller writes that as
                        ' Null.
                        MsgBox("CfIFieldName does not exist in project:" & CFIFieldName) : If System.Diagnostics.Debugger.IsAttached Then Stop 'to debug problem & add to code, otherwise tool will finish but the "null" value will be incorrect.
                End Select

            ElseIf CFITableName = "PlotMeasurements" Or CFITableName = "PlotCustomMeasurements" Then
                ' The lookup uses ThisMeasurement as the index into aplot.Measurements and the
                ' crosswalk column name as the key; only the key is checked before reading.
                If aplot.Measurements(ThisMeasurement).ContainsKey(CFIFieldName) Then

                    If CFIFieldName = "MeasurementDate" Then        'just need the 4-digit year
                        If Not String.IsNullOrEmpty(aplot.Measurements(ThisMeasurement).Item(CFIFieldName)) Then
                            If Not aplot.Measurements(ThisMeasurement).Item(CFIFieldName).ToString = "-1" Then
                                ' CDate parses the stored text using the current culture. Only the
                                ' year is kept, written as unquoted digits, so a stored
                                ' measurement date becomes a four-digit number literal.
                                CFIValue = Year(CDate(aplot.Measurements(ThisMeasurement).Item(CFIFieldName))).ToString
                            Else
                                ' Exit Sub leaves CFIValue empty, so both the -1 sentinel and a
                                ' missing date end as Null in the caller.
                                Exit Sub
                            End If
                        Else
                            Exit Sub
                        End If
                    Else
                        If UCase(LANDFIREFieldDataType) = "TEXT" Then
                            If Not String.IsNullOrEmpty(aplot.Measurements(ThisMeasurement)(CFIFieldName)) Then
                                ' Apostrophes are doubled inside the quotes, so the value a'b
                                ' becomes 'a''b'.
                                CFIValue = "'" + Replace(aplot.Measurements(ThisMeasurement)(CFIFieldName), "'", "''") + "'"
                            Else
                                CFIValue = "Null"
                            End If
                        Else
                            ' CInt is used only for the -1 sentinel test, and the original string
                            ' is written unquoted. "12.7" is compared as 13 but written as 12.7.
                            ' Empty text becomes Null; other non-numeric text throws.
                            If Not String.IsNullOrEmpty(aplot.Measurements(ThisMeasurement)(CFIFieldName)) AndAlso CInt(aplot.Measurements(ThisMeasurement)(CFIFieldName)) <> -1 Then
                                CFIValue = aplot.Measurements(ThisMeasurement)(CFIFieldName)
                            Else
                                CFIValue = "Null"
                            End If
                        End If
                    End If
                Else
                    ' Unlike the Plots branch, there is no Stop here; CFIValue stays empty and
                    ' becomes Null in the caller.
                    MsgBox("CFI Field Name = " & CFIFieldName & " Does not exist in Project. ")
                End If
            Else    '(CFITableName <> "Override value")
                ' Rows mapped to any other table get a Null literal. SQL keywords are
                ' case-insensitive, so both spellings insert NULL.
                If UCase(LANDFIREFieldDataType) = "TEXT" Then
                    CFIValue = "null"
                Else
                    CFIValue = "Null"
                End If
            End If
        End If
        ' Final sentinel pass: a Plots property or text value equal to -1, bare or quoted, is
        ' replaced by Null.
        If CFIValue = "-1" Or CFIValue = "'-1'" Then CFIValue = "Null"

    End Sub   ' GetCFIPlotDataVal

    ''' <summary>
    ''' Tree counterpart of GetCFIPlotDataVal, feeding GenLANDFIRE_2Tree. Trees fields come from
    ''' atree's properties. TreeMeasurements and TreeCustomMeasurements fields come from
    ''' atree.Measurements, and TreeCalculations fields come from atree.CalculatedPeriods, both
    ''' indexed by MeasurementNumber. For an unknown field, it shows a message and leaves CFIValue
    ''' empty, which the caller writes as Null.
    ''' </summary>
    Public Sub GetCFITreeDataVal(CFITableName As String, CFIFieldName As String, LANDFIREFieldDataType As String, CurrentMeasurementYear As Integer, MeasurementNumber As String, ByRef CFIValue As String, atree As Business.Valsavik.Inventory.ITree)
#Region "Declarations"
        Dim ThisMeasurement As Integer = CInt(MeasurementNumber)
#End Region

        If Not String.IsNullOrEmpty(CFITableName) Then
            If CFITableName = "Trees" Then
                Select Case CFIFieldName
                    Case "PlotNumber"
                        CFIValue = atree.PlotNumber.ToString
                    Case "TreeNumber"
                        CFIValue = atree.TreeNumber.ToString
                    Case "SpeciesCode"
                        CFIValue = atree.SpeciesCode.ToString
                    Case Else
                        MsgBox("CfIFieldName does not exist in project:" & CFIFieldName) : If System.Diagnostics.Debugger.IsAttached Then Stop 'to debug problem & add to code, otherwise tool will finish but the "null" value will be incorrect.
                End Select

            ElseIf CFITableName = "TreeMeasurements" Or CFITableName = "TreeCustomMeasurements" Then
                If atree.Measurements(ThisMeasurement).ContainsKey(CFIFieldName) Then
                    If UCase(LANDFIREFieldDataType) = "TEXT" Then
                        If Not String.IsNullOrEmpty(atree.Measurements(ThisMeasurement).Item(CFIFieldName)) Then
                            CFIValue = "'" + Replace(atree.Measurements(ThisMeasurement)(CFIFieldName), "'", "''") + "'"
                        Else
                            CFIValue = "Null"
                        End If
                    Else
                        ' Numeric measurement values are kept only when CInt gives zero or more,
                        ' so any negative sentinel becomes Null, not just -1. For example, "-3"
                        ' becomes Null, while "12.7" passes as 13 and is written as 12.7.
                        ' Non-numeric text throws.
                        If Not String.IsNullOrEmpty(atree.Measurements(ThisMeasurement)(CFIFieldName)) AndAlso CInt(atree.Measurements(ThisMeasurement)(CFIFieldName)) >= 0 Then
                            CFIValue = atree.Measurements(ThisMeasurement)(CFIFieldName)
                        Else
                            CFIValue = "Null"
                        End If
                    End If
                Else
                    MsgBox("CfIFieldName does not exist in project:" & CFIFieldName) : If System.Diagnostics.Debugger.IsAttached Then Stop 'to debug problem & add to code, otherwise tool will finish but the "null" value will be incorrect.
                End If

            ElseIf CFITableName = "TreeCalculations" Then
                If atree.CalculatedPeriods(ThisMeasurement).ContainsKey(CFIFieldName) Then
                    If UCase(LANDFIREFieldDataType) = "TEXT" Then
                        If Not String.IsNullOrEmpty(atree.CalculatedPeriods(ThisMeasurement)(CFIFieldName)) Then
                            CFIValue = "'" + Replace(atree.CalculatedPeriods(ThisMeasurement)(CFIFieldName), "'", "''") + "'"
                        Else
                            CFIValue = "Null"
                        End If
                    Else
                        If CFIFieldName <> "PerAcreExpansion" Then 'Value was not -1 for all fields, but the PerAcreExpansion field.
                            ' For calculated fields other than PerAcreExpansion, only a value that
                            ' rounds to -1 becomes Null. For example, -1.2 becomes Null, while -2
                            ' is written as it is.
                            If Not String.IsNullOrEmpty(atree.CalculatedPeriods(ThisMeasurement)(CFIFieldName)) AndAlso CInt(atree.CalculatedPeriods(ThisMeasurement)(CFIFieldName)) <> -1 Then
                                CFIValue = atree.CalculatedPeriods(ThisMeasurement)(CFIFieldName)
                            Else
                                CFIValue = "Null"
                            End If
                        Else
                            ' PerAcreExpansion is copied without the empty or -1 checks. An empty
                            ' value is still written as Null by the caller, and a bare -1 is
                            ' caught by the last line.
                            CFIValue = atree.CalculatedPeriods(ThisMeasurement)(CFIFieldName)
                        End If
                    End If
                Else
                    MsgBox("CfIFieldName does not exist in project:" & CFIFieldName) : If System.Diagnostics.Debugger.IsAttached Then Stop 'to debug problem & add to code, otherwise tool will finish but the "null" value will be incorrect.
                End If
            Else    '(CFITableName <> "Override value")
                If UCase(LANDFIREFieldDataType) = "TEXT" Then
                    CFIValue = "null"
                Else
                    CFIValue = "Null"
                End If
            End If
        End If
        ' Only the bare "-1" is mapped here, so this catches Trees property values and
        ' PerAcreExpansion.
        If CFIValue = "-1" Then CFIValue = "Null"

    End Sub   'GetCFITreeDataVal

    ''' <summary>
    ''' Regen counterpart feeding the seedling and sapling writers. RegenMeasurements and
    ''' RegenCustomMeasurements read currentRegenItem.LogElements, and RegenCalculations reads
    ''' CalcElements, both keyed only by the column name. ThisMeasurement is still converted, so
    ''' non-numeric MeasurementNumber text throws.
    ''' </summary>
    Public Sub GetCFISeedSapDataVal(CFITableName As String, CFIFieldName As String, LANDFIREFieldDataType As String, CurrentMeasurementYear As Integer, MeasurementNumber As String, ByRef CFIValue As String, currentRegenItem As Business.Valsavik.Inventory.IRegen)

#Region "Declarations"
        Dim ThisMeasurement As Integer = CInt(MeasurementNumber)
#End Region

        If Not String.IsNullOrEmpty(CFITableName) Then
            If CFITableName = "RegenMeasurements" Or CFITableName = "RegenCustomMeasurements" Then
                If currentRegenItem.LogElements.ContainsKey(CFIFieldName) Then
                    If UCase(LANDFIREFieldDataType) = "TEXT" Then
                        If Not String.IsNullOrEmpty(currentRegenItem.LogElements(CFIFieldName)) Then
                            ' The -1 test happens before quoting, because once quoted the value
                            ' would no longer match the bare -1 check at the end.
                            If currentRegenItem.LogElements(CFIFieldName) <> "-1" Then
                                CFIValue = "'" + Replace(currentRegenItem.LogElements(CFIFieldName), "'", "''") + "'"
                            Else
                                CFIValue = "Null"
                            End If
                        Else
                            CFIValue = "Null"
                        End If
                    Else
                        If Not String.IsNullOrEmpty(currentRegenItem.LogElements(CFIFieldName)) Then
                            ' Numeric log values must round to more than zero; zero and negatives
                            ' become Null. Positive values are rewritten as the rounded integer in
                            ' quotes, so 3.6 is written as '4'.
                            If CInt(currentRegenItem.LogElements(CFIFieldName)) > 0 Then
                                CFIValue = "'" + CStr(CInt(currentRegenItem.LogElements(CFIFieldName))) + "'"
                            Else
                                CFIValue = "Null"
                            End If
                        Else
                            CFIValue = "Null"
                        End If
                    End If
                Else
                    ' This message names no field and has no Stop; CFIValue stays empty and
                    ' becomes Null in the caller.
                    MsgBox("Field does not exist")
                End If ' not exist
            ElseIf CFITableName = "RegenCalculations" Then
                If currentRegenItem.CalcElements.ContainsKey(CFIFieldName) Then
                    If UCase(LANDFIREFieldDataType) = "TEXT" Then
                        If Not String.IsNullOrEmpty(currentRegenItem.CalcElements(CFIFieldName)) Then
                            If Not currentRegenItem.CalcElements(CFIFieldName) = "-1" Then
                                CFIValue = "'" + Replace(currentRegenItem.CalcElements(CFIFieldName), "'", "''") + "'"
                            Else
                                CFIValue = "Null"
                            End If
                        Else
                            CFIValue = "Null"
                        End If
                    Else
                        If Not String.IsNullOrEmpty(currentRegenItem.CalcElements(CFIFieldName)) Then
                            ' Calculated values other than PerAcreExpansion must round to more
                            ' than zero and are then written unquoted as stored. PerAcreExpansion
                            ' is written as stored even when it is zero or negative.
                            If CFIFieldName <> "PerAcreExpansion" Then
                                If CInt(currentRegenItem.CalcElements(CFIFieldName)) > 0 Then
                                    CFIValue = currentRegenItem.CalcElements(CFIFieldName)
                                Else
                                    CFIValue = "Null"
                                End If
                            Else
                                CFIValue = currentRegenItem.CalcElements(CFIFieldName)
                            End If
                        Else
                            CFIValue = "Null"
                        End If
                    End If
                Else
                    MsgBox("CfIFieldName does not exist in project:" & CFIFieldName) : If System.Diagnostics.Debugger.IsAttached Then Stop 'to debug problem & add to code, otherwise tool will finish but the "null" value will be incorrect.
                End If ' not exist
            Else  '(CFITableName <> "Override value")
                If UCase(LANDFIREFieldDataType) = "TEXT" Then
                    CFIValue = "null"
                Else
                    CFIValue = "Null"
                End If
            End If
        End If 'table name

        ' Catches a bare -1 that arrives through a branch without its own check, such as a
        ' PerAcreExpansion value.
        If CFIValue = "-1" Then CFIValue = "Null"

    End Sub 'GetCFISeedSapDataVal


    ''' <summary>
    ''' Removes every row for aplot's plot number from the six numbered data tables in the target
    ''' database, so the inserts that follow replace rows instead of adding to them. The plot number
    ''' is placed into the SQL unquoted. In this module only GenLANDFIRE_1Plot calls it, which is
    ''' why that writer must run before the tree, seedling and sapling writers for a plot.
    ''' </summary>
    Public Sub DeleteLFData(cnLF As OleDb.OleDbConnection, aplot As Business.Valsavik.Inventory.IPlot)
        Dim PNo As String = aplot.PlotNumber.ToString
        Using LFcmd As OleDb.OleDbCommand = cnLF.CreateCommand
            With LFcmd
                ' Each statement runs on its own. If one throws, for example because a table is
                ' missing, the tables after it keep their rows.
                .CommandText = "Delete rows from 1PLotData where PlotNumber = " & PNo
                .ExecuteNonQuery()
                .CommandText = "Delete rows from 2TreeData where PlotNumber = " & PNo
                .ExecuteNonQuery()
                .CommandText = "Delete rows from 3SeedlingData where PlotNumber = " & PNo          'add the 3Seedlimgs for the Stocking Tally field, etc.
                .ExecuteNonQuery()
                .CommandText = "Delete rows from 4SaplingData where PlotNumber = " & PNo
                .ExecuteNonQuery()
                .CommandText = "Delete rows from 5FuelsData where PlotNumber = " & PNo
                .ExecuteNonQuery()
                .CommandText = "Delete rows from 6FuelsData_1000hr where PlotNumber = " & PNo
                .ExecuteNonQuery()
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds [7LANDFIRE-CFI_Code_Definitions]. It empties the table, then reads every crosswalk
    ''' row joined to its application column's code list, and inserts one row tagged with ResCode
    ''' for each code that has a label.
    ''' </summary>
    Public Sub LoadLANDFIRECodes(cn As OleDb.OleDbConnection, controller As Core.UI.IModuleController, ResCode As String, cnLF As OleDb.OleDbConnection, ByRef report As VALSAVIKTextReport)
        If cnLF Is Nothing Then Exit Sub ' no target database: the file dialog was cancelled

#Region "Declarations"
        Dim LFTableName As String
        Dim LFFieldName As String
        Dim CFIFieldName As String
        Dim CodeValue As String
        Dim CodeLabel As String
        Dim LFFieldDataType As String
        Dim strSQL As String = Nothing
        Dim sql As String
#End Region

        'delete all the land firedata rows in 7LANDFIRE-CFI_Code_Definitions
        report.WriteLine("Clean out 7LANDFIRE-CFI_Code_Definitions")
        Using LFcmd As OleDb.OleDbCommand = cnLF.CreateCommand
            With LFcmd
                ' The whole table is cleared, not only the rows for this ResCode, so after a run
                ' it holds only rows tagged with the current ResCode.
                .CommandText = "Delete rows from [7LANDFIRE-CFI_Code_Definitions]"
                .ExecuteNonQuery()
            End With
        End Using

        'Add records by processing the lookup xwalk table
        sql = "SELECT LANDFIREXWalk.LANDFIRETableName, " &
                            "       LANDFIREXWalk.FieldNumber, " &
                            "        LANDFIREXWalk.LANDFIREFieldDataType, " &
                            "        LANDFIREXWalk.LANDFIREFieldName, " &
                            "        AppTables.TableName, " &
                            "        AppColumns.ColumnName, " &
                            "        LANDFIREXWalk.MeasurementNumber, " &
                            "        AppColumnCodes.Code, " &
                            "        AppColumnCodes.CodeLabel" &
                            " FROM (AppTables " &
                            "        RIGHT JOIN (LANDFIREXWalk" &
                            " LEFT JOIN AppColumns ON LANDFIREXWalk.ColumnID = AppColumns.ID) ON AppTables.ID = AppColumns.TableID) " &
                            "        LEFT JOIN AppColumnCodes ON AppColumns.ID = AppColumnCodes.ColumnID" &
                            " Order by LANDFIRETableName, LANDFIRETableName, Code"

        ' The LEFT JOIN to AppColumnCodes yields one reader row per code. A crosswalk row whose
        ' column has no codes still appears once, with Null Code and CodeLabel.
        report.WriteLine("Running LoadLANDFIRECodes")
        Using subCMD As OleDb.OleDbCommand = cn.CreateCommand
            With subCMD
                .CommandType = CommandType.Text
                .CommandText = sql
                Using rdr As OleDb.OleDbDataReader = .ExecuteReader
                    Dim i = 0
                    If rdr.HasRows Then
                        While rdr.Read
                            If Not String.IsNullOrEmpty(rdr.Item(rdr.GetOrdinal("LANDFIRETableName")).ToString) Then
                                ' Each fragment carries its own trailing comma and space, so the
                                ' pieces can be joined directly into the SELECT list. CodeLabel is
                                ' last and has none; an empty value becomes an unquoted Null.
                                LFTableName = "'" & Replace(rdr.GetString(rdr.GetOrdinal("LANDFIRETableName")), "'", "''") & "', "      '0
                            Else
                                LFTableName = "Null,"
                            End If

                            If Not String.IsNullOrEmpty(rdr.Item(rdr.GetOrdinal("LANDFIREFieldDataType")).ToString) Then
                                LFFieldDataType = "'" & Replace(rdr.GetString(rdr.GetOrdinal("LANDFIREFieldDataType")), "'", "''") & "', "      '1
                            Else
                                LFFieldDataType = "Null,"
                            End If

                            If Not String.IsNullOrEmpty(rdr.Item(rdr.GetOrdinal("LANDFIREFieldName")).ToString) Then
                                LFFieldName = "'" & Replace(rdr.GetString(rdr.GetOrdinal("LANDFIREFieldName")), "'", "''") & "', "      '2
                            Else
                                LFFieldName = "Null,"
                            End If

                            If Not String.IsNullOrEmpty(rdr.Item(rdr.GetOrdinal("ColumnName")).ToString) Then
                                CFIFieldName = "'" & Replace(rdr.GetString(rdr.GetOrdinal("ColumnName")), "'", "''") & "', "      '3
                            Else
                                CFIFieldName = "Null,"
                            End If

                            If Not String.IsNullOrEmpty(rdr.Item(rdr.GetOrdinal("Code")).ToString) Then
                                CodeValue = "'" & Replace(rdr.GetString(rdr.GetOrdinal("Code")), "'", "''") & "', "      '4
                            Else
                                CodeValue = "Null,"
                            End If

                            If Not String.IsNullOrEmpty(rdr.Item(rdr.GetOrdinal("CodeLabel")).ToString) Then
                                CodeLabel = "'" & Replace(rdr.GetString(rdr.GetOrdinal("CodeLabel")), "'", "''") & "' "      '5
                            Else
                                CodeLabel = "Null"
                            End If

                            ' Rows without a label, including crosswalk rows whose column has no
                            ' codes, are skipped, so the table holds only labelled codes.
                            If Not CodeLabel = "Null" Then
                                Using subcmd2 As OleDb.OleDbCommand = cnLF.CreateCommand
                                    With subcmd2
                                        'Add records by processing the lookup xwalk table
                                        strSQL = "INSERT INTO [7LANDFIRE-CFI_Code_Definitions] ( " &
                                                        "ReservationCode, [LANDFIRE FieldName], Field_Name, Code_Value, Code_Label ) " &
                                                        "SELECT '" & Replace(ResCode, "'", "''") & "'," &
                                                        LFFieldName & CFIFieldName & CodeValue & CodeLabel
                                        ' For example, ResCode XY with field Aspect, mapped to
                                        ' column Aspect, and code 1 labelled North gives "… SELECT
                                        ' 'XY','Aspect', 'Aspect', '1', 'North' ", which inserts
                                        ' one row.
                                        report.WriteLine("Running LoadLANDFIRECodes")
                                        report.WriteLine(strSQL)

                                        .CommandText = strSQL
                                        .ExecuteNonQuery()
                                    End With
                                End Using
                            End If
                        End While
                    End If
                End Using
            End With
        End Using
    End Sub ' LoadLANDFIRECodes

End Module
