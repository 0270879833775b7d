' Imports a comma-separated inventory file one line at a time into the business layer through the
' controller's business facade. ASCIIUpload asks for a file, counts its lines to size a progress
' bar, then reads the file again, taking each line's record type from field 0 and dispatching on
' it. A plot header loads or creates the plot. A plot measurement fills plot attributes and period
' measurements and saves the plot. Tree and regen lines load or create their item under the
' current plot, fill it and save it. The last header's fields and plot are kept across lines, so a
' header must come before the lines that belong to it; empty numeric fields become the type's
' MinValue.
Imports System.Data.SqlClient
Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Controls.OptionsWindow
Imports Quarara.Controls.ListSelectorPanel
Imports Quarara.Core.UI
Imports System.IO
Imports Quarara.Core.UI.WinForms
''' <summary>
''' Module-level state (the field buffer and the record type index) is shared between the upload
''' loop and the fixed-width reader, so only one upload should run at a time.
''' </summary>
Module ASCII_Importer

#Region "Helper methods"

#Region "Finders/Creators"
    ''' <summary>
    ''' The integer in field 0 of every line selects which of these four handlers in ASCIIUpload
    ''' processes the line; any other integer matches no Case and the line is skipped.
    ''' </summary>
    Private Enum RecordType
        PlotHeader = 0
        PlotMeasurement = 1
        Tree = 2
        Regen = 3
    End Enum

    ''' <summary>
    ''' Values are positions in the split line, with position 0 kept for the record type; members
    ''' after Version continue consecutively, so PlotNumber is 3 and Crew is 8, meaning a header
    ''' line needs at least 9 fields.
    ''' </summary>
    Private Enum PlotHeaderIndex
        PlotID = 1
        Version = 2
        PlotNumber
        MeasurementMonth
        MeasurementDay
        MeasurementYear
        PlotStatus
        Crew
    End Enum

    ''' <summary>
    ''' Positions in a plot measurement line: MeasurementID is 1 and PlotRemarks ends at 26, so the
    ''' line needs at least 27 fields or reading the last one throws IndexOutOfRangeException.
    ''' </summary>
    Private Enum PlotMeasurementIndex
        MeasurementID = 1
        Compartment
        ManagementUnit
        ForestClassification
        SlopePercent
        Aspect
        LandForm
        Elevation
        HabitatType
        CanopyClosurePC
        CanopyClosureNorth
        CanopyClosureEast
        CanopyClosureSouth
        CanopyClosureWest
        CutTreatment
        CutDate
        FollowupTreatment
        FollowupDate
        Stockability_Factor
        StockabilityPct
        StandClass
        StandAge
        StandProblem
        SoilCode
        FuelModel
        PlotRemarks
    End Enum

    ''' <summary>
    ''' Positions in a tree line, from TreeID at 1 to TreeRemarks at 37, so a tree line needs at
    ''' least 38 fields; the Tertiary, Last and Current suffixes choose which measurement period a
    ''' value is written to in SetTreeData.
    ''' </summary>
    Private Enum TreeMeasurementIndex
        TreeID = 1
        TreeNumber
        MinorPlotNumber
        SpeciesCode
        TreeHistoryTertiary
        TreeHistoryLast
        TreeHistoryCurrent
        IDBHTertiary
        IDBHLast
        IDBHCurrent
        BDFTDefectTertiary
        BDFTDefectLast
        BDFTDefectCurrent
        TreeAgeTertiary
        TreeAgeLast
        TreeAgeCurrent
        TotalHeightTertiary
        TotalHeightLast
        TotalHeightCurrent
        TreeTaperHeightLast
        TreeTaperHeightCurrent
        Problem1
        Severity1
        Problem2
        Severity2
        Problem3
        Severity3
        DMUMLLast
        DMUMLCurrent
        CrownRatioLast
        CrownRatioCurrent
        SnagDBH
        SnagHeight
        SnagStructureClass
        SnagIndicator
        SnagWildlife
        TreeRemarks
    End Enum

    ''' <summary>
    ''' Positions in a regen line, RegenKey at 1 through Remarks at 7, so a regen line needs at
    ''' least 8 fields.
    ''' </summary>
    Private Enum RegenMeasurementIndex
        RegenKey = 1
        MinorPlotNumber
        SpeciesCode
        IDBH
        StemCount
        CropCount
        Remarks
    End Enum

    ''' <summary>
    ''' Returns the plot whose ID is in field 1, loading it if it exists and otherwise creating a
    ''' new plot with that ID in the current project. The Guid constructor throws FormatException
    ''' when the field is not a valid GUID.
    ''' </summary>
    Private Function GetPlot(controller As IModuleController, plotdata As String()) As IPlot
        Dim aplot As IPlot = Nothing
        Dim plotid As New System.Guid(plotdata(PlotHeaderIndex.PlotID))
        ' DirectCast throws InvalidCastException when the controller is not a VALSAVIKController,
        ' so every helper here depends on that concrete type.
        Dim CFIDBF = DirectCast(controller, VALSAVIKController).BusinessFacade

        If CFIDBF.PlotExists(plotid) Then
            aplot = CFIDBF.GetPlot(plotid)
        Else
            aplot = CFIDBF.NewPlot(DirectCast(controller, VALSAVIKController).CFIProject.ProjectID, plotid)
            ' Only a newly created plot takes its number from the file; an existing plot keeps its
            ' stored number even when the header carries a different one.
            If String.IsNullOrEmpty(plotdata(PlotHeaderIndex.PlotNumber)) Then
                aplot.PlotNumber = Integer.MinValue
            Else
                aplot.PlotNumber = CInt(plotdata(PlotHeaderIndex.PlotNumber))
            End If
        End If

        Return aplot
    End Function

    ''' <summary>
    ''' Loads the tree whose GUID is in field 1 or creates it under the given plot. The tree number
    ''' and species code are set only on creation, so a re-imported tree keeps its stored values for
    ''' both.
    ''' </summary>
    Private Function GetTree(controller As IModuleController, containingplot As IPlot, treedata As String()) As ITree
        Dim atree As ITree = Nothing
        Dim treeid As New System.Guid(treedata(TreeMeasurementIndex.TreeID))
        Dim CFIDBF = DirectCast(controller, VALSAVIKController).BusinessFacade

        If CFIDBF.TreeExists(treeid) Then
            atree = CFIDBF.GetTree(treeid)
        Else
            atree = CFIDBF.NewTree(containingplot.PlotID, treeid)
            If String.IsNullOrEmpty(treedata(TreeMeasurementIndex.TreeNumber)) Then
                ' An empty field becomes the sentinel -32768; text outside the Short range, such
                ' as 40000, throws OverflowException, and non-numeric text throws
                ' InvalidCastException.
                atree.TreeNumber = Short.MinValue
            Else
                atree.TreeNumber = CShort(treedata(TreeMeasurementIndex.TreeNumber))
            End If
            If String.IsNullOrEmpty(treedata(TreeMeasurementIndex.SpeciesCode)) Then
                atree.SpeciesCode = Short.MinValue
            Else
                atree.SpeciesCode = CShort(treedata(TreeMeasurementIndex.SpeciesCode))
            End If
        End If

        Return atree
    End Function

    ''' <summary>
    ''' Loads or creates the regen item keyed by the GUID in field 1. Unlike plots and trees, no
    ''' identifying fields are copied at creation; all values are written later by SetRegenData.
    ''' </summary>
    Private Function GetRegen(controller As IModuleController, containingplot As IPlot, regendata As String()) As IRegen
        Dim aregen As IRegen = Nothing
        Dim regenID As New Guid(regendata(RegenMeasurementIndex.RegenKey))
        Dim CFIDBF = DirectCast(controller, VALSAVIKController).BusinessFacade
        If CFIDBF.RegenExists(regenID) Then
            aregen = CFIDBF.GetRegen(regenID)
        Else
            aregen = CFIDBF.NewRegen(containingplot.PlotID, regenID)
        End If
        Return aregen
    End Function

