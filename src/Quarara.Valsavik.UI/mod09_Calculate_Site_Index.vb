Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Data.OleDb
Imports Quarara.Core.UI
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik

''' <summary>
''' Site index equations keyed by the SiteIndexEquation name stored per species. Each routine
''' takes breast height age in years and total height in feet and returns a whole-number site
''' index through CalcSI.
''' </summary>
Public Module mod09_Calculate_Site_Index

	Dim site2 As Object
	Dim site1 As Object
	Dim isi As Object
	Dim ispc As Integer
	Dim iRes As Short
	Dim tht As Double
	Dim age As Single

	''' <summary>
	''' Calculates, stores and reports site index for every measurement of one plot. controller
	''' must be a VALSAVIKController, since DirectCast throws InvalidCastException on any other
	''' type.
	''' </summary>
	Public Sub SI_Main(controller As IModuleController, ByRef aplot As IPlot, ByRef _report As VALSAVIKTextReport)

		Dim t As String
		Dim am As String = ""
		Dim cnt As Integer
		Dim key As Integer
		Dim t1 As Short
		Dim HabitatType As Integer

		Dim sql As String


		Dim modelName As String = Nothing

		Dim modeldf As DataTable
		Dim row As DataRow
		Dim tack As Boolean

		Dim bf As IValsavikBusinessFacade = DirectCast(controller, VALSAVIKController).BusinessFacade
		Dim currentmeasnum As Integer = bf.CurrentMeasurementPeriod.Number

		am = "Plot     MEAS Spc  HT   AGE  SI   EQN"
		_report.WriteLine(am)

		' The key is also passed to SI_Meyer, which reads this measurement's PlotMeasKey with
		' it.
		For Each key In aplot.Measurements.Keys

			Dim SISpecies As Integer
			Dim SIAge As Integer
			Dim SIHeight As Integer
			Dim PlotHT As Integer
			Dim PlotMeasKey As String

			' A missing key or an empty value becomes -1, so the positive check below skips
			' the measurement.
			t = "SISpecies"
			If aplot.Measurements(key).ContainsKey(t) Then
				If Not String.IsNullOrEmpty(aplot.Measurements(key).Item(t)) Then
					SISpecies = aplot.Measurements(key).Item(t)
				Else
					SISpecies = -1
				End If
			Else
				SISpecies = -1
			End If

			t = "SIAge"
			If aplot.Measurements(key).ContainsKey(t) Then
				If Not String.IsNullOrEmpty(aplot.Measurements(key).Item(t)) Then
					SIAge = aplot.Measurements(key).Item(t)
				Else
					SIAge = -1
				End If
			Else
				SIAge = -1
			End If

			t = "SITotalHeight"
			If aplot.Measurements(key).ContainsKey(t) Then
				If Not String.IsNullOrEmpty(aplot.Measurements(key).Item(t)) Then
					SIHeight = aplot.Measurements(key).Item(t)
				Else
					SIHeight = -1
				End If
			Else
				SIHeight = -1
			End If

			t = "HabitatType"
			If aplot.Measurements(key).ContainsKey(t) Then
				If Not String.IsNullOrEmpty(aplot.Measurements(key).Item(t)) Then
					HabitatType = aplot.Measurements(key).Item(t)
				End If
			End If

			PlotMeasKey = aplot.Measurements(key).Item("PlotMeasKey")

			' Each equation divides by age or takes its log, and several subtract 4.5 from
			' height, so only measurements with all three values positive are calculated. The
			' rest are skipped with no report line.
			If SISpecies > 0 And SIAge > 0 And SIHeight > 0 Then

				' Each row read overwrites modelName, so if several rows share the species the
				' last one read wins. A null SiteIndexEquation reads as an empty string
				' through ToString and becomes "XX", which no Case matches, so it is reported
				' as unknown.
				modelName = Nothing
				Using conn = New OleDbConnection(DirectCast(controller, VALSAVIKController).DBConnectionString)
					conn.Open()

					Using cmd = conn.CreateCommand()
						cmd.CommandType = CommandType.Text

						cmd.CommandText = "SELECT SpeciesMerchantabilityStandards.SiteIndexEquation " & "  FROM   SpeciesMerchantabilityStandards" & " WHERE  SpeciesMerchantabilityStandards.SpeciesCode =" & SISpecies

						tack = False
						Using rdr As OleDbDataReader = cmd.ExecuteReader()
							If rdr.HasRows Then
								While rdr.Read()
									If Not String.IsNullOrEmpty(rdr("SiteIndexEquation").ToString()) Then
										' The Case labels are upper case, so the stored name
										' is upper-cased before matching.
										modelName = UCase(rdr("SiteIndexEquation"))
									Else
										modelName = "XX"
									End If
								End While
							End If
						End Using
					End Using
				End Using

				' Reset for each measurement so that a result is never carried into the next
				' measurement's update or report line.
				Dim CalcSI As Integer = 0

				Select Case modelName

					Case "SI_NC128"
						SI_NC128(controller, SISpecies, SIAge, SIHeight, CalcSI, _report)

					Case "SI_MEYER"
						SI_Meyer(controller, SISpecies, SIAge, SIHeight, CalcSI, aplot, key)

					Case "SI_MINOR"
						SI_Minor(SISpecies, SIAge, SIHeight, CalcSI)

					' Names with no calculation leave CalcSI at 0: nothing is written to the
					' database, and the report line shows 0.
					Case "SI_MILNER"
						' I see that this exists in SI.FRM but there is no code or reference to it
						' NO SI ASSICATIONS CODE
					Case "LPSITE_100", "LPSITE_50"
						' I see that these exist in SI.FRM but there is no code or reference to it
						' Late Porter leaf site index, 50 year site codes
					Case "SI_EDMIN"
						SI_EDMIN(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_ALEX"
						SI_ALEX(controller, SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_JONES"
						SI_JONES(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_BRICKELL"
						SI_Brickell(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_KING"
						' I see that these exist in SI.FRM but there is no code or reference to it
						' King Equations
					Case "SI_NF1"
						SI_NF1(SISpecies, SIAge, SIHeight, CalcSI)

					Case "WOODLAND"
						' I see that these exist in SI.FRM but there is no code or reference to it
						' SITE INDEX: Red-Blooded Line Carpet Juniper Equation WOODY.FOR
					Case "SI_BARRETT_PNW232"
						SI_Barrett(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_ASP1"
						SI_ASP1(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_DF1"
						SI_DF1(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_DF2"
						' code is missing but exists in SI.FRM

					Case "SI_DF3"
						SI_DF3(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_DF4"
						SI_DF4(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_DF6"
						SI_DF6(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_DF7"
						SI_DF7(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_DF8"
						' code is missing but exists in SI.FRM

					Case "SI_ES1"
						SI_ES1(SISpecies, SIAge, SIHeight, HabitatType, CalcSI)

					Case "SI_ES2"
						SI_ES2(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_GF1"
						SI_GF1(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_LP1"
						SI_LP1(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_LP3"
						' I see that these exist in SI.FRM but there is no code or reference to it
						' update 0222 late porter leaf site index, species code 111
					Case "SI_LP4"
						' I see that these exist in SI.FRM but there is no code or reference to it
					Case "SI_PP1"
						SI_PP1(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_PP2"
						SI_PP2(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_PP3"
						SI_PP3(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_RA1"
						SI_RA1(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_SS1"
						SI_SS1(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_WH1"
						SI_WH1(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_WH2"
						SI_WH2(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_WL1"
						SI_WL1(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_WL2"
						SI_WL2(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_WL3"
						' I see that these exist in SI.FRM but there is no code or reference to it
						' Added  12/9/99 WL3 - Western Larch (Godman-Lexen)
					Case "SI_WP1"
						SI_WWP1(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_WP2"
						' I see that these exist in SI.FRM but there is no code or reference to it
					Case "SI_WRC1"
						SI_WRC1(SISpecies, SIAge, SIHeight, CalcSI)

					Case "SI_DF"
						SI_DF(SISpecies, SIAge, SIHeight, HabitatType, CalcSI)

					Case Else
						' An unknown equation name leaves CalcSI at 0. The line carries the
						' name, species and PlotMeasKey for tracing.
						_report.WriteLine("Unknown SI Equation: " & modelName & "," & SISpecies.ToString & "," & PlotMeasKey)
				End Select


				' insert site index
				If CalcSI > 0 Then

					' Only positive results are stored. A 0 from an unsupported equation and a
					' negative extrapolated value both leave CalcSiteIndex as it was. OLE DB
					' binds ? by position, so the parameter name below is not used for
					' matching.
					Dim s_UPD As String = "UPDATE PlotMeasurements SET PlotMeasurements.CalcSiteIndex = " & CalcSI.ToString & " WHERE PlotMeasurements.PlotMeasKey=?;"

					Using conn = New OleDbConnection(DirectCast(controller, VALSAVIKController).DBConnectionString)
						conn.Open()
						Using cmd = conn.CreateCommand()
							With cmd
								.CommandText = s_UPD
								' A Nothing key is sent as an empty string so the parameter
								' always carries a value.
								.Parameters.AddWithValue("@PlotMeasKey", If(PlotMeasKey, String.Empty))
								.ExecuteNonQuery()
							End With
						End Using
					End Using

				End If

				am = "SITE INDEX: "
				' {0,4:n0} right-aligns each number in 4 characters with no decimals and group
				' separators: 202 gives " 202", while 1500 gives "1,500" and widens the line.
				am = am & Space(3) & String.Format("{0,4:n0}", SISpecies)
				am = am & Space(3) & String.Format("{0,4:n0}", SIHeight)
				am = am & Space(3) & String.Format("{0,4:n0}", SIAge)
				am = am & Space(3) & String.Format("{0,4:n0}", CalcSI)
				am = am & Space(3) & modelName

				_report.WriteLine(am)

			Else

				' nothing

			End If

		Next key

	End Sub

	''' <summary>
	''' Reads the [SiteIndex-Alexander] table for the tree's 10-year age class and interpolates
	''' site index linearly by height between the two rows that bracket the measured height.
	''' </summary>
	Private Sub SI_ALEX(controller As IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index for trees based on Alexander's          *
		'           published site index curves.                                *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'----------------------------------------------------------------------------------**
		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim iage As Integer
		Dim irow As Integer
		Dim iHT1 As Integer
		Dim irow2 As Integer
		Dim ts1 As Single ' Site Index 1 on left above tht
		Dim ths1 As Single ' Height associated w/ ts1
		Dim ts2 As Single ' Site Index 2 on right
		Dim ths2 As Single '  Height associated w/ ts2
		Dim slope As Single
		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age in 10-year increments
		' iht    Total tree height in feet
		' irow   Row number in Alex file
		' ts1    Site Index 1 on left above tht
		' ths1   Height associated w/ ts1
		' ts2    Site Index 2 on right
		' ths2   Height associated w/ ts2
		' slope  proportionment factor
		'------------------------------------------------------------------------*
		' Initialize
		ts2 = 0.0#
		' Determine age class
		If SIAge > 0 Then
			' CInt rounds half to even, so age 45 gives class 4, 55 gives 6 and 47 gives 5.
			' The cap keeps any age of 305 or more in class 30.
			iage = CInt(SIAge / 10.0#)
			If iage > 30 Then
				iage = 30
			End If
		Else
			Exit Sub
		End If
		Using conn = New OleDbConnection(DirectCast(controller, VALSAVIKController).DBConnectionString)
			conn.Open()


			Using cmd = conn.CreateCommand()
				cmd.CommandType = CommandType.Text

				' Sorted by Height, so the first row read is the lowest table height at or
				' above the tree. If the tree is taller than every row, irow stays 0, the
				' second lookup is skipped, slope becomes 0 and CalcSI is 0.
				cmd.CommandText = "Select * from [SiteIndex-Alexander] " &
						  "Where    AgeClass = " & iage.ToString & " and Height >= " & (SIHeight).ToString &
						  " Order by Height"

				Using rdr As OleDbDataReader = cmd.ExecuteReader()
					If rdr.HasRows Then
						While rdr.Read()
							irow = rdr("HeightRow")
							ts1 = rdr("SiteIndex")
							ths1 = rdr("Height")
							Exit While
						End While
					End If
				End Using
			End Using

			ts2 = 0.0#
			' The lookup relies on HeightRow rising with Height within an age class, since
			' irow - 1 is taken as the next lower row. For row 1 there is none: ts2 and ths2
			' stay 0 and the result is ts1 * SIHeight / ths1, scaled from the origin.
			If irow > 1 Then
				irow2 = irow - 1

				Using cmd = conn.CreateCommand()
					cmd.CommandType = CommandType.Text

					cmd.CommandText = "Select * from [SiteIndex-Alexander] " &
							  "Where  AgeClass = " & iage & " and HeightRow =  " & irow2.ToString &
							  " Order by Height"

					Using rdr As OleDbDataReader = cmd.ExecuteReader()
						If rdr.HasRows Then
							While rdr.Read()
								ts2 = rdr("SiteIndex")
								ths2 = rdr("Height")
							End While
						End If
					End Using
				End Using

			End If
		End Using
		'------------------------------------------------------------------------*
		' Perform linear interpolation
		'------------------------------------------------------------------------*
		slope = ths1 - ths2
		' Worked example: a lower row at 40 ft (SI 50) and an upper row at 48 ft (SI 60) with
		' a 44 ft tree give slope 0.5 and CalcSI 55. Equal heights make slope 0 and return
		' ts2.
		If slope > 0.0# Then
			slope = (SIHeight - ths2) / slope
		Else
			slope = 0.0#
		End If
		CalcSI = CInt(ts2 + (ts1 - ts2) * slope)
	End Sub

	Private Sub SI_ASP1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index for aspen stands and single trees based *
		'           on Frank Barrett's updated Gifford (1964) site index curves *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield curves                             *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*

		Dim site As Double
		Dim iHT As Integer
		Dim iage As Single

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*

		' iage   Breast height age, years
		' iht    Total tree height in feet
		' site   Site index, feet at age 100

		'------------------------------------------------------------------------*
		' Initialize variables
		'------------------------------------------------------------------------*
		iHT = SIHeight
		iage = SIAge
		'------------------------------------------------------------------------*
		' Get site index
		'------------------------------------------------------------------------*
		site = 4.5 + 0.48274 * (iHT - 4.5) * (1.0# - Math.Exp(-0.007719 * iage)) ^ (-0.93972)
		' Adding 0.49 before CInt, which rounds half to even, pushes most results up: 60.0
		' stays 60 (60.49), 60.2 becomes 61 (60.69), 60.01 becomes 60 (60.5 to even). The
		' other equations that add 0.49 round the same way.
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_Barrett(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------
		'  PURPOSE: Computes site index of lodgepole pine from Frank Barrett's
		'           model (1978).
		'------------------------------------------------------------------------
		'  CALLED FROM: CALC_SITE_INDEX
		'------------------------------------------------------------------------
		'  CALLS: none
		'------------------------------------------------------------------------
		'  METHOD: Combined growth and yield curves
		'------------------------------------------------------------------------

		'------------------------------------------------------------------------
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------
		' diameter                 : breast height diameter, cm
		' iage                     : age at breast height, yr
		' iht                      : total tree height, ft
		' prediction               : predicted site index number, ft at age 100
		'------------------------------------------------------------------------

		Dim temp1 As Single
		Dim prediction As Double

		prediction = 100.43 - (1.198632 - 0.00283073 * SIAge + 8.44441 / SIAge) * (128.8952205 *
			((1.0# - Math.Exp(-0.016959 * SIAge)) ^ 1.23114)) + (1.198632 - 0.00283073 * SIAge + 8.44441 / SIAge) * (SIHeight - 4.5)
		' No +0.49 here: CInt rounds half to even, so 100.5 is stored as 100.
		CalcSI = CInt(prediction)

	End Sub

	Private Sub SI_Brickell(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------
		'  PURPOSE: Computes site index given height and age.
		'------------------------------------------------------------------------
		'  CALLED FROM: CALC_SITE_INDEX
		'------------------------------------------------------------------------
		'  CALLS: none
		'------------------------------------------------------------------------
		'  METHOD: Combined growth and yield curves
		'------------------------------------------------------------------------

		'------------------------------------------------------------------------
		'  DECLARED VARIABLES, VARIABLE DEFINITIONS
		'------------------------------------------------------------------------
		' apspc(1-11)   Filter ================================
		'  1 Lodgepole Pine (Brickell, 1968)
		'  2 Scotch Pine    \
		'  3 Alaska Spruce   \  IDAHO GENERAL FACT SHEETS
		'  4 Cedar          /  got rid of these.. do we need them??
		'  5 Redwood       /
		'  6 Ponderosa Pine/  NOT USED. MERCH IS DF1(6)
		'  7 Noble Fir (Brickell, 1970)
		'  8 Grand Fir (Brickell. 1970)
		'  9 Douglas-fir (Curtis & Hester)
		' 10 Douglas-fir (Brickell 1970) 12/9/99
		' 11 Douglas-fir (GFPNW #403) 12/9/99
		'------------------------------------------------------------------------
		' ckey         :
		' s1           :
		' d1           :
		' d2           :
		' d3           :
		' ds           :
		' c1 , c2, c3 : second order site index regression coefffient
		' sl          : site index approximated from certain age and total height
		' itwt        : same as above
		' tls         :
		' iage        : total age
		' iht         : total tree height in feet
		' site        :
		' iflag       :
		' jflag       :
		' mflag       :
		' ageflag     :
		' bhage       :
		' string1     : temporarily string variable for height asked by MSG BOX
		' string2     : temporarily string varaible for age asked by MsgBOX
		'------------------------------------------------------------------------
		Dim int1 As Double
		Dim alph As Double
		Dim alph2 As Double
		Dim int2 As Double
		Dim int3 As Single
		Dim temp1 As Double
		Dim temp2 As Single
		Dim temp3 As Double
		Dim temp4 As Double
		Dim temp5 As Double
		Dim temp6 As Double
		Dim temp7 As Double
		Dim temp8 As Single
		Dim beta2 As Double
		Dim beta3 As Double
		Dim betab2 As Double
		Dim c2 As Double
		Dim c3 As Double
		Dim d1 As Double
		Dim d2 As Double
		Dim out2 As Double

		Dim itwt As Integer
		Dim iflag As Integer
		Dim jflag As Integer
		Dim mflag As Integer
		Dim age As Double
		Dim bhage As Integer
		Dim iage As Integer
		Dim iht As Double

		Dim SL As Double
		Dim tht As Single
		Dim site As Single


		' populate PNW232 array
		Select Case SISpecies
			Case 119 '(Lodgepole Pine)
				beta2 = 0.37504453
				beta3 = 0.92503
				alph2 = -0.0207959
				betab2 = -2.4881068
			Case 122 '(Whitebark Pine)
				beta2 = 0.0

			Case 108 '(Grand Fir (Brickell))
				iage = SIAge

				' In this branch a non-positive age or height returns 0 at once.
				If iage <= 0 Then
					tht = 0.0
					site = 0.0
					CalcSI = CInt(site)
					Exit Sub
				End If

				' Ages above 200 are treated as 200 in this branch.
				If iage > 200 Then
					iage = 200
				End If

				If SIHeight <= 0 Then
					tht = 0.0
					site = 0.0
					CalcSI = CInt(site)
					Exit Sub
				End If

				SL = iht - 125.0#

				beta3 = 18.310745
				alph2 = -0.0021973907000000003
				betab2 = 0.0000061670435
				int1 = -64.32135
				int2 = 9528.3711
				int3 = -34848.29
				temp1 = 1.029546
				temp2 = 0.6297251
				temp3 = beta3 * (Math.Log(iage) - Math.Log(100.0#))
				temp4 = alph2 * (iage ^ 2 - 10000.0#)
				temp5 = betab2 * (iage ^ 3 - 1000000.0#)
				temp6 = int1 * (SIHeight / iage - SIHeight / 100.0#)
				temp7 = int2 * (SIHeight / iage ^ 2 - SIHeight / 10000.0#)
				temp8 = int3 * (SIHeight / iage ^ 2.5 - SIHeight / 100000.0#)

				tht = SIHeight + temp3 + temp4 + temp5 + temp6 + temp7 + temp8

				site = temp1 + temp2 * tht

			Case 73		'(Noble Fir)

				beta3 = 21.036
				site = 0.37956 * SIHeight * Math.Exp(48.4372 / SIAge)

				site = 0.0
			Case 93 '(Douglas fir (Curtis & Hester))
				'------------------------------------------------------------------------
				' Section 1.3.6
				'------------------------------------------------------------------------
				beta3 = 10.717283
				alph2 = 0.0046314777
				betab2 = 0.74471147
				int1 = -26413.763000000003
				int2 = -0.04281982300000001
				int3 = -0.004781206
				c3 = 0.0000049254336
				c2 = 0.00000021975906
				d1 = 5.1675949
				d2 = -0.000000014349139
				out2 = -9.481014

				temp3 = Math.Log(SIAge) - Math.Log(50.0#)
				temp4 = (10 ^ 10) / (SIAge ^ 5) - 32.0#
				temp5 = SIHeight * ((10 ^ 4) / (SIAge ^ 2) - 4.0#)
				temp6 = SIHeight * (SIAge ^ (-2.5) - 0.000056568542494923805#)

		End Select

		CalcSI = CInt(site)

	End Sub

	''' <summary>
	''' Computes site index from habitat-type coefficients. PlotHabitatType selects one
	''' coefficient set through the a, b and c flags.
	''' </summary>
	Private Sub SI_DF(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, PlotHabitatType As Integer, ByRef CalcSI As Integer)
		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield equations.                         *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim PNWseriesI As Integer
		Dim iage As Single
		Dim iht As Integer
		Dim temp1 As Double
		Dim temp2 As Double
		Dim temp3 As Double
		Dim temp4 As Double
		Dim tmpreal As Single
		Dim itmp As Integer
		Dim a As Double
		Dim b As Double
		Dim c As Double
		Dim sitem As Single
		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' b1,b2,b3,b4   Biological indicator number for land types
		' iage          Breast height age, years
		' iflag         Douglas fir flag
		' iht           Total tree height, feet
		' itmp          Temporary breast height age preserver
		' itype         Land types
		'                 1 = flat
		'                 2 = rock outcroppings
		'                 3 = benchmark
		'                 4 = burn stubble
		' tmpreal       Temporary total tree height preserver
		'------------------------------------------------------------------------*

		PNWseriesI = 0

		temp4 = 0.0#
		a = 0.0#
		b = 0.0#
		c = 0.0#
		iage = SIAge
		iht = SIHeight
		sitem = 0.0#

		' If Quality flag set to 0 (no SI equation) then compute Nelson-Ruth based site
		' index using the PNW (Idaville) equations.

		If PlotHabitatType <= 300 Then
			' Exactly one flag is set for types up to 300, exactly 520, or 530 and above.
			' Types 301-519 and 521-529 leave a, b and c all 0. A HabitatType of 0 counts as
			' up to 300.
			a = 1.0#
		End If

		If PlotHabitatType = 520 Then
			b = 1.0#
		End If

		If PlotHabitatType >= 530 Then
			c = 1.0#
		End If

		' Worked example with habitat 250, age 50 and height 80: temp3 is about 80.17, 80.67
		' after the +0.5. temp4 = (80.67 + 10.753) / 0.74795 is about 122.2, 122.7 after the
		' +0.5, so 123 is stored.
		temp3 = 38.787 - 2.805 * (Math.Log(iage)) ^ 2 + 0.0216 * iage * Math.Log(iage) + (0.4948 * a + 0.4305 * b + 0.3964 * c) * iht + (25.315 * a + 28.415 * b + 30.008 * c) * iht / iage
		temp3 = temp3 + 0.5
		tmpreal = CInt(temp3)

		' When all three flags are 0 this divisor would be 0, so no site index is
		' calculated and CalcSI is left as it was.
		If a = 0.0# And b = 0.0# And c = 0.0# Then
			Exit Sub
		End If
		temp4 = (temp3 + 10.753) / (0.74795 * a + 0.71465 * b + 0.69648 * c)

		' Round off

		temp4 = temp4 + 0.5

		sitem = temp4
		CalcSI = CInt(sitem)

	End Sub

	Private Sub SI_DF1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX, FILLSMALL, SI_DRIV1, SI_DRIV2, SI_ITERA
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield equations                          *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES */
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim num As Double
		Dim denom As Double
		Dim prediction As Double
		Dim iage As Single
		Dim iht As Integer

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage     Breast height age, years
		' iht      Total tree height, feet
		' prediction
		' num      numerator
		' denom    denominator
		'------------------------------------------------------------------------*

		iht = SIHeight
		iage = SIAge

		' Worked example for age 50 and height 100: num is about 26.17, 2500 / num is about
		' 95.5, plus 5 is 100.5, and with the +0.49 the stored value is 101. iht is whole
		' feet, so iht - 4.5 is never 0.
		num = (iage ^ 2 / (iht - 4.5) + 0.954038 - 0.0558178 * iage + 0.000733819 * iage ^ 2) / (0.109757 + 0.00792236 * iage + 0.000197693 * iage ^ 2)
		denom = 2500.0 / num
		site = denom + 5.0
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_DF3(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)
		'------------------------------------------------------------------------*
		'  PURPOSE: Computes 50-year site index for species code 202, using     *
		'           the Harnden model to 1988 and the Mitchell model after     *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*

		'----------------------------------------------------------------------------------**
		'  DECLARED VARIABLES
		'----------------------------------------------------------------------------------**
		Dim site As Double
		Dim iage As Single
		Dim iht As Integer
		'------------------------------------------------------------------------
		' VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------
		' iage   Breast height age, years
		' iht    Total tree height in feet
		' site   Site index
		'------------------------------------------------------------------------*
		' Initialize variables
		'------------------------------------------------------------------------*

		iht = SIHeight
		iage = SIAge
		'------------------------------------------------------------------------*
		' Compute site index
		'------------------------------------------------------------------------*
		site = 57.3 + (7.06 + 0.02275 * iage - 1.858 * Math.Log(iage) + 5.496 / iage ^ 2) *
				(iht - 4.5 - 114.6 * (1.0# - Math.Exp(-0.01462 * iage)) ^ 1.179)
		' A tree whose iht - 4.5 equals the 114.6 curve term for its age scores 57.3 before
		' the +0.49.
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_DF4(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)
		'----------------------------------------------------------------------------------**
		'  DATE: 02/10/2003                                                     *
		'----------------------------------------------------------------------------------**
		'  PURPOSE: Computes site index given height and age.                   *
		'----------------------------------------------------------------------------------**
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'----------------------------------------------------------------------------------**
		'  CALLS: none                                                          *
		'----------------------------------------------------------------------------------**
		'  METHOD: Combined growth and yield curves                             *
		'----------------------------------------------------------------------------------**

		'----------------------------------------------------------------------------------**
		'  DECLARED VARIABLES
		'----------------------------------------------------------------------------------**
		Dim site As Double
		'----------------------------------------------------------------------------------**
		'  VARIABLE DEFINITIONS (alphabetically)
		'----------------------------------------------------------------------------------**
		' iage    Breast height age, years
		' iht     Total tree height in feet
		' site    Site index
		'----------------------------------------------------------------------------------**
		Dim iage As Single
		Dim iht As Integer
		' Initialize variables

		iht = SIHeight
		iage = SIAge

		' Get site index
		' New SI equation as of May 18, 2001
		' OLS method, R-sq = 0.96907

		' Get site index
		site = 84.47 - (Math.Exp(-0.37496 + 1.36164 * Math.Log(iage) - 0.00243434 * (Math.Log(iage)) ^ 4)) * (0.52032 - 0.0013194 * iage + 27.2823 / iage) +
			(iht - 4.5) * (0.52032 - 0.0013194 * iage + 27.2823 / iage)
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_DF6(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)
		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield equations                          *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim temp1 As Double
		Dim temp2 As Double
		Dim iage As Single
		Dim iht As Integer
		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age, years
		' iht    Total tree height in feet
		' site   Site index
		'temp1   First regression component
		'temp2   Second regression component
		'------------------------------------------------------------------------*

		' Initialize variables

		iht = SIHeight
		iage = SIAge
		' Compute site index according to age class

		If iage <= 100.0# Then
			' At exactly age 100, temp1 is 0 and temp2 is 1, so site equals the measured
			' height. The second branch only runs above 100, so iage - 100 is never 0.
			temp1 = 0.01006 * (100.0# - iage) ^ 2
			temp2 = 1.0# + 0.00549779 * (100.0# - iage) + 1.4684E-14 * (100.0# - iage) ^ 7
			site = 4.5 + temp1 + temp2 * (iht - 4.5)
		Else
			site = 4.5 + 7.6672 * Math.Exp(-0.95 * (100.0F / (iage - 100.0F)) ^ 2) +
				   (1.0# - 0.73095 * (Math.Log(iage) - 2.0#) ^ 0.8) * (iht - 4.5)
		End If
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_DF7(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)
		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield equations                          *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim iage As Single
		Dim iht As Integer

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age, years
		' iht    Total tree height, feet
		'------------------------------------------------------------------------*

		' Initialize variables

		iht = SIHeight - 4.5
		' The Integer iht set just above holds SIHeight - 4.5 rounded half to even: 100 ft
		' gives 96 (95.5) and 101 ft also gives 96 (96.5).
		iage = SIAge
		'------------------------------------------------------------------------*
		' Compute site index
		'------------------------------------------------------------------------*

		site = 111.832 + 0.721 * iht - 28.2175 * Math.Log(iage) - 731.551 / (iage * iage) + 13.164 * iht / iage +
			   4.5
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	''' <summary>
	''' Scales the measured height by a fixed height-over-age table held in tht, with rows 10
	''' years apart.
	''' </summary>
	Private Sub SI_EDMIN(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index for Minore's Engelman spruce curve      *
		'  model written as a PC function.                                      *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS:       Height -> breast height age                             *
		'------------------------------------------------------------------------*
		'  METHOD: combined height and diameter growth curve                    *'
		'----------------------------------------------------------------------------------**
		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim k As Short
		Dim iage As Integer
		Dim irow As Short
		Dim irow2 As Short
		Dim iht As Integer
		Dim ieq As Short
		Dim tht(25) As Single
		Dim site1 As Double
		Dim site2 As Double
		Dim ts1 As Double
		Dim ths1 As Double
		Dim ts2 As Double
		Dim ths2 As Double
		Dim slope As Double
		Dim site As Double
		Dim age1 As Double
		Dim age2 As Double
		Dim tage As Single

		'------------------------------------------------------------------------
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Total age, years
		' iht    Total tree height
		'------------------------------------------------------------------------*

		'   test tht array for number of entries
		'   tht[0] = 0,  look up every 10 years
		tht(1) = 4.5F
		tht(2) = 15.0F
		tht(3) = 25.5F
		tht(4) = 31.8F
		tht(5) = 36.4F '  50-59
		tht(6) = 40.3F
		tht(7) = 43.7F
		tht(8) = 46.7F
		tht(9) = 49.5F
		tht(10) = 52.0F '  100-109
		tht(11) = 54.3F
		tht(12) = 56.4F
		tht(13) = 58.4F
		tht(14) = 60.2F
		tht(15) = 61.8F '150-159
		tht(16) = 63.2F
		tht(17) = 64.4F
		tht(18) = 65.4F
		tht(19) = 66.2F
		tht(20) = 66.8F '  200-209
		tht(21) = 67.2F
		tht(22) = 67.5F
		tht(23) = 67.7F
		tht(24) = 67.8F
		tht(25) = 67.8F '  240-250
		'  OK, now, let's push this borrowed code back to Visual Basic
		'  We need to compute an iage from the age
		'  First, truncate the decimal part of the age
		iage = SIAge
		tage = iage + 0.001
		' The cap keeps irow2 inside tht: 230.001 gives irow 24 and irow2 25, the last
		' element. An uncapped age of 240 would ask for tht(26) and throw
		' IndexOutOfRangeException. Every age above 230 reads 67.8 from both rows.
		If tage > 230.001 Then
			tage = 230.001F
		End If
		' irow is the 10-year table row, with ages 0-9 in row 1, 10-19 in row 2, 50-59 in row
		' 6. irow2 is the next row, and the height is interpolated linearly between them. Age
		' 55 gives tage 55.001, rows 6 and 7 (40.3 and 43.7) at ages 50 and 60, and site2 =
		' 42.0.
		irow = Microsoft.VisualBasic.Fix(tage / 10.0#) + 1
		irow2 = irow + 1
		age1 = (irow - 1) * 10.0#
		age2 = age1 + 10.0#
		site2 = (tht(irow) * (tage - age2) - tht(irow2) * (tage - age1)) / (age1 - age2)
		' 54.3 is tht(11), the row age 100 falls in, so the result scales the measured height
		' by the ratio of the curve height at age 100 to the curve height at the tree's age.
		' Age 55 and height 50 give 54.3 * 50 / 42.0 = 64.6, stored as 65. At age 100 the
		' ratio is about 1. There is no +0.49 here.
		site = 54.3 * SIHeight / site2
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_ES1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, PlotHT As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield equations                          *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim iage As Single
		Dim iht As Integer
		Dim temp1 As Double
		Dim temp2 As Double
		Dim temp3 As Double
		Dim temp4 As Double
		Dim temp5 As Double
		Dim temp6 As Double
		Dim out3 As Double

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age, years
		' iht    Total tree height in feet
		' a1,a2,a3   part of the regression coffecients
		'------------------------------------------------------------------------*

		' Initialize variables

		iht = SIHeight
		iage = SIAge
		' Compute site index for loblolly pine (Plains / Gulf Coastal areas)

		out3 = iht + 0.3216 * iht * (10000 / (iage * iage) - 4.0#) - 9846.9 * iht * (iage ^ -2.5 - 0.000056568542494923805) -
			   0.001225 * iht * iht * (10000 / (iage * iage) - 4) + 1.0662 * iht ^ 3 * (iage ^ -2.75 - 1.0# / 47007.53866357992) -
			   0.0000000080895 * iht ^ 4 * (100 / iage - 2)
		CalcSI = CInt(out3)

	End Sub

	Private Sub SI_ES2(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield equations                          *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim out3 As Double
		Dim o1 As Double
		Dim o2 As Double
		Dim iht As Integer
		Dim iage As Single

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age, years
		' iht    Total tree height in feet
		'------------------------------------------------------------------------*

		' Initialize variables

		iht = SIHeight
		iage = SIAge
		' Compute site index

		o1 = 0.0#
		o2 = 0.0#
		' Ages 20-49 use the first pair and 50 and above the second. Below age 20 the
		' equation has no value, so CalcSI is left as it was. Above age 300, (300 - iage) is
		' negative and a fractional power of it is NaN, and CInt then throws OverflowException.
		If iage < 20.0# Then
			Exit Sub
		End If
		If (iage < 50.0#) Then

			o1 = 7.3214 - 0.08797 * (iage - 20.0#) ^ 1.3
			o2 = 2.2366 - 0.43083 * (iage - 20.0#) ^ 0.31

		Else

			o1 = -25.4094 + 1.477E-05 * (300.0# - iage) ^ 2.6
			o2 = 0.7121 + 7.4576E-17 * (300.0# - iage) ^ 6.5

		End If

		' At exactly age 20 this is 7.3214 + 2.2366 * iht.
		out3 = o1 + o2 * iht
		out3 = out3 + 0.49
		CalcSI = CInt(out3)

	End Sub

	Private Sub SI_GF1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield curves                             *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim temp1 As Double
		Dim temp2 As Double
		Dim temp3 As Double
		Dim ltage As Single
		Dim iage As Single
		Dim iht As Integer

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   breast height age, years
		' iht    total tree height, feet
		'------------------------------------------------------------------------*
		' Initialize variables

		iht = SIHeight
		iage = SIAge
		' Compute site index

		temp1 = 3.886 - 1.8017 * Math.Log(iage) + 0.2105 * Math.Log(iage) ^ 2 - 2.885E-07 * Math.Log(iage) ^ 9 +
				1.187E-18 * Math.Log(iage) ^ 24
		temp2 = -0.30935 + 1.2383 * Math.Log(iage) + 0.001762 * Math.Log(iage) ^ 4 - 0.0000054 * Math.Log(iage) ^ 9 +
				0.0000002046 * Math.Log(iage) ^ 11 - 4.04E-13 * Math.Log(iage) ^ 18
		' Same form as SI_SS1: 89.43 + e^temp1 * ((iht - 4.5) - e^temp2). A tree whose height
		' above 4.5 ft equals e^temp2 scores 89.43 before rounding.
		temp3 = (iht - 4.5) * Math.Exp(temp1) - Math.Exp(temp1) * Math.Exp(temp2) + 89.43
		temp3 = temp3 + 0.49
		CalcSI = CInt(temp3)

	End Sub

	''' <summary>
	''' Jones regression: the height plus ten age and height terms that all vanish at age 80.
	''' </summary>
	Private Sub SI_JONES(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim sum As Single
		Dim site As Double
		Dim iage As Single
		Dim iht As Integer

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age, years
		' iht    Total tree height in feet
		'------------------------------------------------------------------------*
		' Intercepts for Jones equations k=1,11
		' Positions (coordinates) 1,10
		' Array to hold equations
		Dim f As Single

		Dim o(10) As Single

		o(1) = -8.781084

		o(2) = -5.182456
		o(3) = -40.26085
		o(4) = 1.858904
		o(5) = 3.456744E-12
		o(6) = -1.6454828E-07
		o(7) = -11.64764
		o(8) = 0.000192354
		o(9) = 3.031079E-15
		o(10) = -0.0008425689
		Dim e(10) As Single

		Dim k As Integer

		' Regresion components

		CalcSI = 0
		Dim iht1 As Double = SIHeight
		Dim iage1 As Double = SIAge
		' Ages above 160 are treated as 160, so every older tree is scored on the 160-year
		' curve.
		If iage1 > 160.0# Then
			iage1 = 160.0#

		End If

		Dim ht2 As Double = iht1 * iht1
		' Every e(k) term is centred so that it is exactly 0 at age 80: 100/80 = 1.25, ln 80 =
		' 4.382027, ln 80 / 80 = 0.05477533, 80^5 = 32768 * 100000, 80^3 = 512000, (1000 /
		' e^40)^2 = 1.804851E-29, sqrt 80 = 8.944272 and 10000 / 6400 = 1.5625. At age 80 the
		' sum is therefore just the height, so an 80-year-old tree of 95 ft gets site index
		' 95. Changing any of these constants moves that anchor.
		Dim t1 As Double = (100.0#) / (iage1)
		Dim t2 As Double = iage1 * iage1
		Dim t3 As Double = (t2 * iage1)
		Dim t4 As Double = Math.Log(iage1)
		e(1) = (t1 - 1.25)
		e(2) = (t4 - 4.382027)
		e(3) = iht1 * (t4 / iage1 - .05477533)
		e(4) = iht1 * e(1)
		e(5) = iht1 * (t2 * t3 - 32768.0# * 100000.0#)
		e(6) = iht1 * (t3 - 512000.0#)
		e(7) = iht1 * (Math.Pow(1000.0# / Math.Exp(iage1 / 2.0#), 2.0#) - 1.804851E-29)

		e(8) = ht2 * (Math.Sqrt(iage1) - 8.944272)
		e(9) = iht1 * e(5)
		e(10) = ht2 * ((10000.0#) / t2 - 1.5625)

		sum = 0 ' Linear combination of products
		For k = 1 To 10
			sum = sum + o(k) * e(k)
		Next k
		' The height is added last, so the ten products form a correction to height, and that
		' correction is 0 at age 80.
		sum += iht1
		CalcSI = CInt(sum)

	End Sub

	Private Sub SI_LP1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)
		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield curves                             *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim iage As Single
		Dim iht As Integer

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age, years
		' iht    Total tree height in feet
		' site   Site index
		'------------------------------------------------------------------------*
		' Initialize variables
		iht = SIHeight
		iage = SIAge
		' Compute site index

		site = 59.6 + (1.055 - 0.006344 * iage + 14.82 / iage - 5.212 / iage ^ 2) *
			   (iht - 4.5 - 96.93 * (1.0# - Math.Exp(-0.01955 * iage)) ^ 1.216)
		' A tree whose iht - 4.5 equals the 96.93 curve term for its age scores 59.6 before
		' the +0.49.
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	''' <summary>
	''' Site index from per-species coefficients in tlkpSI_NC128: (4.5 + A * H^B) * (1 - e^(C *
	''' age))^(D * H^E).
	''' </summary>
	Private Sub SI_NC128(controller As IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer, ByRef _report As VALSAVIKTextReport)

		Dim BreastHeight As Single
		Dim PredSI As Double
		Dim coefA As Double
		Dim coefB As Double
		Dim coefC As Double
		Dim coefD As Double
		Dim coefE As Double

		BreastHeight = 4.5F
		PredSI = 0.0#

		Using connection = New OleDb.OleDbConnection(DirectCast(controller, VALSAVIKController).DBConnectionString)
			connection.Open()
			Using cmd = connection.CreateCommand()
				cmd.CommandType = CommandType.Text

				' Only the first matching row is used (Exit While below).
				cmd.CommandText = "Select * from tlkpSI_NC128 where Species_Code = " & SISpecies.ToString

				Dim tack As Boolean = False
				Using rdr As OleDbDataReader = cmd.ExecuteReader()
					If rdr.HasRows Then
						While rdr.Read()
							' A null column reads as an empty string through ToString, so a
							' blank coefficient becomes -1.0 and the formula still runs.
							If Not String.IsNullOrEmpty(rdr("Regression_CoeffA").ToString()) Then
								coefA = rdr("Regression_CoeffA")
							Else
								coefA = -1.0
							End If
							If Not String.IsNullOrEmpty(rdr("Regression_CoeffB").ToString()) Then
								coefB = rdr("Regression_CoeffB")
							Else
								coefB = -1.0
							End If
							If Not String.IsNullOrEmpty(rdr("Regression_CoeffC").ToString()) Then
								coefC = rdr("Regression_CoeffC")
							Else
								coefC = -1.0
							End If
							If Not String.IsNullOrEmpty(rdr("Regression_CoeffD").ToString()) Then
								coefD = rdr("Regression_CoeffD")
							Else
								coefD = -1.0
							End If
							If Not String.IsNullOrEmpty(rdr("Regression_CoeffE").ToString()) Then
								coefE = rdr("Regression_CoeffE")
							Else
								coefE = -1.0
							End If

							' With coefC below 0 the base 1 - e^(coefC * age) lies between 0
							' and 1. With coefC above 0 the base is negative, and a fractional
							' power of it is NaN, which makes CInt throw OverflowException.
							' There is no +0.49 here.
							PredSI = (BreastHeight + (coefA * (SIHeight ^ coefB))) * ((1 - (2.718281828459045 ^ (coefC * SIAge))) ^ (coefD * (SIHeight ^ coefE)))
							CalcSI = CInt(PredSI)

							Exit While
						End While
					Else
						' A species missing from tlkpSI_NC128 is reported, and CalcSI 0 means
						' no update is written.
						_report.WriteLine("Error in Calculating Site Index NC128. Species " & SISpecies.ToString & " Is not in SI List")
						CalcSI = 0
					End If
				End Using
			End Using
		End Using

	End Sub

	Private Sub SI_NF1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)
		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index for subalpine fir using models from     *
		'           Milner (1981).                                              *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim temp1 As Double
		Dim temps As Double
		Dim iht As Integer
		Dim iage As Single
		Dim temp2 As Double
		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage     Breast height age, years
		' iht      Total tree height, feet
		' site     Site index
		'------------------------------------------------------------------------*
		' Regression variables for tree heights >= 4.5 feet
		' Initialize variables
		iht = SIHeight
		iage = SIAge
		' Get site index if tree height >=4.5.
		' Site index estimates that are negative result from extrapolation
		' of the age and height site curve, and should be either treated as 0
		' or evaluated as is since these sites could properly be given a negative
		' site index.

		If iage <= 100.0# Then
			' At age 100, temp1 is 4.5 and temps is 1, so site equals the measured height.
			' Above 100 the quadratic-in-height form takes over.
			temp1 = 4.5 + 0.2145 * (100.0# - iage) + 0.0089 * (100.0# - iage) ^ 2
			temps = 1.0# + 0.00386 * (100.0# - iage) + 1.2518 * (100.0# - iage) ^ 5 / 10000000000.0#
			site = temp1 + temps * (iht - 4.5)
		Else
			temp1 = -62.755 + 672.5 * (1.0F / iage) ^ 0.5
			temps = 0.9484 + 511116.49 * (1.0F / iage) ^ 2
			temp2 = -0.00144 + 0.1442 * (1.0F / iage)
			site = temp1 + temps * (iht - 4.5) + temp2 * (iht - 4.5) ^ 2
		End If
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	''' <summary>
	''' Interpolates between the Meyer cubic-in-height curves of two adjacent 10-year age
	''' classes from tlkpSI_Meyer. imeas is the measurement key from SI_Main, used to find
	''' PlotMeasKey.
	''' </summary>
	Private Sub SI_Meyer(controller As IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer, ByRef aplot As IPlot, ByRef imeas As Integer)

		' PURPOSE: Computes site index for Coast Douglas fir using Meyer's H-D table */
		' Beta: Still not sure if this is 100 or 50 year site.

		'----------------------------------------------------------------------------------
		'  DATE: 05/20/2014
		'  NOTES: 	Coastal Douglas-Fir SiteIndex model site's lower bounds of tree top
		' 			based on first order QMD.
		'			New Table for 2013 defines first order QMD to calculate site's
		' 			lower bounds of tree height.
		'			The QMD = 0 then the tree top will be set to 30.
		'----------------------------------------------------------------------------------
		'  CALLED FROM: CALC_SITE_INDEX
		'----------------------------------------------------------------------------------
		'  CALLS:
		'----------------------------------------------------------------------------------
		'  METHOD: Combined height and diameter growth curve
		'----------------------------------------------------------------------------------
		'  DECLARED VARIABLES
		'----------------------------------------------------------------------------------
		Dim site1 As String = ""
		Dim qmd0 As Single 'first order qmd read from data file
		Dim ptype As String = ""
		Dim s As String = ""
		Dim site2 As Double
		'----------------------------------------------------------------------------------
		'Reads the precomputed first order per Tree QMD based on each condition
		If Not String.IsNullOrEmpty(aplot.Measurements(imeas)("PlotMeasKey")) Then
			s = aplot.Measurements(imeas)("PlotMeasKey")
		End If
		Using conn = New OleDbConnection(DirectCast(controller, VALSAVIKController).DBConnectionString)
			conn.Open()
			Using cmd = conn.CreateCommand()
				cmd.CommandType = CommandType.Text
				' OLE DB binds ? by position, so the single parameter added below fills it
				' whatever its name. Only the summary row with VolumeKey 0 is read.
				cmd.CommandText = "SELECT PlotSummaries.QMD, PlotSummaries.BasalAreaAcre,        PlotSummaries.PlotMeasKey,         PlotSummaries.VolumeKey FROM(PlotSummaries) WHERE PlotSummaries.PlotMeasKey=? AND PlotSummaries.VolumeKey=0;"
				cmd.Parameters.AddWithValue("@PlotMeasKey", s)

				Using rdr As OleDbDataReader = cmd.ExecuteReader()
					If rdr.HasRows Then
						While rdr.Read()
							If Not String.IsNullOrEmpty(rdr("QMD").ToString()) Then
								qmd0 = rdr("QMD")
							Else
								qmd0 = 0.0
							End If
						End While
					End If
				End Using
			End Using
		End Using

		' A zero age leaves CalcSI unchanged.
		If SIAge = 0F Then
			Exit Sub
		End If

		' Truncated to whole decades: 43, 45 and 46 give class 4, 55 gives 5. Ages of 300 and
		' more all use class 30.
		Dim age0 As Short = SIAge \ 10
		If age0 > 30 Then
			age0 = 30
		End If
		Dim tht As Double = SIHeight
		Dim h1 As Double
		Dim h2 As Double
		Dim a_site1 As Double
		Dim a_site2 As Double
		Dim b_site1 As Double
		Dim b_site2 As Double
		Dim c_site1 As Double
		Dim c_site2 As Double
		Dim d_site1 As Double
		Dim d_site2 As Double

		Using conn = New OleDbConnection(DirectCast(controller, VALSAVIKController).DBConnectionString)
			conn.Open()

			Using cmd = conn.CreateCommand()
				cmd.CommandType = CommandType.Text
				' If the age class has no row, the block is skipped and CalcSI stays 0. With
				' several rows, each row repeats the second lookup, and the values from the
				' last row read are used.
				cmd.CommandText = "Select * from tlkpSI_Meyer where Age_Class = " & age0

				Dim tack As Boolean = False
				Using rdr As OleDbDataReader = cmd.ExecuteReader()
					If rdr.HasRows Then
						While rdr.Read()
							If Not String.IsNullOrEmpty(rdr("AA_Coef").ToString()) Then
								a_site1 = rdr("AA_Coef")
							Else
								a_site1 = -1.0
							End If
							If Not String.IsNullOrEmpty(rdr("BB_Coef").ToString()) Then
								b_site1 = rdr("BB_Coef")
							Else
								b_site1 = -1.0
							End If
							If Not String.IsNullOrEmpty(rdr("CC_Coef").ToString()) Then
								c_site1 = rdr("CC_Coef")
							Else
								c_site1 = -1.0
							End If
							If Not String.IsNullOrEmpty(rdr("DD_Coef").ToString()) Then
								d_site1 = rdr("DD_Coef")
							Else
								d_site1 = -1.0
							End If

							' The coefficients give h as a cubic in the measured height. A
							' blank coefficient becomes -1.0 rather than stopping the
							' calculation.
							h1 = a_site1 + (b_site1 * tht) + (c_site1 * tht ^ 2) + (d_site1 * tht ^ 3)
							' The next class is capped at 30 as well, so from class 30 onward
							' both lookups read the same row, h1 equals h2, and the result is
							' h1.
							age0 = age0 + 1
							If age0 > 30 Then
								age0 = 30
							End If
							Using cmd1 = conn.CreateCommand()
								cmd1.CommandType = CommandType.Text

								cmd1.CommandText = "Select * from tlkpSI_Meyer where Age_Class = " & CStr(age0)

								tack = False
								Using rdr1 As OleDbDataReader = cmd1.ExecuteReader()
									If rdr1.HasRows Then
										While rdr1.Read()
											If Not String.IsNullOrEmpty(rdr1("AA_Coef").ToString()) Then
												a_site2 = rdr1("AA_Coef")
											Else
												a_site2 = -1.0
											End If
											If Not String.IsNullOrEmpty(rdr1("BB_Coef").ToString()) Then
												b_site2 = rdr1("BB_Coef")
											Else
												b_site2 = -1.0
											End If
											If Not String.IsNullOrEmpty(rdr1("CC_Coef").ToString()) Then
												c_site2 = rdr1("CC_Coef")
											Else
												c_site2 = -1.0
											End If
											If Not String.IsNullOrEmpty(rdr1("DD_Coef").ToString()) Then
												d_site2 = rdr1("DD_Coef")
											Else
												d_site2 = -1.0
											End If
											h2 = a_site2 + (b_site2 * tht) + (c_site2 * tht ^ 2) + (d_site2 * tht ^ 3)
										End While
									End If
								End Using
							End Using
						End While
						'------------------------------------------------------------
						'  Multiply h by given tenth
						'------------------------------------------------------------
						Dim hfrac As Double = (h1 - h2) / 10.0#
						' tenth is the age minus ten times the first class looked up, age0
						' having been raised by one above. Age 43 uses class 4 for h1 and
						' class 5 for h2, with tenth 3, giving h1 - 0.3 * (h1 - h2). Because
						' the class came from CInt, age 45 rounds to class 4 and age 46 to
						' class 5.
						Dim tenth As Short = CInt(SIAge - (age0 - 1) * 10.0#)
						Dim hh As Double
						If tenth = 0 Then
							hh = 0.0#
						Else
							hh = hfrac * tenth
						End If
						Dim tht1 As Double = h1 - hh
						CalcSI = CInt(tht1)
					End If
				End Using
			End Using
		End Using
	End Sub

	''' <summary>
	''' At age 100 the square root is 10, both brackets vanish, and the result equals the
	''' height. The result is plain CInt with no +0.49.
	''' </summary>
	Private Sub SI_Minor(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield curves                             *
		'------------------------------------------------------------------------*

		CalcSI = CInt((SIHeight + 1.4003 * (Math.Sqrt(SIAge) - 10.0#)) / (1.0# + 0.1559 * (Math.Sqrt(SIAge) - 10.0#)))

	End Sub

	Private Sub SI_PP1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------
		'  PURPOSE: Computes site index given height and age.
		'------------------------------------------------------------------------
		'  CALLED FROM: CALC_SITE_INDEX
		'------------------------------------------------------------------------
		'  CALLS: none
		'------------------------------------------------------------------------
		'  METHOD: Combined growth and yield curves
		'------------------------------------------------------------------------

		'------------------------------------------------------------------------
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------
		Dim bha As Double
		Dim bh As Double
		Dim aa As Double
		Dim bb As Double
		Dim site As Double
		Dim ladjust As Double
		Dim iage As Single
		Dim iht As Integer

		'------------------------------------------------------------------------
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------
		' iage   Breast height age, years
		' iht    Total tree height in feet
		' site   Site index
		'------------------------------------------------------------------------
		' Initialize variables
		iht = SIHeight
		iage = SIAge

		bha = 4.5 + iage * iage / (7.2259 + 0.43169 * iage + 0.0043237 * iage * iage)
		bh = 3.16634 - 0.03764 * iage + 0.00015163 * iage * iage - 40.18412 / iage + 350.6763 / (iage * iage)
		' Together with the next line, site = 63.1 + bh * (iht - bha) + 4.5. A tree whose
		' height equals bha, the curve height for its age, scores 67.6 before rounding.
		aa = 63.099999999999994 - bh * (bha - 4.5)
		site = aa + bh * (iht - 4.5) + 4.5
		' Compute site index
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_PP2(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)


		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield curves                             *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim iage As Single
		Dim iht As Integer

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age, years
		' iht    Total tree height in feet
		' site   Site index
		'------------------------------------------------------------------------*
		' Initialize variables

		iht = SIHeight
		iage = SIAge
		' Compute site index

		site = 59.6 + (4.787 + 0.01254 * iage - 1.141 * Math.Log(iage) +
			   11.44 / iage ^ 2) * (iht - 4.5 - 121.4 * (1.0# - Math.Exp(-0.01756 * iage)) ^ 1.483)
		' Both offsets add 0.89 in total, so a whole-number result such as 60.0 is stored as
		' 61.
		site = site + 0.4
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_PP3(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------
		'  PURPOSE: Computes site index given height and age.
		'------------------------------------------------------------------------
		'  CALLED FROM: CALC_SITE_INDEX
		'------------------------------------------------------------------------
		'  CALLS: none
		'------------------------------------------------------------------------

		'------------------------------------------------------------------------
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------
		Dim site As Double
		Dim iage As Single
		Dim iht As Integer

		'------------------------------------------------------------------------
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------
		' iage   breast height age, years
		' iht    total height, feet
		' site   site index, feet
		'------------------------------------------------------------------------
		' Initialize variables
		iht = SIHeight
		iage = SIAge
		' Compute site index

		site = 100.43 - (1.198632 - 0.00283073 * iage + 8.44441 / iage) *
			   (128.89522 * (1.0# - Math.Exp(-0.016959 * iage)) ^ 1.23114) +
			   (1.198632 - 0.00283073 * iage + 8.44441 / iage) * (iht - 4.5) + 4.5
		' A tree whose iht - 4.5 equals the 128.89522 curve term for its age scores 104.93
		' (100.43 + 4.5) before the +0.49.
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_RA1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------
		'  PURPOSE: Computes site index given height and age.
		'------------------------------------------------------------------------
		'  CALLED FROM: CALC_SITE_INDEX
		'------------------------------------------------------------------------
		'  CALLS: none
		'------------------------------------------------------------------------
		'  METHOD: Combined growth and yield equations
		'------------------------------------------------------------------------

		'------------------------------------------------------------------------
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------
		Dim site As Double
		Dim temp1 As Double
		Dim temp2 As Double
		Dim iht As Integer
		Dim iage As Single

		'------------------------------------------------------------------------
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------
		' iage   Breast height age, years
		' iht    Total tree height in feet
		' site   Site index
		'------------------------------------------------------------------------

		' Initialize variables
		iht = SIHeight
		iage = SIAge
		temp1 = 54.185 - 4.61694 * iage + 0.11065 * iage * iage - 0.0007633 * iage * iage * iage
		temp2 = 1.25934 - 0.012989 * iage + 3.522 * (1.0# / iage) ^ 3
		' This equation uses total height directly, not height above 4.5 ft.
		site = temp1 + temp2 * iht
		' Compute site index
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_SS1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield curves                             *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim temp1 As Double
		Dim temp2 As Double
		Dim iage As Single
		Dim iht As Integer

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age, years
		' iht    Total tree height in feet
		' site   Site index
		'------------------------------------------------------------------------*

		' Initialize variables

		iht = SIHeight
		iage = SIAge
		' Compute site index

		temp1 = 6.396816 - 4.098921 * Math.Log(iage) + 0.76287 * Math.Log(iage) ^ 2 -
				0.00244688 * Math.Log(iage) ^ 5 + 0.000000244581 * Math.Log(iage) ^ 10 -
				2.02215E-22 * Math.Log(iage) ^ 30
		temp2 = -0.20505 + 1.4496 * Math.Log(iage) - 0.01781 * Math.Log(iage) ^ 3 +
				0.0000651975 * Math.Log(iage) ^ 5 -
				1.09559E-23 * Math.Log(iage) ^ 30
		' This equals 90.93 + e^temp1 * ((iht - 4.5) - e^temp2). e^temp2 is the height above
		' 4.5 ft expected at this age, and e^temp1 scales the departure from it. A tree
		' exactly on that curve scores 90.93 before rounding.
		site = 90.93 - Math.Exp(temp1) * Math.Exp(temp2) + Math.Exp(temp1) * (iht - 4.5)
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_WF1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield curves                             *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim temp1 As Double
		Dim temp2 As Double
		Dim temp3 As Double
		Dim ltage As Single
		Dim iht As Integer
		Dim iage As Single

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age, years
		' iht    Total tree height in feet
		' temp1  Regression component one
		' temp2  Regression component two
		' temp3  Predicted site index
		'------------------------------------------------------------------------*

		' Initialize variables

		iht = SIHeight
		iage = SIAge
		' Compute site index

		temp1 = 3.886 - 1.8017 * Math.Log(iage) + 0.2105 * Math.Log(iage) ^ 2 -
				2.885E-07 * Math.Log(iage) ^ 9 + 1.187E-18 * Math.Log(iage) ^ 24
		temp2 = -0.30935 + 1.2383 * Math.Log(iage) + 0.001762 * Math.Log(iage) ^ 4 -
				0.0000054 * Math.Log(iage) ^ 9 + 0.0000002046 * Math.Log(iage) ^ 11 -
				4.04E-13 * Math.Log(iage) ^ 18
		' Same coefficients and form as SI_GF1.
		temp3 = (iht - 4.5) * Math.Exp(temp1) - Math.Exp(temp1) * Math.Exp(temp2) + 89.43
		temp3 = temp3 + 0.49
		CalcSI = CInt(temp3)

	End Sub

	Private Sub SI_WL1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield equations                          *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim slope As Double
		Dim iht As Integer
		Dim iage As Single

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age, years
		' iht    Total tree height in feet
		' site   Site index
		'------------------------------------------------------------------------*

		' Initialize variables

		iht = SIHeight
		iage = SIAge
		' Compute site index

		slope = 3.51412 - 0.125483 * iage + 0.0023559 * (iage) ^ 2 -
				0.00002028 * (iage) ^ 3 + 0.000000064782 * (iage) ^ 4
		' Equal to 78.07 + slope * ((iht - 4.5) - curve), where curve is the quartic in age. A
		' tree on that curve scores 78.07 before rounding.
		site = 78.07 + (iht - 4.5) * slope -
			   (1.46897 * iage + 0.0092466 * (iage) ^ 2 -
				0.00023957 * (iage) ^ 3 + 0.0000011122 * (iage) ^ 4) * slope
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_WH1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'
		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield equations                          *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim lage As Single
		Dim iage As Single
		Dim iht As Single

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age, years
		' iht    Total tree height in feet
		'------------------------------------------------------------------------*

		' Initialize variables

		iht = SIHeight
		iage = SIAge
		' Compute site index

		site = 2500.0 * ((SIHeight - 4.5) * (0.1394 + 0.0137 * iage + 0.00007 * iage ^ 2) /
					(iage ^ 2 - (SIHeight - 4.5) * (-1.7307 - 0.0616 * iage + 0.00192 * iage ^ 2))) + 4.5
		' Rounded with the same +0.49 rule as the other equations.
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_WH2(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)
		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield equations                          *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim regcoeff1 As Double
		Dim regcoeff2 As Double
		Dim iht As Integer
		Dim iage As Single

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'-------------------------------------------------------------------------
		' iage        Breast height age, years
		' iht         Total tree height in feet
		' regcoeff1,
		' regcoeff2   Regression coefficient
		'------------------------------------------------------------------------*

		' Initialize variables

		iht = SIHeight
		iage = SIAge
		' Compute site index

		regcoeff1 = -0.5004715 + 1.082291 * Math.Log(iage) - 0.2674 * Math.Log(iage) ^ 2 +
					0.00000835597 * Math.Log(iage) ^ 8 - 0.00000000775152 * Math.Log(iage) ^ 12 +
					7.14255E-27 * Math.Log(iage) ^ 36
		regcoeff2 = 0.36217 + 1.1492 * Math.Log(iage) - 0.005618 * Math.Log(iage) ^ 3 -
					0.00000726755 * Math.Log(iage) ^ 7 + 1.70819E-16 * Math.Log(iage) ^ 22 -
					2.48279E-22 * Math.Log(iage) ^ 30
		' Same form as SI_SS1, with base 87.7: a tree whose height above 4.5 ft equals
		' e^regcoeff2 gets 87.7 before rounding.
		site = 87.7 - Math.Exp(regcoeff1) * Math.Exp(regcoeff2) + Math.Exp(regcoeff1) * (iht - 4.5)
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_WL2(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)
		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age.                   *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield curves                             *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim iht As Integer
		Dim iage As Single

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage   Breast height age, years
		' iht    Total tree height in feet
		' site   Site index
		'------------------------------------------------------------------------*

		' Initialize variables

		iht = SIHeight
		iage = SIAge
		' Compute site index

		site = 69.0 + (-0.8019 + 17.06 / iage + 0.4268 * Math.Log(iage) - 0.00009635 * iage ^ 2) *
			   (iht - 4.5 - 127.8 * (1.0# - Math.Exp(-0.01655 * iage)) ^ 1.196)
		' A tree whose iht - 4.5 equals the 127.8 curve term for its age scores 69.0 before
		' the +0.49.
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_WRC1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)
		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index given height and age for Western Red*
		'           Cedar in feet, using Harnden's models (1987). Equations should
		'           be used with caution for trees with total heights less than
		'           50 feet or one and one-half the age of the tree.
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX
		'------------------------------------------------------------------------*
		'  CALLS: none
		'------------------------------------------------------------------------*
		'  METHOD: Combined growth and yield equations
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim isi As Single
		Dim iHEmeters As Single
		Dim iht As Single
		Dim iage As Single

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage      Breast height age, years
		' iHEmeters Adjusted total height in meters
		' iht       Total tree height in feet
		' iHEmeters Total tree height in meters
		' site      Site index
		'------------------------------------------------------------------------*
		' Initialize variables

		iht = SIHeight
		iage = SIAge
		' CInt makes this a whole number of meters: 100 ft / 3.28 = 30.49 gives 30.
		iHEmeters = CInt(iht / 3.28)
		' Only heights over 50 m are adjusted, and the result is rounded to whole meters
		' again: 51 m at age 100 gives 51 * 1.19036 = 60.7, stored as 61.
		If iHEmeters > 50 Then
			' Adjust total height in meters

			iHEmeters = CInt(iHEmeters + 0.2379545 * iHEmeters - 0.000475909 * iage * iHEmeters)

		End If

		' Compute site index

		site = 8202.099737532808 * (((iHEmeters) - 1.3) *
			 (0.05027 + 0.01411 * iage + 0.000097667 * iage * iage) /
			  (iage * iage - (iHEmeters - 1.3) * (-3.11785 - 0.02465 * iage + 0.00174 * iage * iage))) + 4.5
		' The value is rounded with the same +0.49 rule.
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

	Private Sub SI_WWP1(SISpecies As Integer, SIAge As Integer, SIHeight As Integer, ByRef CalcSI As Integer)

		'------------------------------------------------------------------------*
		'  PURPOSE: Computes site index of western white pine from Workman      *
		'           (1970).                                                     *
		'------------------------------------------------------------------------*
		'  CALLED FROM: CALC_SITE_INDEX                                         *
		'------------------------------------------------------------------------*
		'  CALLS: none                                                          *
		'------------------------------------------------------------------------*

		'------------------------------------------------------------------------*
		'  DECLARED VARIABLES
		'------------------------------------------------------------------------*
		Dim site As Double
		Dim temp1 As Double
		Dim iht As Integer
		Dim iage As Single

		'------------------------------------------------------------------------*
		'  VARIABLE DEFINITIONS (alphabetically)
		'------------------------------------------------------------------------*
		' iage    Breast height age, years
		' iht     Total tree height in feet
		'------------------------------------------------------------------------*

		iht = SIHeight
		iage = SIAge
		' At age 50 temp1 is 0, so site equals the height: a 50-year-old tree of 70 ft scores
		' 70.
		temp1 = Math.Log(iage) - Math.Log(50.0#)
		site = Math.Exp(-2.6088 * temp1 - 0.71556 * temp1 ^ 2) * iht ^ (1.0# + 0.4084 * temp1 + 0.138199 * temp1 ^ 2)
		site = site + 0.49
		CalcSI = CInt(site)

	End Sub

End Module
