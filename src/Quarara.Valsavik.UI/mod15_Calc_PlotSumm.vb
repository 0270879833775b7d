' Builds per-plot summary totals from tree and regeneration records and writes them to the
' PlotSummaries table. Calc_PlotSummAddTree is called once per tree. It walks the tree's
' measurement periods and uses FillTreeVariables to refill one shared TreeVariables with current
' and previous values. It then sorts the tree as live, harvested or dead by its code and hands it
' to the matching Accum routine, which adds into SummVals(period index, cell 0-4, field 1-16).
' Calc_PlotSummAddRegn adds regeneration stems into fields 10-15 of cell 0. Calc_PlotSummSave then
' derives QMD and Reineke SDI, rounds, issues one UPDATE per plot measurement and cell, and zeroes
' those entries, so all adding for a plot must happen before it is saved.
Imports System.Data.OleDb
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Core.UI
Imports Quarara.Business.Core

Public Module mod15_Calc_PlotSumm
	''' <summary>
	''' Holds one tree's values for one period and for the period before it; FillTreeVariables
	''' refills it and the Accum routines read it. QMD, BA, SDI and volume fields are already
	''' multiplied by the per-acre expansion, while DBH and the defect percents are stored as read.
	''' </summary>
	Public Class TreeVariables
		Public intmeas As Integer
		''' <summary>
		''' 0 sends live totals to timber cell 1 and allows harvest and mortality sums; 1 sends live
		''' totals to woodland cell 2, and FillTreeVariables then leaves every growth field at zero.
		''' </summary>
		Public intwoodland As Integer

		''' <summary>
		''' Kept as text because the caller matches it with InStr against comma lists; "-1" marks a
		''' blank or negative code and matches none of those lists.
		''' </summary>
		Public TreeStatusCurr As String
		Public DBHCurr As Double
		Public TreeExpCurr As Double
		Public TreeQMDCurr As Double
		Public TreeBACurr As Double
		Public TreeSDICurr As Double

		Public CUFTGrossVolCurr As Double
		Public CUFTGrossSawCurr As Double
		Public BDFTGrossVolCurr As Double
		Public GrossCUFTGrowth As Double
		Public GrossBDFTGrowth As Double

		Public CUFTNetVolCurr As Double
		Public CUFTNetSawCurr As Double
		Public BDFTNetVolCurr As Double
		Public NetCUFTGrowth As Double
		Public NetBDFTGrowth As Double

		''' <summary>
		''' Divisor for every growth value, from the plot's GMP for the current period; it is 1 when
		''' blank and 0 only when the stored value is 0.
		''' </summary>
		Public iGMP As Integer

		Public TreeStatusPrev As String
		Public TreeExpPrev As Double
		Public DBHPrev As Double
		Public TreeQMDPrev As Double
		Public TreeBAPrev As Double
		Public TreeSDIPrev As Double

		Public CUFTGrossVolPrev As Double
		Public CUFTGrossSawPrev As Double
		Public BDFTGrossVolPrev As Double
		Public CUFTNetVolPREV As Double
		Public CUFTNetSawPREV As Double
		Public BDFTNetVolPREV As Double

		''' <summary>
		''' Set to -1 when the stem count is blank or negative.
		''' </summary>
		Public iStemCountCurr As Integer
		Public iStemCountPREV As Integer

		Public BDFTDefectCurr As Double
		Public BDFTDefectPREV As Double
		Public CUFTDefectCurr As Double
		Public CUFTDefectPREV As Double


	End Class

	''' <summary>
	''' Walks one tree's measurements in key order, numbering them 0, 1, 2 as iPer, which is also
	''' the first SummVals index. The save step walks the plot's measurements the same way, so both
	''' key orders must line up.
	''' </summary>
	Public Sub Calc_PlotSummAddTree(controller As IModuleController, aPlot As IPlot, atree As ITree, whichstatus As TreeTrackingType, whichCalc As String, whichHgt As String, TreeMerchSpecs As SpeciesMerchSpecs, ByRef report As VALSAVIKTextReport, ByRef SummVals(,,) As Double, DoHarvGrowth As String)
		'	whichstatus = 0 history (current)
		'	whichstatus = 1 trclass
		'	whichstatus = 2 status
		Dim aCFIProj As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
		Dim DoGrowth As Boolean = True
		Dim StatusCurr As String
		Dim whLive As String
		Dim whHvst As String
		Dim whMort As String


		' The "0" defaults apply when whichstatus is none of the three types below.
		whLive = "0"
		whHvst = "0"
		whMort = "0"
		' Each list is matched with InStr, which returns a substring position. For example, Class
		' code "4" is found at position 7 of "1,2,3,4,9" and counts as live. The report lines log
		' this position, not the code itself.
		If whichstatus = TreeTrackingType.Status Then		'Status
			whLive = "1,2,3"
			whHvst = "5"
			whMort = "4"
		ElseIf whichstatus = TreeTrackingType.[Class] Then			'Class
			whLive = "1,2,3,4,9"
			whHvst = "5"
			whMort = "6,7,8"
		ElseIf whichstatus = TreeTrackingType.History Then			 'History
			whLive = "0,5"
			whHvst = "1"
			whMort = "2,3,4"
		End If
		' Overrides the argument, so FillTreeVariables reads fields named "CalcDBH", "CalcBA" and
		' so on.
		whichCalc = "Calc"
		Dim TreeVars As New TreeVariables
		With TreeVars
			.intwoodland = 0
		End With
		Dim iwhere As Integer

		Dim TreeNumber As Integer = 0
		Dim TreeSpecies As Integer = 0
		TreeNumber = atree.TreeNumber
		TreeSpecies = atree.SpeciesCode
		TreeVars.intwoodland = TreeMerchSpecs.Woodland_key

		'calculate tree summary values for each measurement according to status
		'add tree summary values to plot summary values for current measurement
		Dim whTreeCurr As String = "1,2,3"
		Dim whstcurr As String = Nothing
		Dim whstprev As String = Nothing
		Dim wheredo As Boolean = False
		Dim iPer As Integer = -1
		' iPer starts at -1 so the first key gets index 0.
		For Each iyear As Integer In atree.Measurements.Keys
			iPer += 1
			' Growth for this period counts only when the plot status is live in this period and
			' in the one before it; both are decided afresh for each period.
			wheredo = False
			whstprev = Nothing
			Dim wh As String
			wh = "PlotStatus"
			If aPlot.Measurements(iyear).ContainsKey(wh) Then
				If Not String.IsNullOrEmpty(aPlot.Measurements(iyear)(wh)) Then
					whstcurr = CInt(aPlot.Measurements(iyear)(wh)).ToString
					iwhere = InStr(1, whTreeCurr, whstcurr, CompareMethod.Text)
					If iwhere > 0 Then		'its a live tree add to summ array
						If iPer > 0 Then
							Dim kprev = atree.Measurements.Keys.ElementAtOrDefault(iPer - 1)
							If aPlot.Measurements(kprev).ContainsKey(wh) AndAlso Not String.IsNullOrEmpty(aPlot.Measurements(kprev)(wh)) Then
								whstprev = CInt(aPlot.Measurements(kprev)(wh)).ToString
							End If
						End If
						' When there is no earlier period, or its plot status is blank, whstprev
						' stays Nothing. InStr with Nothing returns the start position 1, so
						' growth still counts whenever the current plot status is live. A blank
						' current plot status leaves wheredo False.
						iwhere = InStr(1, whTreeCurr, whstprev, CompareMethod.Text)
						If iwhere > 0 Then
							wheredo = True
						End If
					End If
				End If
			End If
			' Must run before the tests below, since it refills TreeVars, including the status
			' code they match.
			Call FillTreeVariables(TreeVars, iyear, iPer, aPlot, atree, whichstatus, whichCalc)
			StatusCurr = TreeVars.TreeStatusCurr
			iwhere = InStr(1, whLive, TreeVars.TreeStatusCurr, CompareMethod.Text)
			' A live code with a zero DBH (blank or negative in the data) falls to the Else branch
			' and is only tested against the harvest and mortality lists.
			If (iwhere > 0) And (TreeVars.DBHCurr > 0) Then		'live trees
				report.WriteLine(iyear.ToString + "," + iwhere.ToString + " Live Add")
				' Cell 0 takes gross volume and growth, while cell 1 or 2 takes net volume.
				Call AccumLiveSummVals(SummVals, iPer, 0, TreeVars, wheredo) '   plot summ for this tree 
				If TreeVars.intwoodland = 0 Then
					Call AccumLiveSummVals(SummVals, iPer, 1, TreeVars, wheredo) ' summ for all timber land
				ElseIf TreeVars.intwoodland = 1 Then
					Call AccumLiveSummVals(SummVals, iPer, 2, TreeVars, wheredo) ' summ for all woodland
				End If
			Else		' its not live, its dead or harvested
				iwhere = InStr(1, whHvst, TreeVars.TreeStatusCurr, CompareMethod.Text)	'harvested trees
				' Harvest and mortality are summed only for timber trees; a woodland tree that is
				' not live adds nothing.
				If (iwhere > 0) And (TreeVars.intwoodland = 0) Then
					report.WriteLine(iyear.ToString + "," + iwhere.ToString + " Harv Add")
					Call AccumHarvSummVals(SummVals, iPer, 2, TreeVars, DoHarvGrowth, wheredo)		'	plot summ for this tree 
				End If
				iwhere = InStr(1, whMort, TreeVars.TreeStatusCurr, CompareMethod.Text)	'dead trees
				If (iwhere > 0) And (TreeVars.intwoodland = 0) Then		' all timber summ
					report.WriteLine(iyear.ToString + "," + iwhere.ToString + " Mort Add")
					Call AccumMortSummVals(SummVals, iPer, 2, TreeVars, wheredo)		'	plot summ for this tree 
				End If
			End If
		Next
		TreeVars = Nothing
	End Sub

	''' <summary>
	''' Adds a live tree into one cell. Fields 1-4 go to any cell; cell 0 takes gross volumes and
	''' growth, other cells take net. DoGrowth carries the caller's plot-status check, so it
	''' controls only fields 8 and 9.
	''' </summary>
	Public Sub AccumLiveSummVals(ByRef SummVals As Double(,,), intMeas As Integer, SummCell As Integer, TreeVars As TreeVariables, DoGrowth As Boolean)
		With TreeVars
			SummVals(intMeas, SummCell, 1) += .TreeExpCurr
			SummVals(intMeas, SummCell, 2) += .TreeQMDCurr
			SummVals(intMeas, SummCell, 3) += .TreeBACurr
			SummVals(intMeas, SummCell, 4) += .TreeSDICurr
			If SummCell = 0 Then
				SummVals(intMeas, SummCell, 5) += .CUFTGrossVolCurr
				SummVals(intMeas, SummCell, 6) += .CUFTGrossSawCurr
				SummVals(intMeas, SummCell, 7) += .BDFTGrossVolCurr
				If DoGrowth Then
					SummVals(intMeas, SummCell, 8) += .GrossCUFTGrowth
					SummVals(intMeas, SummCell, 9) += .GrossBDFTGrowth
				End If
			Else
				SummVals(intMeas, SummCell, 5) += .CUFTNetVolCurr
				SummVals(intMeas, SummCell, 6) += .CUFTNetSawCurr
				SummVals(intMeas, SummCell, 7) += .BDFTNetVolCurr
				If DoGrowth Then
					SummVals(intMeas, SummCell, 8) += .NetCUFTGrowth
					SummVals(intMeas, SummCell, 9) += .NetBDFTGrowth
				End If
			End If
		End With
	End Sub
	''' <summary>
	''' Harvested trees always land in cell 3. When DoHarvGrowth is "Y" in any case, the current
	''' period's values are used; otherwise the previous period's values are used. The growth fields
	''' take volume divided by iGMP, so 300 net BDFT with GMP 5 adds 60.
	''' </summary>
	Public Sub AccumHarvSummVals(ByRef SummVals As Double(,,), intMeas As Integer, SummCell As Integer, TreeVars As TreeVariables, DoHarvGrowth As String, DoGrowth As Boolean)
		With TreeVars
			If UCase(DoHarvGrowth) <> "Y" Then
				' At index 1 the trees per acre are added unconditionally. At other indices they
				' are added only when a previous DBH was read, which never holds at index 0.
				If intMeas = 1 Then			  'if is baseline measurement then add back to current total if harvest
					SummVals(intMeas, 3, 1) += .TreeExpPrev
				Else
					If .DBHPrev > 0 Then	  'if has dbh from a previous measurement then use it to add to current total
						SummVals(intMeas, 3, 1) += .TreeExpPrev
					End If
				End If
				SummVals(intMeas, 3, 2) += .TreeQMDPrev
				SummVals(intMeas, 3, 3) += .TreeBAPrev
				SummVals(intMeas, 3, 4) += (0)
				SummVals(intMeas, 3, 5) += .CUFTNetVolPREV
				SummVals(intMeas, 3, 6) += .CUFTNetSawPREV
				SummVals(intMeas, 3, 7) += .BDFTNetVolPREV
				If DoGrowth Then
					If .iGMP > 0 Then
						SummVals(intMeas, 3, 8) += .CUFTNetVolPREV / .iGMP
						SummVals(intMeas, 3, 9) += .BDFTNetVolPREV / .iGMP
					Else
						' This is an assignment, not an addition, so a GMP of 0 clears whatever
						' earlier trees added to this period's cell 3 growth.
						SummVals(intMeas, 3, 8) = 0
						SummVals(intMeas, 3, 9) = 0
					End If
				End If
			Else
				If intMeas = 1 Then			  'if is baseline measurement then add back to current total if harvest
					SummVals(intMeas, 3, 1) += .TreeExpCurr
				Else
					If .DBHPrev > 0 Then	  'if has dbh from a previous measurement then use it to add to current total
						SummVals(intMeas, 3, 1) += .TreeExpCurr
					End If
				End If
				Console.WriteLine("Harv " + .BDFTNetVolCurr.ToString + "," + .BDFTGrossVolCurr.ToString + "," + .BDFTDefectCurr.ToString)
				SummVals(intMeas, 3, 2) += .TreeQMDCurr
				SummVals(intMeas, 3, 3) += .TreeBACurr
				SummVals(intMeas, 3, 4) += (0)
				SummVals(intMeas, 3, 5) += .CUFTNetVolCurr
				SummVals(intMeas, 3, 6) += .CUFTNetSawCurr
				SummVals(intMeas, 3, 7) += .BDFTNetVolCurr
				If DoGrowth Then
					If .iGMP > 0 Then
						SummVals(intMeas, 3, 8) += .CUFTNetVolCurr / .iGMP
						SummVals(intMeas, 3, 9) += .BDFTNetVolCurr / .iGMP
					Else
						SummVals(intMeas, 3, 8) = 0
						SummVals(intMeas, 3, 9) = 0
					End If
				End If
			End If
		End With
	End Sub
	''' <summary>
	''' Dead trees land in cell 4. Trees per acre use the current expansion under the same index
	''' rule as harvest, while QMD, BA and volumes use the previous period's values.
	''' </summary>
	Public Sub AccumMortSummVals(ByRef SummVals As Double(,,), intMeas As Integer, SummCell As Integer, TreeVars As TreeVariables, DoGrowth As Boolean)
		With TreeVars
			If intMeas = 1 Then			  'if is baseline measurement then add back to current total if harvest
				SummVals(intMeas, 4, 1) += .TreeExpCurr
			Else
				If .DBHPrev > 0 Then	  'if has dbh from a previous measurement then use it to add to current total
					SummVals(intMeas, 4, 1) += .TreeExpCurr
				End If
			End If

			SummVals(intMeas, 4, 2) += .TreeQMDPrev
			SummVals(intMeas, 4, 3) += .TreeBAPrev
			SummVals(intMeas, 4, 4) += (0)

			SummVals(intMeas, 4, 5) += .CUFTNetVolPREV
			SummVals(intMeas, 4, 6) += .CUFTNetSawPREV
			SummVals(intMeas, 4, 7) += .BDFTNetVolPREV
			If DoGrowth Then
				If .iGMP > 0 Then
					' Cubic growth is added only for a positive previous volume, board-foot growth
					' for any nonzero one.
					If .CUFTNetVolPREV > 0 And .iGMP > 0 Then
						SummVals(intMeas, 4, 8) += .CUFTNetVolPREV / .iGMP
					Else
						SummVals(intMeas, 4, 8) += 0
					End If
					If .BDFTNetVolPREV <> 0 And .iGMP > 0 Then
						SummVals(intMeas, 4, 9) += .BDFTNetVolPREV / .iGMP
					Else
						SummVals(intMeas, 4, 9) += 0
					End If
				Else
					SummVals(intMeas, 4, 8) = 0
					SummVals(intMeas, 4, 9) = 0
				End If
				' From index 2 on, the dead tree's previous volume per GMP is taken out of the
				' live growth in cell 0 (gross) and cell 1 (net). For example, a prior gross CUFT
				' of 50 with GMP 5 lowers cell 0 field 8 by 10. At index 0 or 1, or with GMP 0,
				' those four plot growth totals are set to 0.
				If intMeas > 1 Then
					If .iGMP > 0 Then
						SummVals(intMeas, 0, 8) -= .CUFTGrossVolPrev / .iGMP
						SummVals(intMeas, 0, 9) -= .BDFTGrossVolPrev / .iGMP
						SummVals(intMeas, 1, 8) -= .CUFTNetVolPREV / .iGMP
						SummVals(intMeas, 1, 9) -= .BDFTNetVolPREV / .iGMP
					Else
						SummVals(intMeas, 0, 8) = 0
						SummVals(intMeas, 0, 9) = 0
						SummVals(intMeas, 1, 8) = 0
						SummVals(intMeas, 1, 9) = 0
					End If
				Else
					SummVals(intMeas, 0, 8) = 0
					SummVals(intMeas, 0, 9) = 0
					SummVals(intMeas, 1, 8) = 0
					SummVals(intMeas, 1, 9) = 0
				End If
			End If
		End With
	End Sub

	''' <summary>
	''' Loads the current period from key imeas and the previous one from the key at position
	''' intmeas-1 of the tree's measurements. WhichStatus picks which code field is read. A blank or
	''' negative numeric value is read as 0, except expansion and GMP, which default to 1 when
	''' blank.
	''' </summary>
	Public Sub FillTreeVariables(TreeVars As TreeVariables, imeas As Integer, intmeas As Integer, aplot As IPlot, atree As ITree, WhichStatus As Double, WhichCalc As String)
		'   WhichStatus
		'	whichstatus = 0 HISTORY
		'	whichstatus = 1 CLASS
		'	whichstatus = 2 STATUS
		'	WhichCalc
		'	whichcalc = "adjcalc" adjusted
		'	whichcalc = "calc" not adjusted 

		With TreeVars
			' Every field is reset because the caller reuses one TreeVars across periods; without
			' the reset, a value skipped below would keep the prior period's number.
			.TreeStatusCurr = ""
			.TreeStatusPrev = ""

			.TreeExpCurr = 0
			.TreeExpPrev = 0
			.DBHCurr = 0
			.DBHPrev = 0

			.TreeQMDCurr = 0
			.TreeQMDPrev = 0
			.TreeBACurr = 0
			.TreeBAPrev = 0

			.BDFTDefectCurr = 0
			.BDFTDefectPREV = 0

			.BDFTGrossVolCurr = 0
			.BDFTGrossVolPrev = 0
			.BDFTNetVolCurr = 0
			.BDFTNetVolPREV = 0

			.CUFTDefectCurr = 0
			.CUFTDefectPREV = 0

			.CUFTGrossVolCurr = 0
			.CUFTGrossVolPrev = 0
			.CUFTNetVolCurr = 0
			.CUFTNetVolPREV = 0
			.CUFTGrossSawCurr = 0
			.CUFTGrossSawPrev = 0
			.CUFTNetSawCurr = 0
			.CUFTNetSawPREV = 0

			.iGMP = 0
			.iStemCountCurr = 0
			.iStemCountPREV = 0

			.GrossBDFTGrowth = 0
			.GrossCUFTGrowth = 0

			.NetBDFTGrowth = 0
			.NetCUFTGrowth = 0

			'measurement to use for current tree value is imeas
			If String.IsNullOrEmpty(atree.CalculatedPeriods(imeas).Item("PerAcreExpansion").ToString) Then
				.TreeExpCurr = 1
			Else
				.TreeExpCurr = Math.Abs(CInt(atree.CalculatedPeriods(imeas).Item("PerAcreExpansion")))
			End If
			If String.IsNullOrEmpty(aplot.Measurements(imeas).Item("GMP").ToString) Then
				.iGMP = 1
			Else
				.iGMP = Math.Abs(CInt(aplot.Measurements(imeas).Item("GMP")))
			End If

			' Stem count and status codes must parse as integers when present, or CInt throws.
			If String.IsNullOrEmpty(atree.Measurements(imeas).Item("StemCount")) OrElse CInt(atree.Measurements((imeas)).Item("StemCount")) < 0 Then
				.iStemCountCurr = -1
			Else
				.iStemCountCurr = CInt(atree.Measurements(imeas).Item("StemCount"))
			End If

			If WhichStatus = 2 Then		   'status
				If String.IsNullOrEmpty(atree.Measurements(imeas).Item("TreeStatus")) OrElse CInt(atree.Measurements((imeas)).Item("TreeStatus")) < 0 Then
					.TreeStatusCurr = "-1"
				Else
					.TreeStatusCurr = atree.Measurements(imeas).Item("TreeStatus")
				End If
			ElseIf WhichStatus = 1 Then	   'class
				If String.IsNullOrEmpty(atree.Measurements(imeas).Item("TreeClass")) OrElse CInt(atree.Measurements((imeas)).Item("TreeClass")) < 0 Then
					.TreeStatusCurr = "-1"
				Else
					.TreeStatusCurr = atree.Measurements(imeas).Item("TreeClass")
				End If
			ElseIf WhichStatus = 0 Then		   'history
				If String.IsNullOrEmpty(atree.Measurements(imeas).Item("TreeHistory")) OrElse CInt(atree.Measurements((imeas)).Item("TreeHistory")) < 0 Then
					.TreeStatusCurr = "-1"
				Else
					.TreeStatusCurr = atree.Measurements(imeas).Item("TreeHistory")
				End If
			End If
			' QMD here is DBH squared times expansion, and the save step turns the sum back into a
			' diameter. For example, DBH 12 with expansion 5 gives 720.
			If String.IsNullOrEmpty(atree.CalculatedPeriods(imeas).Item(WhichCalc & "DBH")) OrElse CSng(atree.CalculatedPeriods(imeas).Item(WhichCalc & "DBH")) < 0! Then
				.DBHCurr = 0
				.TreeQMDCurr = 0
			Else
				.DBHCurr = CDbl(atree.CalculatedPeriods(imeas).Item(WhichCalc & "DBH"))
				.TreeQMDCurr = (CDbl(atree.CalculatedPeriods(imeas).Item(WhichCalc & "DBH")) ^ 2) * .TreeExpCurr
			End If

			If String.IsNullOrEmpty(atree.CalculatedPeriods(imeas).Item(WhichCalc & "BA")) OrElse CSng(atree.CalculatedPeriods(imeas).Item(WhichCalc & "BA")) < 0! Then
				.TreeBACurr = 0
			Else
				.TreeBACurr = CDbl(atree.CalculatedPeriods(imeas).Item(WhichCalc & "BA")) * .TreeExpCurr
			End If
			If String.IsNullOrEmpty(atree.CalculatedPeriods(imeas).Item(WhichCalc & "TreeSDI")) OrElse CSng(atree.CalculatedPeriods(imeas).Item(WhichCalc & "TreeSDI")) < 0! Then
				.TreeSDICurr = 0
			Else
				' SDI is rounded through Single before being stored as Double.
				.TreeSDICurr = CSng(CSng(atree.CalculatedPeriods(imeas).Item(WhichCalc & "TreeSDI")) * .TreeExpCurr)
			End If

			If String.IsNullOrEmpty(atree.CalculatedPeriods(imeas).Item(WhichCalc & "BDFTGrossVol")) OrElse CSng(atree.CalculatedPeriods(imeas).Item(WhichCalc & "BDFTGrossVol")) < 0! Then
				.BDFTGrossVolCurr = 0
			Else
				.BDFTGrossVolCurr = CDbl(atree.CalculatedPeriods(imeas).Item(WhichCalc & "BDFTGrossVol")) * .TreeExpCurr
			End If
			If String.IsNullOrEmpty(atree.CalculatedPeriods(imeas).Item(WhichCalc & "CUFTGrossVol")) OrElse CSng(atree.CalculatedPeriods(imeas).Item(WhichCalc & "CUFTGrossVol")) < 0! Then
				.CUFTGrossVolCurr = 0
			Else
				.CUFTGrossVolCurr = CDbl(atree.CalculatedPeriods(imeas).Item(WhichCalc & "CUFTGrossVol")) * .TreeExpCurr
			End If
			If String.IsNullOrEmpty(atree.CalculatedPeriods(imeas).Item(WhichCalc & "BDFTDefect")) OrElse CSng(atree.CalculatedPeriods(imeas).Item(WhichCalc & "BDFTDefect")) < 0! Then
				.BDFTDefectCurr = 0
			Else
				.BDFTDefectCurr = CDbl(atree.CalculatedPeriods(imeas).Item(WhichCalc & "BDFTDefect"))
			End If
			If String.IsNullOrEmpty(atree.CalculatedPeriods(imeas).Item(WhichCalc & "CUFTDefect")) OrElse CSng(atree.CalculatedPeriods(imeas).Item(WhichCalc & "CUFTDefect")) < 0! Then
				.CUFTDefectCurr = 0
			Else
				.CUFTDefectCurr = CDbl(atree.CalculatedPeriods(imeas).Item(WhichCalc & "CUFTDefect"))
			End If
			' Net is gross less its defect percent; for example, gross 200 with 15 percent defect
			' gives 170.
			.CUFTNetVolCurr = .CUFTGrossVolCurr * ((100.0 - (.CUFTDefectCurr)) * (0.01))
			.CUFTNetSawCurr = .CUFTGrossSawCurr * ((100.0 - (.CUFTDefectCurr)) * (0.01))
			.BDFTNetVolCurr = .BDFTGrossVolCurr * ((100.0 - (.BDFTDefectCurr)) * (0.01))

			' Previous-period values and growth exist only from the second measurement on.
			If intmeas > 0 Then
				'measurement to use for previous tree value is stored in k1
				Dim k1 = atree.Measurements.Keys.ElementAtOrDefault(intmeas - 1)
				If String.IsNullOrEmpty(atree.CalculatedPeriods(k1).Item("PerAcreExpansion")) Then
					.TreeExpPrev = 1
				Else
					.TreeExpPrev = Math.Abs(CInt(atree.CalculatedPeriods(k1).Item("PerAcreExpansion")))
				End If
				If String.IsNullOrEmpty(atree.Measurements(k1).Item("StemCount")) OrElse CInt(atree.Measurements((k1)).Item("StemCount")) < 0 Then
					.iStemCountPREV = 0
				Else
					.iStemCountPREV = CInt(atree.Measurements(k1).Item("StemCount"))
				End If
				If WhichStatus = 2 Then
					If String.IsNullOrEmpty(atree.Measurements(k1).Item("TreeStatus")) OrElse CInt(atree.Measurements(k1).Item("TreeStatus")) < 0 Then
						.TreeStatusPrev = "-1"
					Else
						.TreeStatusPrev = atree.Measurements(k1).Item("TreeStatus")
					End If
				ElseIf WhichStatus = 1 Then
					If String.IsNullOrEmpty(atree.Measurements(k1).Item("TreeClass")) OrElse CInt(atree.Measurements(k1).Item("TreeClass")) < 0 Then
						.TreeStatusPrev = "-1"
					Else
						.TreeStatusPrev = atree.Measurements(k1).Item("TreeClass")
					End If
				ElseIf WhichStatus = 0 Then
					If String.IsNullOrEmpty(atree.Measurements(k1).Item("TreeHistory")) OrElse CInt(atree.Measurements(k1).Item("TreeHistory")) < 0 Then
						.TreeStatusPrev = "-1"
					Else
						.TreeStatusPrev = atree.Measurements(k1).Item("TreeHistory")
					End If

				End If
				' With a blank or negative previous DBH, TreeQMDPrev keeps its reset value of 0.
				If String.IsNullOrEmpty(atree.CalculatedPeriods(k1).Item(WhichCalc & "DBH")) OrElse CSng(atree.CalculatedPeriods(k1).Item(WhichCalc & "DBH")) < 0! Then
					.DBHPrev = 0
				Else
					.DBHPrev = CDbl(atree.CalculatedPeriods(k1).Item(WhichCalc & "DBH"))
					.TreeQMDPrev = (CDbl(atree.CalculatedPeriods(k1).Item(WhichCalc & "DBH")) ^ 2) * .TreeExpPrev
				End If
				If String.IsNullOrEmpty(atree.CalculatedPeriods(k1).Item(WhichCalc & "BA")) OrElse CSng(atree.CalculatedPeriods(k1).Item(WhichCalc & "BA")) < 0! Then
					.TreeBAPrev = 0
				Else
					.TreeBAPrev = CDbl(atree.CalculatedPeriods(k1).Item(WhichCalc & "BA")) * .TreeExpPrev
				End If
				If String.IsNullOrEmpty(atree.CalculatedPeriods(k1).Item(WhichCalc & "BDFTGrossVol")) OrElse CSng(atree.CalculatedPeriods(k1).Item(WhichCalc & "BDFTGrossVol")) < 0! Then
					.BDFTGrossVolPrev = 0
				Else
					.BDFTGrossVolPrev = CDbl(atree.CalculatedPeriods(k1).Item(WhichCalc & "BDFTGrossVol")) * .TreeExpPrev
				End If
				If String.IsNullOrEmpty(atree.CalculatedPeriods(k1).Item(WhichCalc & "CUFTGrossVol")) OrElse CSng(atree.CalculatedPeriods(k1).Item(WhichCalc & "CUFTGrossVol")) < 0! Then
					.CUFTGrossVolPrev = 0
				Else
					.CUFTGrossVolPrev = CDbl(atree.CalculatedPeriods(k1).Item(WhichCalc & "CUFTGrossVol")) * .TreeExpPrev
				End If
				If String.IsNullOrEmpty(atree.CalculatedPeriods(k1).Item(WhichCalc & "BDFTDefect")) OrElse CSng(atree.CalculatedPeriods(k1).Item(WhichCalc & "BDFTDefect")) < 0! Then
					.BDFTDefectPREV = 0
				Else
					.BDFTDefectPREV = CDbl(atree.CalculatedPeriods(k1).Item(WhichCalc & "BDFTDefect"))
				End If
				If String.IsNullOrEmpty(atree.CalculatedPeriods(k1).Item(WhichCalc & "CUFTDefect")) OrElse CSng(atree.CalculatedPeriods(k1).Item(WhichCalc & "CUFTDefect")) < 0! Then
					.CUFTDefectPREV = 0
				Else
					.CUFTDefectPREV = CDbl(atree.CalculatedPeriods(k1).Item(WhichCalc & "CUFTDefect"))
				End If
				.CUFTNetVolPREV = .CUFTGrossVolPrev * ((100.0 - (.CUFTDefectPREV)) * (0.01))
				.CUFTNetSawPREV = .CUFTGrossSawPrev * ((100.0 - (.CUFTDefectPREV)) * (0.01))
				.BDFTNetVolPREV = .BDFTGrossVolPrev * ((100.0 - (.BDFTDefectPREV)) * (0.01))

				' Growth is the change in volume per GMP. For example, CUFT going from 100 to 120
				' with GMP 5 gives 4, and the net values use the same formula.
				If .intwoodland = 0 Then			 'no growth on woodland forested or non-forested
					If .iGMP > 0 Then
						.GrossCUFTGrowth = (.CUFTGrossVolCurr - .CUFTGrossVolPrev) / .iGMP
						.GrossBDFTGrowth = (.BDFTGrossVolCurr - .BDFTGrossVolPrev) / .iGMP

						.NetCUFTGrowth = (.CUFTNetVolCurr - .CUFTNetVolPREV) / .iGMP
						.NetBDFTGrowth = (.BDFTNetVolCurr - .BDFTNetVolPREV) / .iGMP
					Else
						.GrossCUFTGrowth = 0
						.GrossBDFTGrowth = 0
						.NetCUFTGrowth = 0
						.NetBDFTGrowth = 0
					End If
				Else
					.GrossCUFTGrowth = 0
					.GrossBDFTGrowth = 0
					.NetCUFTGrowth = 0
					.NetBDFTGrowth = 0
				End If
			Else
				' For the first period, every previous value and growth is zero, and the status is
				' "-1".
				.TreeStatusPrev = "-1"
				.TreeQMDPrev = 0
				.TreeBAPrev = 0
				.CUFTDefectPREV = 0
				.BDFTDefectPREV = 0
				.CUFTGrossVolPrev = 0
				.BDFTGrossVolPrev = 0
				.CUFTNetVolPREV = 0
				.CUFTNetSawPREV = 0
				.BDFTNetVolPREV = 0

				.GrossCUFTGrowth = 0
				.GrossBDFTGrowth = 0
				.NetCUFTGrowth = 0
				.NetBDFTGrowth = 0
			End If
		End With
	End Sub

	''' <summary>
	''' add value to summary regen table
	''' </summary>
	''' <param name="controller"></param>
	''' <param name="aPlot"></param>
	''' <param name="currentRegenItem"></param>
	''' <param name="whichstatus"></param>
	''' <param name="whichCalc"></param>
	''' <param name="whichHgt"></param>
	''' <param name="TreeMerchSpecs"></param>
	''' <param name="report"></param>
	''' <param name="SummVals"></param>
	''' <remarks></remarks>
	Public Sub Calc_PlotSummAddRegn(controller As IModuleController, aPlot As IPlot, currentRegenItem As IRegen, whichstatus As TreeTrackingType, whichCalc As String, whichHgt As String, TreeMerchSpecs As SpeciesMerchSpecs, ByRef report As VALSAVIKTextReport, ByRef SummVals(,,) As Double)
		'		whichstatus = 2		currently this is the only way to use this function
		Dim aCFIProj As IValsavikBusinessFacade = CType(controller, VALSAVIKController).BusinessFacade
		Dim intwoodland As Integer
		Dim TreeSpecies As Integer
		Dim dofiadj As Integer
		Dim wh As String
		' The regen row's period is found by its year, and Number minus 1 is the SummVals index,
		' so period 1 fills row 0. Trees use measurement position instead, so the two agree only
		' when period numbers follow that order.
		Dim aperiod As IPeriod = aCFIProj.GetPeriodsForProject(CType(controller, VALSAVIKController).ProjectID).GetPeriodForYear(currentRegenItem.PeriodYear)

		' get summ cell by species - seedling sapling rocky pole small medium large
		wh = "SpeciesCode"
		If currentRegenItem.LogElements.ContainsKey(wh) Then
			If Not String.IsNullOrEmpty(currentRegenItem.LogElements(wh)) Then
				TreeSpecies = CShort(currentRegenItem.LogElements(wh))
			End If
		End If
		' 1 sends stems to woodland fields 13-15; any other value sends them to timber fields
		' 10-12.
		intwoodland = TreeMerchSpecs.Woodland_key			'use forest or woodland summs

		Dim iperacreexpregn As Single

		wh = "PerAcreExpansion"
		If currentRegenItem.CalcElements.ContainsKey(wh) Then
			If Not String.IsNullOrEmpty(currentRegenItem.CalcElements(wh)) Then
				' Expansion stays 0 when the field is missing or blank, and then nothing is added
				' below.
				iperacreexpregn = Math.Abs(CShort(currentRegenItem.CalcElements(wh)))
			End If
		End If
		Dim iStemCount As Short
		wh = "StemCount"
		If currentRegenItem.LogElements.ContainsKey(wh) Then
			If Not String.IsNullOrEmpty(currentRegenItem.LogElements(wh)) Then
				iStemCount = CShort(currentRegenItem.LogElements(wh))
			End If
		End If
		Dim iDBH As Single
		wh = "IDBH"
		If currentRegenItem.LogElements.ContainsKey(wh) Then
			If Not String.IsNullOrEmpty(currentRegenItem.LogElements(wh)) Then
				iDBH = CSng(currentRegenItem.LogElements(wh))
			End If
		End If
		If aperiod.Number < 1 Or aperiod.Number > 10 Then	   '  measurement is out of bounds of what summ Vals knows about
		End If
		If iperacreexpregn * iStemCount > 10000 Then
		End If

		' summarize number of regeneration stems per acre times number of stems
		If aperiod.Number > 0 Then
			If intwoodland = 1 Then
				If iDBH = 0 Then
					SummVals(aperiod.Number - 1, 0, 13) += iperacreexpregn * iStemCount
				ElseIf iDBH > 0 And iDBH < 30 Then
					SummVals(aperiod.Number - 1, 0, 14) += iperacreexpregn * iStemCount
				ElseIf iDBH > 30 And iDBH < 49 Then
					SummVals(aperiod.Number - 1, 0, 15) += iperacreexpregn * iStemCount
				End If
			Else
				If iDBH = 0 Then
					SummVals(aperiod.Number - 1, 0, 10) += iperacreexpregn * iStemCount
				ElseIf iDBH > 0 And iDBH < 30 Then
					SummVals(aperiod.Number - 1, 0, 11) += iperacreexpregn * iStemCount
				ElseIf iDBH > 30 And iDBH < 49 Then
					SummVals(aperiod.Number - 1, 0, 12) += iperacreexpregn * iStemCount
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Turns the accumulated sums for one plot into stored values. Reineke SDI is computed first,
	''' from raw sums, and then each period and cell is converted, rounded and written as one
	''' UPDATE.
	''' </summary>
	Public Sub Calc_PlotSummSave(ByVal cn As OleDbConnection, controller As IModuleController, aPlot As IPlot, ByRef report As VALSAVIKTextReport, SummVals(,,) As Double)

		Dim Rec As String
		Dim RecEnd As String
		Dim RecSum As String
		Dim jj As Integer

		Dim sumvar(16) As String
		sumvar(1) = "PlotSummaries.TreesPerAcre = "
		sumvar(2) = "PlotSummaries.QMD = "
		sumvar(3) = "PlotSummaries.BasalAreaAcre = "
		sumvar(4) = "PlotSummaries.SummationSDI = "
		sumvar(5) = "PlotSummaries.CUFTVolume = "
		sumvar(6) = "PlotSummaries.CUFTSawtimber = "
		sumvar(7) = "PlotSummaries.BDFTVolume = "

		sumvar(8) = "PlotSummaries.CUFTGrowth = "
		sumvar(9) = "PlotSummaries.BDFTGrowth = "
		sumvar(10) = "PlotSummaries.TimbSeedAcre = "
		sumvar(11) = "PlotSummaries.TimbSap2Acre = "
		sumvar(12) = "PlotSummaries.TimbSap4Acre = "
		sumvar(13) = "PlotSummaries.WoodSeedAcre = "
		sumvar(14) = "PlotSummaries.WoodSap2Acre = "
		sumvar(15) = "PlotSummaries.WoodSap4Acre = "

		sumvar(16) = "PlotSummaries.ReinekeSDI = "

		Dim ii As Integer
		Dim iMeas As Integer
		Dim irow As Integer

		' Holds Reineke SDI by period index and cell, so both indices must stay within 10.
		Dim reineke(10, 10) As Single

		Dim tmpDiam As Double
		irow = 0

		ii = -1
		iMeas = 0
		' Runs before the update loop because that loop overwrites field 2 with the final QMD, and
		' this step needs the raw sum of squared diameters.
		Do While iMeas <= aPlot.Measurements.Count - 1
			ii += 1
			For irow = 0 To 4	   '	number of VolumeKey in PlotSummaries table
				If SummVals(ii, irow, 1) > 0 Then
					' For example, 20 trees per acre with a squared-diameter sum of 5000 gives QMD
					' sqrt(250), about 15.81, and SDI 20 times 1.581 to the power 1.605, about
					' 41.7.
					tmpDiam = Math.Sqrt(SummVals(ii, irow, 2) / SummVals(ii, irow, 1))
					reineke(ii, irow) = CSng(SummVals(ii, irow, 1) * (tmpDiam / 10) ^ 1.605)
					If ii = 6 And irow = 0 Then
					End If
				Else
					reineke(iMeas, irow) = 0
				End If
			Next
			iMeas += 1
		Loop


		ii = -1
		Using del As OleDbCommand = cn.CreateCommand
			For Each ayr As Integer In aPlot.Measurements.Keys
				Dim aPmk As String = aPlot.GetMeasurementForPeriod(ayr, "PlotMeasKey")
				ii += 1
				For irow = 0 To 4	   '	number of VolumeKey in PlotSummaries table
					RecSum = "UPDATE PlotSummaries SET "
					' Each period and cell maps to one existing row, keyed by the plot measurement
					' and a VolumeKey equal to the cell index 0-4.
					RecEnd = "WHERE  PlotSummaries.PlotMeasKey= '" & aPmk.ToString & "' AND PlotSummaries.VolumeKey= " & irow.ToString & ";"
					Rec = ""
					For jj = 1 To 16	   '  number of fields the summation array SummVals is storing for each plot 0 position is skipped
						Select Case jj
							' Field 2 becomes the QMD in place: for example, 5000 divided by 20
							' trees per acre gives sqrt(250), about 15.81. It is zero when either
							' sum is not positive.
							Case 2		'Average DBH or QMD - if trees per acre is greater than zero then calculate avg dbh or qmvd otherwise set to zero
								If SummVals(ii, irow, jj) > 0 And SummVals(ii, irow, 1) > 0 Then
									SummVals(ii, irow, jj) = Math.Sqrt(SummVals(ii, irow, jj) / SummVals(ii, irow, 1))
								Else
									SummVals(ii, irow, jj) = 0
								End If
							Case 3		'round to nearest thousandth for values on translated crystal reports outputs
								SummVals(ii, irow, jj) = System.Math.Round(SummVals(ii, irow, jj), 3)
							Case 7		'round to nearest tenth for values on translated crystal reports outputs
								SummVals(ii, irow, jj) = System.Math.Round(SummVals(ii, irow, jj), 1)
							Case Else		'round to nearest hundredth to be clean
								SummVals(ii, irow, jj) = System.Math.Round(SummVals(ii, irow, jj), 2)
						End Select
						If Not jj = 16 Then
							' The invariant culture keeps a point as the decimal mark so the SQL
							' text parses the same under any regional setting.
							RecSum = RecSum + sumvar(jj) + SummVals(ii, irow, jj).ToString(System.Globalization.CultureInfo.InvariantCulture) + ","
						Else
							' Field 16 is the last one, taken from the Reineke table rather than
							' SummVals, and ends with a space instead of a comma before the WHERE
							' clause.
							RecSum = RecSum + sumvar(jj) + reineke(ii, irow).ToString(System.Globalization.CultureInfo.InvariantCulture) + " "
						End If

					Next
					Dim progressID As System.Guid
					progressID = CType(controller, VALSAVIKController).CFIProject.Periods.GetPeriodForYear(ayr).PeriodID
					Dim sqlCmd As String
					sqlCmd = RecSum + Rec + RecEnd
					report.WriteLine(sqlCmd)
					Console.WriteLine(sqlCmd)
					' A failed update shows a message and the loop goes on to the next cell, so
					' one bad row does not stop the rest.
					Try
						With del
							.CommandText = sqlCmd
							.ExecuteNonQuery()
						End With
					Catch ex As Exception
						MsgBox("Error on creating summary for Plot: " + aPlot.PlotNumber.ToString + " Volume Key: " + irow.ToString + " Message: " + ex.Message)
					End Try

					'  clear summVals for next plot
					For jj = 1 To 16	   '  number of fields the summation array SummVals is storing for each plot 0 position is skipped
						' Zeroing happens after each row is written, so the same array can collect
						' the next plot's sums.
						SummVals(ii, irow, jj) = 0
					Next
				Next

			Next
		End Using
	End Sub

End Module