#End Region

#Region "Setters"

    ''' <summary>
    ''' Needs both the header fields (for date, crew and status) and the measurement line, so it is
    ''' only valid after a header has set plotdata. Numeric plot attributes go onto the plot itself,
    ''' while most other values are stored as raw text in the measurement record for the period
    ''' matching the header's year.
    ''' </summary>
    Private Sub SetPlotData(controller As IModuleController, aplot As IPlot, plotdata As String(), measurementdata As String())

        ' The month, day and year fields are joined as month/day/year and parsed by CDate under
        ' the current culture; an empty or invalid part throws InvalidCastException before
        ' anything is written to the plot.
        Dim MeasurementDate As DateTime = CDate(plotdata(PlotHeaderIndex.MeasurementMonth) & "/" & plotdata(PlotHeaderIndex.MeasurementDay) & "/" & plotdata(PlotHeaderIndex.MeasurementYear))
        'Save Measurement data to the generic measurements in MeasurementRecord
        Dim CFIDBF = DirectCast(controller, VALSAVIKController).BusinessFacade

        With aplot

            If String.IsNullOrEmpty(measurementdata(PlotMeasurementIndex.Aspect)) Then
                .Aspect = Short.MinValue
            Else
                .Aspect = CShort(measurementdata(PlotMeasurementIndex.Aspect))
            End If

            If String.IsNullOrEmpty(measurementdata(PlotMeasurementIndex.Compartment)) Then
                .Compartment = Short.MinValue
            Else
                .Compartment = CShort(measurementdata(PlotMeasurementIndex.Compartment))
            End If

            If String.IsNullOrEmpty(measurementdata(PlotMeasurementIndex.Elevation)) Then
                .Elevation = Short.MinValue
            Else
                .Elevation = CShort(measurementdata(PlotMeasurementIndex.Elevation))
            End If

            ' Habitat type is copied as text with no sentinel, so an empty field stays an empty
            ' string.
            .HabitatType = measurementdata(PlotMeasurementIndex.HabitatType)

            If String.IsNullOrEmpty(measurementdata(PlotMeasurementIndex.LandForm)) Then
                .Landform = Short.MinValue
            Else
                .Landform = CShort(measurementdata(PlotMeasurementIndex.LandForm))
            End If

            If String.IsNullOrEmpty(measurementdata(PlotMeasurementIndex.ManagementUnit)) Then
                .ManagementUnit = Short.MinValue
            Else
                .ManagementUnit = CShort(measurementdata(PlotMeasurementIndex.ManagementUnit))
            End If

            If String.IsNullOrEmpty(measurementdata(PlotMeasurementIndex.SlopePercent)) Then
                .SlopePercent = Short.MinValue
            Else
                .SlopePercent = CShort(measurementdata(PlotMeasurementIndex.SlopePercent))
            End If

            If String.IsNullOrEmpty(measurementdata(PlotMeasurementIndex.SoilCode)) Then
                .SoilCode = Short.MinValue
            Else
                .SoilCode = CShort(measurementdata(PlotMeasurementIndex.SoilCode))
            End If

        End With

        ' The header's year is mapped to its measurement period, and that period's PeriodYear is
        ' used as the key into the plot's measurements, so a year inside a period writes to the
        ' period's record rather than to one keyed by the raw year.
        Dim onemeasure As Integer = CFIDBF.MeasurementPeriods.GetPeriodForYear(CInt(plotdata(PlotHeaderIndex.MeasurementYear))).PeriodYear
        With aplot.Measurements.Item(onemeasure)
            .Item("Crew") = plotdata(PlotHeaderIndex.Crew)
            .Item("Cut_Date") = measurementdata(PlotMeasurementIndex.CutDate)
            .Item("Cut_Treatment") = measurementdata(PlotMeasurementIndex.CutTreatment)
            .Item("Followup_Date") = measurementdata(PlotMeasurementIndex.FollowupDate)
            .Item("Followup_Treatment") = measurementdata(PlotMeasurementIndex.FollowupTreatment)
            .Item("ForestClassification") = measurementdata(PlotMeasurementIndex.ForestClassification)
            ' The parsed date is stored back as text in the current culture's format, not as the
            ' original three fields.
            .Item("MeasurementDate") = MeasurementDate.ToString
            .Item("PlotRemarks") = measurementdata(PlotMeasurementIndex.PlotRemarks)
            .Item("PlotStatus") = plotdata(PlotHeaderIndex.PlotStatus)
            .Item("StandAge") = measurementdata(PlotMeasurementIndex.StandAge)
            .Item("Stand_Class") = measurementdata(PlotMeasurementIndex.StandClass)
            .Item("Stockability_Pct") = measurementdata(PlotMeasurementIndex.StockabilityPct)

            .Item("Canopy_Closure_East") = measurementdata(PlotMeasurementIndex.CanopyClosureEast)
            .Item("Canopy_Closure_North") = measurementdata(PlotMeasurementIndex.CanopyClosureNorth)
            .Item("CanopyClosure") = measurementdata(PlotMeasurementIndex.CanopyClosurePC)
            .Item("Canopy_Closure_South") = measurementdata(PlotMeasurementIndex.CanopyClosureSouth)
            .Item("Canopy_Closure_West") = measurementdata(PlotMeasurementIndex.CanopyClosureWest)
            .Item("Fuel_Model") = measurementdata(PlotMeasurementIndex.FuelModel)
            .Item("StockabilityFactor") = measurementdata(PlotMeasurementIndex.Stockability_Factor)
            .Item("Stand_Problem") = measurementdata(PlotMeasurementIndex.StandProblem)

        End With

    End Sub

    ''' <summary>
    ''' Spreads one tree line across up to three period records, each keyed by its PeriodYear from
    ''' the facade. The tertiary period gets five fields; the last period also gets crown ratio,
    ''' DMUML and taper height. The current period gets the full set, including minor plot, problem
    ''' and severity pairs, snag values and remarks. All values are stored as raw strings, empty
    ''' ones included.
    ''' </summary>
    Private Sub SetTreeData(controller As IModuleController, atree As ITree, measurementdata As String())

        Dim periodYear As Integer = 0
        Dim CFIDBF = DirectCast(controller, VALSAVIKController).BusinessFacade
        With atree.Measurements

            ' Each period is turned into its PeriodYear key before writing. If two periods shared
            ' a year, the later block would overwrite fields of the earlier one.
            ' A project of two periods has no tertiary period.
            If CFIDBF.TertiaryMeasurementPeriod IsNot Nothing Then
                periodYear = CFIDBF.TertiaryMeasurementPeriod.PeriodYear
                .Item(periodYear).Item("BDFTDefect") = measurementdata(TreeMeasurementIndex.BDFTDefectTertiary)
                .Item(periodYear).Item("IDBH") = measurementdata(TreeMeasurementIndex.IDBHTertiary)
                .Item(periodYear).Item("TotalHeight") = measurementdata(TreeMeasurementIndex.TotalHeightTertiary)
                .Item(periodYear).Item("TreeAge") = measurementdata(TreeMeasurementIndex.TreeAgeTertiary)
                .Item(periodYear).Item("TreeHistory") = measurementdata(TreeMeasurementIndex.TreeHistoryTertiary)
            End If

            periodYear = CFIDBF.LastMeasurementPeriod.PeriodYear
            .Item(periodYear).Item("BDFTDefect") = measurementdata(TreeMeasurementIndex.BDFTDefectLast)
            .Item(periodYear).Item("CrownRatio") = measurementdata(TreeMeasurementIndex.CrownRatioLast)
            .Item(periodYear).Item("DMUML") = measurementdata(TreeMeasurementIndex.DMUMLLast)
            .Item(periodYear).Item("IDBH") = measurementdata(TreeMeasurementIndex.IDBHLast)
            .Item(periodYear).Item("TotalHeight") = measurementdata(TreeMeasurementIndex.TotalHeightLast)
            .Item(periodYear).Item("TreeAge") = measurementdata(TreeMeasurementIndex.TreeAgeLast)
            .Item(periodYear).Item("TreeHistory") = measurementdata(TreeMeasurementIndex.TreeHistoryLast)
            .Item(periodYear).Item("Tree_Taper_Height") = measurementdata(TreeMeasurementIndex.TreeTaperHeightLast)

            periodYear = CFIDBF.CurrentMeasurementPeriod.PeriodYear

            .Item(periodYear).Item("BDFTDefect") = measurementdata(TreeMeasurementIndex.BDFTDefectCurrent)
            .Item(periodYear).Item("CrownRatio") = measurementdata(TreeMeasurementIndex.CrownRatioCurrent)
            .Item(periodYear).Item("DMUML") = measurementdata(TreeMeasurementIndex.DMUMLCurrent)
            .Item(periodYear).Item("IDBH") = measurementdata(TreeMeasurementIndex.IDBHCurrent)
            .Item(periodYear).Item("MinorPlot") = measurementdata(TreeMeasurementIndex.MinorPlotNumber)
            .Item(periodYear).Item("Problem1") = measurementdata(TreeMeasurementIndex.Problem1)
            .Item(periodYear).Item("Problem2") = measurementdata(TreeMeasurementIndex.Problem2)
            .Item(periodYear).Item("Problem3") = measurementdata(TreeMeasurementIndex.Problem3)
            .Item(periodYear).Item("Severity1") = measurementdata(TreeMeasurementIndex.Severity1)
            .Item(periodYear).Item("Severity2") = measurementdata(TreeMeasurementIndex.Severity2)
            .Item(periodYear).Item("Severity3") = measurementdata(TreeMeasurementIndex.Severity3)
            .Item(periodYear).Item("TotalHeight") = measurementdata(TreeMeasurementIndex.TotalHeightCurrent)
            .Item(periodYear).Item("TreeAge") = measurementdata(TreeMeasurementIndex.TreeAgeCurrent)
            .Item(periodYear).Item("TreeHistory") = measurementdata(TreeMeasurementIndex.TreeHistoryCurrent)
            .Item(periodYear).Item("TreeRemarks") = measurementdata(TreeMeasurementIndex.TreeRemarks)
            .Item(periodYear).Item("Snag_DBH") = measurementdata(TreeMeasurementIndex.SnagDBH)
            .Item(periodYear).Item("Snag_Height") = measurementdata(TreeMeasurementIndex.SnagHeight)
            .Item(periodYear).Item("Snag_Indicator") = measurementdata(TreeMeasurementIndex.SnagIndicator)
            .Item(periodYear).Item("SnagStructureClass") = measurementdata(TreeMeasurementIndex.SnagStructureClass)
            .Item(periodYear).Item("Snag_Wildlife") = measurementdata(TreeMeasurementIndex.SnagWildlife)
            .Item(periodYear).Item("Tree_Taper_Height") = measurementdata(TreeMeasurementIndex.TreeTaperHeightCurrent)
        End With

    End Sub

    ''' <summary>
    ''' Regen values are not split by period; they are written as raw strings into the item's log
    ''' elements, so empty fields stay empty rather than becoming a MinValue sentinel.
    ''' </summary>
    Private Sub SetRegenData(aregenitem As IRegen, measurementdata As String())

        With aregenitem.LogElements
            .Item("SpeciesCode") = measurementdata(RegenMeasurementIndex.SpeciesCode)
            .Item("IDBH") = measurementdata(RegenMeasurementIndex.IDBH)
            .Item("MinorPlot") = measurementdata(RegenMeasurementIndex.MinorPlotNumber)
            .Item("Remarks") = measurementdata(RegenMeasurementIndex.Remarks)
            .Item("StemCount") = measurementdata(RegenMeasurementIndex.StemCount)
            .Item("CropCount") = measurementdata(RegenMeasurementIndex.CropCount)
        End With
    End Sub

#End Region

#End Region

#Region "Python Methods"

    ''' <summary>
    ''' The fields of the current line: a comma-separated line gives a new array of its fields; the
    ''' fixed-width reader writes slots of this module-level buffer (0 to 100), where a slot it does
    ''' not write still holds the previous value.
    ''' </summary>
    Private recordValues(100) As String 'This array will hold all of the parsed field values for checking after control is returned to the ASCIIUpload method.
    ''' <summary>
    ''' Position of the record type in the buffer, 0 for both comma-split lines and the fixed-width
    ''' reader.
    ''' </summary>
    Private _RecordTypeIndex As Integer = 0

