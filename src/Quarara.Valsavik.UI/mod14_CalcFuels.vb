' Recomputes downed woody fuel loads for every fuels transect of one plot and stores them back on
' the FuelsTransects rows. It first sets the computed columns of all the plot's transects to Null,
' then reads those transects in TransectNumber order. For each row it derives a slope factor,
' per-class transect lengths and the 1-, 10- and 100-hour loads from the tallies. For the same row
' it then queries the FuelsTransect1000HrPieces rows by FuelTransectID and adds each piece to a
' sound or a rotten 1000-hour total. The row's loads, its total and its two-reading litter and
' duff averages are written with an UPDATE keyed on FuelTransectID, each query on its own
' connection because the outer reader keeps the first one busy.
Imports System.Data.OleDb
Imports System.Globalization
Imports Quarara.Business.Core.Entities
Imports Quarara.Business.Valsavik.Entities
Imports Quarara.Business.Valsavik.Interfaces
Imports Quarara.Business.Valsavik.Inventory

Public Module mod14_CalcFuels

    ''' <summary>
    ''' Of its arguments the method reads only aPlot.PlotNumber and the controller's connection
    ''' string. The controller must be a VALSAVIKController, or every CType cast throws
    ''' InvalidCastException. Each statement commits on its own with no transaction, so a failure
    ''' partway leaves earlier transects updated and later ones still Null from the reset.
    ''' </summary>
    Public Sub Fuels_Calc_Transects(controller As Quarara.Core.UI.IModuleController, aPlot As IPlot, intCurrentMeas As Integer, ByRef report As VALSAVIKTextReport)
        Dim tran_value, slope_corr As Single
        ' Transect tallies and adjusted values
        Dim Fuels1Hour As Double
        Dim Fuels10Hour As Double
        Dim Fuels100Hour As Double
        Dim Fuels1000S As Double
        Dim Fuels1000R As Double
        ' Keys both the 1000-hour piece query and the per-row UPDATE. It is read from the current
        ' transect row before either of them runs.
        Dim FuelsTransectID As Guid
        ' FuelsTransAvg holds the litter-depth average and FuelsDuffAvg the duff-depth average.
        ' Both are Single and are overwritten for each row before being written.
        Dim FuelsTransAvg As Single
        Dim FuelsDuffAvg As Single
        Dim FuelsTempCommandString As String
        ' Every connection in this method is opened inside a Using block. It is disposed even when
        ' its command throws.
        Using connection1 = New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
            connection1.Open()

            Using command1 As OleDbCommand = connection1.CreateCommand()
                ' Clears every computed column for the plot before anything is recalculated. A
                ' transect the loop below never reaches then shows Null rather than a total left
                ' over from an earlier run. The plot number is an integer, so it needs no quoting
                ' in the SQL text.
                FuelsTempCommandString = ("UPDATE FuelsTransects SET " _
                    & "FuelsTransects.TransectTotalTonsAcre = Null,  " _
                    & "   FuelsTransects.TransectTons1Hour = Null,  " _
                    & "    FuelsTransects.TransectTons10Hour = Null,  " _
                    & "    FuelsTransects.TransectTons100Hour = Null,  " _
                    & "    FuelsTransects.TransectTons1000SHour = Null,  " _
                    & "    FuelsTransects.TransectTons1000RHour = Null,  " _
                    & "    FuelsTransects.TransectAverageLitterDepth = Null,  " _
                    & "    FuelsTransects.TransectAverageDuffDepth = Null  " _
                    & "    WHERE FuelsTransects.PlotNumber= " & aPlot.PlotNumber.ToString)
                command1.CommandType = CommandType.Text
                With command1
                    .CommandText = FuelsTempCommandString
                    .ExecuteNonQuery()
                End With
            End Using
        End Using

        Dim FuelTransectID As Guid
        Dim PlotNumber As Integer
        Dim TransectNumber As Integer
        Dim DirectionToTransect As Integer
        Dim DistanceToTransect As Single
        Dim DirectionOfTransect As Integer
        Dim TransectSlope As Single
        Dim Hr1TranLen As Single
        Dim Hr10TranLen As Single
        Dim Hr100TranLen As Single
        Dim Hr1000TranLen As Single
        Dim DuffDepth1 As Single
        Dim DuffDepth2 As Single
        Dim LitterHeight1 As Single
        Dim LitterHeight2 As Single
        Dim LitterHeight3 As Single
        Dim FuelDepth1 As Single
        Dim FuelDepth2 As Single
        Dim FuelDepth3 As Single
        Dim BrushPctCover As Single
        Dim BrushSpecies1 As String
        Dim BrushHeight1 As Single
        Dim BrushSpecies2 As String
        Dim BrushHeight2 As Single
        Dim BrushSpecies3 As String
        Dim BrushHeight3 As Single
        Dim BrushSpecies4 As String
        Dim BrushHeight4 As Single
        Dim BrushSpecies5 As String
        Dim BrushHeight5 As Single
        Dim GrassPctCover As Single
        Dim GrassSpecies1 As String
        Dim GrassHeight1 As Single
        Dim GrassSpecies2 As String
        Dim GrassHeight2 As Single
        Dim GrassSpecies3 As String
        Dim GrassHeight3 As Single
        Dim GrassSpecies4 As String
        Dim GrassHeight4 As Single
        Dim GrassSpecies5 As String
        Dim GrassHeight5 As Single
        Dim Fuels1HourTally As Single
        Dim Fuels10HourTally As Single
        Dim Fuels100HourTally As Single
        ' Multiplies every load class on the current transect, including each 1000-hour piece. It
        ' is 1 when the row's slope is Null.
        Dim SlopeFactor As Single
        Dim NoStudy As Boolean
        ' Holds the squared diameter of the current 1000-hour piece. It takes the place that the
        ' tally times the space factor has in the smaller classes.
        Dim SpeciesWest As Single
        Dim LBPercent As Single
        Dim LBSvalue1000 As Single
        Dim LBnsvalue1000 As Single
        Dim ADFFactor As Single
        Dim SpaceFactor As Single
        Dim AngleFactor As Single

        ' Double running total for one row. It is set to the 1-, 10- and 100-hour sum and then
        ' increased by both 1000-hour totals.
        Dim TotalFuelsTonsAcre As Double
        Dim sCmdT As String

        Using connection1 = New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
            connection1.Open()

            Using command1 As OleDbCommand = connection1.CreateCommand()
                With command1
                    .CommandType = CommandType.Text
                    ' Columns are looked up by name through GetOrdinal, so their order in this
                    ' list can change freely. Ordering by TransectNumber fixes the order in which
                    ' rows are recalculated and written.
                    sCmdT = ("SELECT FuelsTransects.FuelTransectID, " _
                    & "       FuelsTransects.PlotID, " _
                    & "        FuelsTransects.PlotNumber, " _
                    & "        FuelsTransects.TransectNumber, " _
                    & "        FuelsTransects.DirectionToTransect, " _
                    & "        FuelsTransects.DistanceToTransect, " _
                    & "        FuelsTransects.DirectionOfTransect, " _
                    & "        FuelsTransects.TransectSlope, " _
                    & "        FuelsTransects.[1HRTranLen], " _
                    & "        FuelsTransects.[10HRTranLen], " _
                    & "        FuelsTransects.[100HRTranLen], " _
                    & "        FuelsTransects.[1000HRTranLen], " _
                    & "        FuelsTransects.DuffDepth1, " _
                    & "        FuelsTransects.DuffDepth2, " _
                    & "        FuelsTransects.LitterHeight1, " _
                    & "        FuelsTransects.LitterHeight2, " _
                    & "        FuelsTransects.LitterHeight3, " _
                    & "        FuelsTransects.FuelDepth1, " _
                    & "        FuelsTransects.FuelDepth2, " _
                    & "        FuelsTransects.FuelDepth3, " _
                    & "        FuelsTransects.BrushPctCover, " _
                    & "        FuelsTransects.BrushSpecies1, " _
                    & "        FuelsTransects.BrushHeight1, " _
                    & "        FuelsTransects.BrushSpecies2, " _
                    & "        FuelsTransects.BrushHeight2, " _
                    & "        FuelsTransects.BrushSpecies3, " _
                    & "        FuelsTransects.BrushHeight3, " _
                    & "        FuelsTransects.BrushSpecies4, " _
                    & "        FuelsTransects.BrushHeight4, " _
                    & "        FuelsTransects.BrushSpecies5, " _
                    & "        FuelsTransects.BrushHeight5, " _
                    & "        FuelsTransects.GrassPctCover, " _
                    & "        FuelsTransects.GrassSpecies1, " _
                    & "        FuelsTransects.GrassHeight1, " _
                    & "        FuelsTransects.GrassSpecies2, " _
                    & "        FuelsTransects.GrassHeight2, " _
                    & "        FuelsTransects.GrassSpecies3, " _
                    & "        FuelsTransects.GrassHeight3, " _
                    & "        FuelsTransects.GrassSpecies4, " _
                    & "        FuelsTransects.GrassHeight4, " _
                    & "        FuelsTransects.GrassSpecies5, " _
                    & "        FuelsTransects.GrassHeight5, " _
                    & "        FuelsTransects.Fuels1HourTally, " _
                    & "        FuelsTransects.Fuels10HourTally, " _
                    & "        FuelsTransects.Fuels100HourTally, " _
                    & "        FuelsTransects.TransectTotalTonsAcre, " _
                    & "        FuelsTransects.TransectTons1Hour, " _
                    & "        FuelsTransects.TransectTons10Hour, " _
                    & "        FuelsTransects.TransectTons100Hour, " _
                    & "        FuelsTransects.TransectTons1000SHour, " _
                    & "        FuelsTransects.TransectTons1000RHour, " _
                    & "        FuelsTransects.TransectAverageLitterDepth, " _
                    & "        FuelsTransects.TransectAverageDuffDepth " _
                    & "FROM  FuelsTransects " _
                    & "WHERE FuelsTransects.PlotNumber= " & aPlot.PlotNumber.ToString & " Order by TransectNumber")
                    ' The SELECT filters on the same PlotNumber as the reset, so it covers exactly
                    ' the rows that were just cleared.
                    .CommandText = sCmdT

                    FuelsTransAvg = 0.0
                    FuelsDuffAvg = 0.0
                    Using drFuels As OleDbDataReader = .ExecuteReader()
                        ' With no transects for the plot the loop never runs, and the computed
                        ' columns stay Null from the reset.
                        If drFuels.HasRows Then
                            'Get Values/Set variables

                            Do While drFuels.Read
                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("FuelTransectID")) Then FuelsTransectID = drFuels.GetGuid(drFuels.GetOrdinal("FuelTransectID"))

                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("TransectNumber")) Then
                                    ' GetInt16 requires the column to be a 16-bit integer. Another
                                    ' numeric type raises InvalidCastException instead of being
                                    ' converted; this holds for the slope and the three tallies
                                    ' too.
                                    TransectNumber = drFuels.GetInt16(drFuels.GetOrdinal("TransectNumber"))
                                Else
                                    TransectNumber = 1
                                End If 'not filled in so there is a default of 1

                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("TransectSlope")) Then
                                    TransectSlope = drFuels.GetInt16(drFuels.GetOrdinal("TransectSlope"))
                                    ' Converts percent slope into the correction sqrt(1 +
                                    ' (slope/100)^2). A 30 percent slope gives sqrt(1.09) ≈ 1.044,
                                    ' raising each load on that transect by about 4.4 percent, and
                                    ' 100 percent gives about 1.414. TransectSlope is Single, so
                                    ' the division keeps its fraction.
                                    SlopeFactor = Math.Sqrt(1 + ((TransectSlope / 100) ^ 2))
                                Else
                                    SlopeFactor = 1
                                End If 'Data not filled in so there is a default of None (i.e., Slope correction factor equals 1)

                                ' A Null length falls back to 6, 12, 12 or 50 for the 1-, 10-,
                                ' 100- and 1000-hour classes. Each length is the divisor of its
                                ' own class formula below. GetValue returns the column's own type,
                                ' which the assignment converts to Single.
                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("1HRTranLen")) Then
                                    Hr1TranLen = drFuels.GetValue(drFuels.GetOrdinal("1HRTranLen"))
                                Else
                                    Hr1TranLen = 6
                                End If ' 1hr Transect Length

                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("10HRTranLen")) Then
                                    Hr10TranLen = drFuels.GetValue(drFuels.GetOrdinal("10HRTranLen"))
                                Else
                                    Hr10TranLen = 12
                                End If ' 10hr Transect Length

                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("100HRTranLen")) Then
                                    Hr100TranLen = drFuels.GetValue(drFuels.GetOrdinal("100HRTranLen"))
                                Else
                                    Hr100TranLen = 12
                                End If ' 100hr Transect Length

                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("1000HRTranLen")) Then
                                    Hr1000TranLen = drFuels.GetValue(drFuels.GetOrdinal("1000HRTranLen"))
                                Else
                                    Hr1000TranLen = 50
                                End If ' 1000hr Transect Length

                                'Transect average litter and duff depth
                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("LitterHeight1")) Then
                                    ' Litter and duff readings default to 0 when Null.
                                    LitterHeight1 = drFuels.GetValue(drFuels.GetOrdinal("LitterHeight1"))
                                Else
                                    LitterHeight1 = 0
                                End If
                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("LitterHeight2")) Then
                                    LitterHeight2 = drFuels.GetValue(drFuels.GetOrdinal("LitterHeight2"))
                                Else
                                    LitterHeight2 = 0
                                End If

                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("DuffDepth1")) Then
                                    DuffDepth1 = drFuels.GetValue(drFuels.GetOrdinal("DuffDepth1"))
                                Else
                                    DuffDepth1 = 0
                                End If
                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("DuffDepth2")) Then
                                    DuffDepth2 = drFuels.GetValue(drFuels.GetOrdinal("DuffDepth2"))
                                Else
                                    DuffDepth2 = 0
                                End If

                                ' Only the first two litter and duff readings feed the averages,
                                ' and a Null reading counts as 0. Litter readings of 2 and Null
                                ' therefore average 1, not 2.
                                FuelsTransAvg = ((LitterHeight1 + LitterHeight2) / 2)
                                FuelsDuffAvg = ((DuffDepth1 + DuffDepth2) / 2)

                                'set initial variables
                                Fuels1Hour = 0
                                Fuels10Hour = 0
                                Fuels100Hour = 0
                                Fuels1000S = 0
                                Fuels1000R = 0

                                'now, get variables
                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("Fuels1HourTally")) Then
                                    ' A Null tally counts as zero pieces, giving a zero load for
                                    ' that class.
                                    Fuels1HourTally = drFuels.GetInt16(drFuels.GetOrdinal("Fuels1HourTally"))
                                Else
                                    Fuels1HourTally = 0
                                End If

                                SpaceFactor = 0.0151 'the % of a 1-sq ft plot that a 1-Hr fuel occupies
                                ADFFactor = 0.48 'the AVERAGE ASSUMED ADF (ADF for one DO LOT for a conifer stand cleaning marks
                                ' The angle factor 1.13 is shared by the three small classes. The
                                ' 1000-hour pieces use 1 instead.
                                AngleFactor = 1.13

                                ' Load is 11.64 × tally × space factor × ADF × angle factor ×
                                ' SlopeFactor, divided by the class transect length. A tally of 10
                                ' on a flat transect of length 6 gives 11.64 × 10 × 0.0151 × 0.48
                                ' × 1.13 / 6 ≈ 0.159. CSng narrows the result to Single precision
                                ' before it is kept in the Double.
                                Fuels1Hour = CSng((11.64 * Fuels1HourTally * SpaceFactor * ADFFactor * AngleFactor * SlopeFactor) / Hr1TranLen)

                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("Fuels10HourTally")) Then
                                    ' Fuels1HourTally is reused to hold the 10-hour tally, and
                                    ' later the 100-hour tally. Each read must stay directly
                                    ' before its own formula, or a class would use the previous
                                    ' class's count.
                                    Fuels1HourTally = drFuels.GetInt16(drFuels.GetOrdinal("Fuels10HourTally"))
                                Else
                                    Fuels1HourTally = 0
                                End If

                                SpaceFactor = 0.289 'the % of a 1-sq ft plot that a 10-Hr fuel occupies
                                ADFFactor = 0.48 'the AVERAGE ASSUMED ADF (ADF for one DO LOT for a conifer stand cleaning marks
                                AngleFactor = 1.13

                                ' Same formula with the 10-hour space factor and length. A tally
                                ' of 5 on a flat transect of length 12 gives 11.64 × 5 × 0.289 ×
                                ' 0.48 × 1.13 / 12 ≈ 0.760.
                                Fuels10Hour = CSng((11.64 * Fuels1HourTally * SpaceFactor * ADFFactor * AngleFactor * SlopeFactor) / Hr10TranLen)

                                If Not drFuels.IsDBNull(drFuels.GetOrdinal("Fuels100HourTally")) Then
                                    Fuels1HourTally = drFuels.GetInt16(drFuels.GetOrdinal("Fuels100HourTally"))
                                Else
                                    Fuels1HourTally = 0
                                End If

                                ' The 100-hour class uses an ADF of 0.4 rather than the 0.48 of
                                ' the two smaller classes.
                                SpaceFactor = 2.76 'the % of a 1-sq ft plot that a 100-Hr fuel occupies
                                ADFFactor = 0.4 'the AVERAGE ASSUMED ADF (ADF for one DO LOT for a conifer stand cleaning marks
                                AngleFactor = 1.13

                                ' A tally of 2 on a flat transect of length 12 gives 11.64 × 2 ×
                                ' 2.76 × 0.4 × 1.13 / 12 ≈ 2.420.
                                Fuels100Hour = CSng((11.64 * Fuels1HourTally * SpaceFactor * ADFFactor * AngleFactor * SlopeFactor) / Hr100TranLen)

                                'NOW GET THE FUEL TRANSECT 1000 HR PIECES...
                                TotalFuelsTonsAcre = (Fuels1Hour + Fuels10Hour + Fuels100Hour)


                                ' drFuels still holds connection1 open while its rows are read.
                                ' The piece query therefore runs on a second connection, opened
                                ' and closed once per transect.
                                Using connection2 = New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
                                    connection2.Open()

                                    Using command2 As OleDbCommand = connection2.CreateCommand()
                                        With command2
                                            .CommandType = CommandType.Text
                                            ' The braces around the Guid form a GUID literal that
                                            ' Access SQL compares with the FuelTransectID column.
                                            ' Guid.ToString yields only hex digits and hyphens, so
                                            ' no quoting is needed.
                                            FuelsTempCommandString = ("SELECT FuelsTransect1000HrPieces.FuelPieceID, " _
                                    & "       FuelsTransect1000HrPieces.FuelTransectID, " _
                                    & "        FuelsTransect1000HrPieces.TallyNumber, " _
                                    & "        FuelsTransect1000HrPieces.SpeciesCode, " _
                                    & "        FuelsTransect1000HrPieces.FuelsSoundness, " _
                                    & "        FuelsTransect1000HrPieces.Diameter, " _
                                    & "        FuelsTransect1000HrPieces.Tons " _
                                    & "FROM  FuelsTransect1000HrPieces " _
                                    & "WHERE FuelsTransect1000HrPieces.FuelTransectID= {" & FuelsTransectID.ToString & "}")
                                            ' Both 1000-hour totals restart at zero for each
                                            ' transect, so pieces from one transect never carry
                                            ' into the next. A transect with no pieces keeps both
                                            ' totals at zero.
                                            Fuels1000S = 0
                                            Fuels1000R = 0
                                            .CommandText = FuelsTempCommandString
                                            Using drFuels1000 As OleDbDataReader = .ExecuteReader()
                                                If drFuels1000.HasRows Then
                                                    Do While drFuels1000.Read
                                                        LBSvalue1000 = 0
                                                        LBnsvalue1000 = 0
                                                        ' get values
                                                        If Not drFuels1000.IsDBNull(drFuels1000.GetOrdinal("Diameter")) Then
                                                            ' A diameter of 10 gives 100. A Null diameter adds
                                                            ' nothing, though the piece is still read and still
                                                            ' goes through the soundness test.
                                                            SpeciesWest = CSng(drFuels1000.GetValue(drFuels1000.GetOrdinal("Diameter"))) ^ 2
                                                        Else
                                                            SpeciesWest = 0
                                                        End If

                                                        If Not drFuels1000.IsDBNull(drFuels1000.GetOrdinal("FuelsSoundness")) Then
                                                            ' UCase makes the test case-insensitive: "s" or "S"
                                                            ' adds to the sound total with ADF 0.4, and any
                                                            ' other text to the rotten total with ADF 0.3. On a
                                                            ' flat transect of length 50, a sound piece of
                                                            ' diameter 10 adds 11.64 × 100 × 0.4 / 50 = 9.312
                                                            ' and a rotten one 6.984. GetString requires the
                                                            ' column to hold text.
                                                            If (UCase(drFuels1000.GetString(drFuels1000.GetOrdinal("FuelsSoundness"))) = "S") Then
                                                                SpaceFactor = LBnsvalue1000
                                                                ADFFactor = 0.4
                                                                AngleFactor = 1
                                                                Fuels1000S = Fuels1000S + CSng((11.64 * SpeciesWest * ADFFactor * AngleFactor * SlopeFactor) / Hr1000TranLen)
                                                            Else
                                                                SpaceFactor = LBSvalue1000
                                                                ADFFactor = 0.3
                                                                AngleFactor = 1
                                                                Fuels1000R = Fuels1000R + CSng((11.64 * SpeciesWest * ADFFactor * AngleFactor * SlopeFactor) / Hr1000TranLen)
                                                            End If
                                                        Else
                                                            ' A piece whose soundness is Null is counted as
                                                            ' sound.
                                                            SpaceFactor = LBnsvalue1000
                                                            ADFFactor = 0.4
                                                            AngleFactor = 1
                                                            ' The loop adds every piece to a running total, so
                                                            ' the order of the pieces does not change the sums.
                                                            Fuels1000S = Fuels1000S + CSng((11.64 * SpeciesWest * ADFFactor * AngleFactor * SlopeFactor) / Hr1000TranLen)
                                                        End If
                                                    Loop
                                                End If
                                            End Using
                                        End With
                                    End Using
                                End Using

                                ' The row total is the three small classes plus both 1000-hour
                                ' totals. With the sample values above, 0.159 + 0.760 + 2.420 +
                                ' 9.312 gives about 12.651.
                                TotalFuelsTonsAcre = TotalFuelsTonsAcre + Fuels1000S + Fuels1000R

                                ' A third connection writes the row, since connection1 is still
                                ' busy with the transect reader.
                                Using connection3 = New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
                                    connection3.Open()

                                    Using command3 As OleDbCommand = connection3.CreateCommand()
                                        ' Each number goes through ToString with the invariant
                                        ' culture, so the SQL literal always uses a point as the
                                        ' decimal separator. The WHERE on FuelTransectID limits
                                        ' the update to the current transect.
                                        Dim AggrStand_Fuels_CommandString As String = ("UPDATE FuelsTransects SET " _
                                    & "   FuelsTransects.TransectTotalTonsAcre = " & TotalFuelsTonsAcre.ToString(CultureInfo.InvariantCulture) & ", " _
                                    & "       FuelsTransects.TransectTons1Hour = " & Fuels1Hour.ToString(CultureInfo.InvariantCulture) & ", " _
                                    & "       FuelsTransects.TransectTons10Hour = " & Fuels10Hour.ToString(CultureInfo.InvariantCulture) & ", " _
                                    & "       FuelsTransects.TransectTons100Hour =  " & Fuels100Hour.ToString(CultureInfo.InvariantCulture) & ", " _
                                    & "       FuelsTransects.TransectTons1000SHour =  " & Fuels1000S.ToString(CultureInfo.InvariantCulture) & ", " _
                                    & "       FuelsTransects.TransectTons1000RHour = " & Fuels1000R.ToString(CultureInfo.InvariantCulture) & ", " _
                                    & "       FuelsTransects.TransectAverageLitterDepth = " & FuelsTransAvg.ToString(CultureInfo.InvariantCulture) & ", " _
                                    & "       FuelsTransects.TransectAverageDuffDepth = " & FuelsDuffAvg.ToString(CultureInfo.InvariantCulture) _
                                    & " WHERE  FuelsTransects.FuelTransectID= {" & FuelsTransectID.ToString & "} ;")
                                        command3.CommandType = CommandType.Text
                                        With command3
                                            .CommandText = AggrStand_Fuels_CommandString
                                            ' Each transect is written as soon as it is computed,
                                            ' before the outer reader moves on to the next row.
                                            .ExecuteNonQuery()
                                        End With
                                    End Using
                                End Using
                            Loop
                        End If
                    End Using
                End With
            End Using
        End Using
    End Sub


End Module