#End Region

    ''' <summary>
    ''' Entry point. The user picks a file, then it is read twice: once to count lines for the
    ''' progress bar and once to process them. Each record is saved as soon as it is handled, so a
    ''' failure or a cancel partway leaves the earlier records saved.
    ''' </summary>
    Public Sub ASCIIUpload(controller As IModuleController)
        Dim ofd As New OpenFileDialog
        Dim CFIDBF = DirectCast(controller, VALSAVIKController).BusinessFacade

        ' Any file can be chosen, and the dialog starts in the controller's database directory.
        ofd.Filter = "All files (*.*)|*.*"
        ofd.InitialDirectory = DirectCast(controller, VALSAVIKController).DBDirectory
        ofd.FilterIndex = 1
        Dim recordTypeValue As Integer = Integer.MinValue
        If ofd.ShowDialog = DialogResult.OK Then
            Dim filename As String = ofd.FileName

            Dim recordSeparator As Char = ","c
            Dim strLine As String = String.Empty

            Dim plotdata As String() = Nothing
            Dim currentPlot As IPlot = Nothing

            Dim CurCursor As Cursor = Cursor.Current
            ' The wait cursor stays in place while both passes over the file run.
            Cursor.Current = Cursors.WaitCursor

            'Show the progress bar form.
            Dim progBar As New ProgressDialogForm
            With progBar
                .StartPosition = FormStartPosition.CenterParent
                .PrimaryLabel.Text = "Records"
                .PrimaryProgressBar.Minimum = 0
                ' Maximum starts at 0 and is raised by one per line in the first pass, so a
                ' 120-line file ends with Maximum 120.
                .PrimaryProgressBar.Maximum = 0
                .PrimaryProgressBar.Value = 0
                .PrimaryProgressBar.Minimum = 0
                .SecondaryLabel.Text = String.Empty
                .SecondaryProgressBar.Minimum = 0
                ' The secondary bar runs 0 to 4 and shows the kind of the last record handled: 1
                ' header, 2 measurement, 3 tree, 4 regen.
                .SecondaryProgressBar.Maximum = 4
                .SecondaryProgressBar.Value = 0
                .Show()
            End With
            Application.DoEvents()

            Try
                ' This first pass only counts lines; each one is read and discarded so the primary
                ' bar's Maximum matches the count the second pass will step through.
                Using dataStream As New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read), objReader As New System.IO.StreamReader(dataStream)
                    With progBar
                        Do While Not objReader.EndOfStream
                            .PrimaryProgressBar.Maximum = .PrimaryProgressBar.Maximum + 1
                            strLine = objReader.ReadLine
                        Loop
                        objReader.Close()
                    End With
                End Using

                ' The file is opened again so that processing starts from the first line.
                Using dataStream As New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read), objReader As New System.IO.StreamReader(dataStream)
                    With progBar
                        Do While Not objReader.EndOfStream
                            ' Value increases by one per line and doubles as the 1-based record
                            ' number in the error message below.
                            .PrimaryProgressBar.Value = .PrimaryProgressBar.Value + 1
                            .PrimaryLabel.Text = String.Format("Records - {0}", .PrimaryProgressBar.Value)
                            .Refresh()
                            strLine = objReader.ReadLine
                            If fileName = "CF010F92.PLT" Then
                                SplitFixed_ECherokee92PLT(strLine, ofd.FileName)
                            Else
                                ' Split returns a new array sized to the line's field count, which
                                ' replaces the module buffer; an empty line gives one empty field,
                                ' and that triggers the record type exception below.
                                recordValues = strLine.Split(recordSeparator)
                            End If

                            If Not String.IsNullOrEmpty(recordValues(_RecordTypeIndex)) Then
                                ' A non-numeric record type, such as a stray header row of text,
                                ' throws InvalidCastException here and ends the whole import.
                                recordTypeValue = CInt(recordValues(_RecordTypeIndex))
                            Else
                                Throw New Exception(String.Format("Unable to determine record type of FDR upload record #{0}", .PrimaryProgressBar.Value))
                            End If

                            Select Case recordTypeValue
                                ' Arrays are reference types, so plotdata becomes the same array
                                ' as recordValues, not a copy. SetPlotData later reads the header
                                ' fields from whatever that array holds at that time (the header's
                                ' own fields when each line is split into a new array).
                                Case RecordType.PlotHeader 'plot header
                                    'get the plot data for saving used for measurement data
                                    plotdata = recordValues

                                    ' A Version value of 0 or below prompts the user, such as "0"
                                    ' or "-1", while "3" passes silently; an empty Version makes
                                    ' CInt throw InvalidCastException.
                                    Dim trackingNumberValue As String = plotdata(PlotHeaderIndex.Version)
                                    If Not CInt(trackingNumberValue) > 0 Then 'value is not set properly
                                        Dim msg As String = "The data for plot: " & plotdata(PlotHeaderIndex.PlotID) & vbCrLf & _
                                                        "has not been entered thru FDR." & vbCrLf & _
                                                        "Do you want to continue? "
                                        Dim result As MsgBoxResult = MsgBox(msg, MsgBoxStyle.YesNo, "Unprocessed Plot Data")
                                        If result = MsgBoxResult.No Then
                                            MsgBox("Cancelling")
                                            ' Return leaves the whole upload; the Using blocks
                                            ' dispose the reader and the Finally closes the
                                            ' progress form, while plots and items saved from
                                            ' earlier lines remain saved.
                                            Return
                                        End If
                                    End If


                                    'If we get here then the data to follow will be associated with the current plot.
                                    'The data is kept synchronized, so changing from one plot record to another is ok.
                                    'In SQL world we go to the database here and retrieve the required plot record for processing on this pass thru
                                    currentPlot = GetPlot(controller, plotdata)

                                    ' Header done. currentPlot is the plot for this header.
                                    progBar.SecondaryProgressBar.Value = 1


                                ' Combines this line with the most recent header; before any
                                ' header, plotdata and currentPlot are Nothing and the call fails
                                ' with NullReferenceException.
                                Case RecordType.PlotMeasurement 'plot measurement
                                    'get the plot measurement data
                                    SetPlotData(controller, currentPlot, plotdata, recordValues)

                                    ' A new plot created with an empty number shows its sentinel
                                    ' here as -2147483648.
                                    progBar.SecondaryLabel.Text = String.Format("Plot - {0}", currentPlot.PlotNumber)
                                    'Save the cfiplot data now that the plot data has been entirely read
                                    currentPlot.Save()

                                    progBar.SecondaryProgressBar.Value = 2

                                ' Each tree goes under the plot of the most recent header, though
                                ' an existing tree is loaded by its GUID alone and is not moved to
                                ' that plot.
                                Case RecordType.Tree 'plot tree data
                                    'get the next tree data
                                    Dim currentTree As ITree = GetTree(controller, currentPlot, recordValues)

                                    'Although one record has been fetched all tree data must be gys'd for calculation 
                                    'purposes, as all trees in a same conditon class and species code will affect each 
                                    'other 
                                    SetTreeData(controller, currentTree, recordValues)
                                    progBar.SecondaryLabel.Text = String.Format("Plot - {0}  Tree - {1}", currentPlot.PlotNumber, currentTree.TreeNumber)
                                    'Save tree data now that the tree data has been entirely read
                                    currentTree.Save()

                                    progBar.SecondaryProgressBar.Value = 3

                                ' Regen lines follow the same pattern as trees: load or create by
                                ' GUID, fill from the line, then save at once.
                                Case RecordType.Regen 'plot regen data
                                    'get the next regen data
                                    Dim currentRegen As IRegen = GetRegen(controller, currentPlot, recordValues)

                                    SetRegenData(currentRegen, recordValues)
                                    progBar.SecondaryLabel.Text = String.Format("Plot - {0}  Regen - {1}", currentPlot.PlotNumber, currentRegen.RegenKey)
                                    'Save Regen data now that the regen data has been entirely read
                                    currentRegen.Save()

                                    progBar.SecondaryProgressBar.Value = 4
                            End Select


                        Loop
                        ' The reader is closed here as well as being disposed by the Using block
                        ' that contains it.
                        objReader.Close()
                    End With


                End Using

                progBar.Close()


            Catch ex As Exception
                Throw ex
            Finally
                ' Runs after success, after the cancel Return and after any exception, so the
                ' progress form is closed on every path out of the Try.
                progBar.Close()
            End Try

        End If
    End Sub


#Region "Read Fixed Format PLT File from E Cherokee 92"

    ''' <summary>
    ''' Fixed-width reader for that one file. It takes the first character of the line (Mid is
    ''' 1-based) and stores it in the record type slot.
    ''' </summary>
    Private Sub SplitFixed_ECherokee92PLT(ByVal dataFileRecord As String, ByVal strFileName As String)
        '  Fixed Format Sample (ECherokee92PLT)   
        If strFileName = "CF010F92.PLT" Then
            ' For a line beginning with 2, slot 0 becomes "2" and the line is handled as a tree;
            ' an empty line yields an empty string, which makes the upload throw its record type
            ' exception.
            recordValues(_RecordTypeIndex) = Mid(dataFileRecord, 1, 1) 'Record Identifier
        End If


    End Sub


#End Region

End Module
