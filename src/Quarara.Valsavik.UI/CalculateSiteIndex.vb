' Computes a site index for each measurement period of the current plot and writes it back to the
' plot as the CalcSiteIndex measurement. Process reads the site-index species, age and total
' height recorded for each survey date. It asks the processor for that species' merchantability
' specifications and uses their Site_Index_Equation text to pick one of the private equation
' functions. Most equations are closed-form formulas, while SI_ALEX, SI_Meyer and SI_NC128 read
' table rows through an OleDb connection string taken from the controller. Equation errors and
' unknown equation names are reported as messages and leave 0 as the stored value, whereas
' failures to load specifications or to save the plot stop the step by throwing.
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Plot
Imports Quarara.Business.Valsavik.ProcessStep

Public Class CalculateSiteIndex
    Inherits ProcessingStepBase


#Region "Constructors"

    ''' <summary>
    ''' Holds no state of its own; the controller and processor go straight to the
    ''' ProcessingStepBase constructor.
    ''' </summary>
    Public Sub New(controller As Quarara.Core.UI.IModuleController, processor As IProcessor)
        MyBase.New(controller, processor)
    End Sub

#End Region


#Region "Public Overloads Properties"

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Calculate Site Index"
        End Get
    End Property

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Calculate site index for specified plot(s)."
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            Return 7
        End Get
    End Property

#End Region


#Region "Public Overloads Methods"

    Public Overrides Sub Process()
        MyBase.Process()

        ' Sets one progress item per measurement period. IncrementProcessedItemCount advances
        ' through this count at the end of each pass, so a cancel leaves the processed count short
        ' of the total.
        SetItemCount(CurrentPlot.Measurements.Keys.Count)

        OnStepProcessing()

        ' Keys are survey dates held as Integer. Each period is handled on its own, and Save is
        ' called for it before the next key is read.
        For Each SurveyDate As Integer In CurrentPlot.Measurements.Keys

            ' Cancellation is checked only at the start of a period, so a period already under way
            ' still reaches its save. After Exit For, ClearProcessingDetail still runs.
            If Processor.ProcessingCanceled Then
                Exit For
            End If

            ' These are reset on every pass, so a period whose equation fails or is unknown stores
            ' 0 rather than the previous period's value.
            Dim SISpecies As Short = 0
            Dim SIAge As Short = 0
            Dim SIHeight As Short = 0
            Dim SIResult As Integer = 0

            OnStepProcessing("Measurement Period")

            ' Age and height arrive as Short and are widened to Integer when handed to the
            ' equation functions, so no value above 32767 can reach them.
            SISpecies = CurrentPlot.GetSiteIndexSpeciesForPeriod(SurveyDate)
            SIAge = CurrentPlot.GetSiteIndexAgeForPeriod(SurveyDate)
            SIHeight = CurrentPlot.GetSiteIndexTotalHeightForPeriod(SurveyDate)

            Dim SISpec As ISpeciesMerchSpecs = Nothing

            ' A failure here ends the whole step: the exception is rewrapped with the species and
            ' plot number and rethrown. Equation errors further down are only reported.
            Try
                SISpec = Processor.GetSpeciesMerchantabilitySpecifications(SISpecies)
            Catch ex As Exception
                Dim Message As String = String.Format(
                    "{0}Unable to get Species Merchantability Specifications for SI species: {1} on plot {2}.{4}{0}{0}{3}",
                    Space(3),
                    SISpecies,
                    CurrentPlot.PlotNumber,
                    ex.Message,
                    Environment.NewLine
                )
                ' Only the text of the original exception survives; its type and stack trace are
                ' not attached to the new Exception.
                Throw New Exception(Message)
            End Try


            ' A missing specification or species 0 skips every equation and stores 0, so such
            ' periods still get a CalcSiteIndex entry.
            If SISpec IsNot Nothing AndAlso Not SISpecies.Equals(0) Then
                Try

                    ' UCase makes the match case-insensitive, so "si_df1" selects SI_DF1. SI_WP1
                    ' dispatches to SI_WWP1 and SI_BARRETT_PNW232 to SI_Barrett. SI_DF is the one
                    ' call that also gets the plot's habitat type, and SI_Meyer the one called
                    ' without the species code.
                    Select Case UCase(SISpec.Site_Index_Equation)
                        Case "SI_NC128"
                            SIResult = SI_NC128(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_MEYER"
                            SIResult = SI_Meyer(Me.Controller, SIAge, SIHeight)
                        Case "SI_MINOR"
                            SIResult = SI_Minor(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_EDMIN"
                            SIResult = SI_EDMIN(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_ALEX"
                            SIResult = SI_ALEX(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_JONES"
                            SIResult = SI_JONES(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_BRICKELL"
                            SIResult = SI_Brickell(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_NF1"
                            SIResult = SI_NF1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_BARRETT_PNW232"
                            SIResult = SI_Barrett(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_SMITH"
                            SIResult = SI_Smith(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_ASP1"
                            SIResult = SI_ASP1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_DF"
                            SIResult = SI_DF(Me.Controller, SISpecies, SIAge, SIHeight, CurrentPlot.HabitatType)
                        Case "SI_DF1"
                            SIResult = SI_DF1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_DF3"
                            SIResult = SI_DF3(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_DF4"
                            SIResult = SI_DF4(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_DF6"
                            SIResult = SI_DF6(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_DF7"
                            SIResult = SI_DF7(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_ES1"
                            SIResult = SI_ES1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_ES2"
                            SIResult = SI_ES2(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_GF1"
                            SIResult = SI_GF1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_LP1"
                            SIResult = SI_LP1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_PP1"
                            SIResult = SI_PP1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_PP2"
                            SIResult = SI_PP2(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_PP3"
                            SIResult = SI_PP3(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_RA1"
                            SIResult = SI_RA1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_SS1"
                            SIResult = SI_SS1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_WH1"
                            SIResult = SI_WH1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_WH2"
                            SIResult = SI_WH2(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_WL1"
                            SIResult = SI_WL1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_WL2"
                            SIResult = SI_WL2(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_WP1"
                            SIResult = SI_WWP1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case "SI_WRC1"
                            SIResult = SI_WRC1(Me.Controller, SISpecies, SIAge, SIHeight)
                        Case Else
                            ' An unknown name is reported but not thrown. SIResult keeps the 0 set
                            ' at the top of the pass, and that 0 is saved.
                            OnStepProcessing(ProcessEventArgsMessage.Show, String.Format("Unknown Site Index Equation {0} specified for SI species {1} in {2} on plot {3}", SISpec.Site_Index_Equation, SISpecies, SurveyDate, CurrentPlot.PlotNumber))
                    End Select

                Catch ex As Exception
                    ' Any exception an equation raises lands here and becomes a message. This
                    ' includes the ArgumentException for age 0, a missing NC128 species, a failed
                    ' controller cast, and the OverflowException thrown when a formula yields an
                    ' infinite or NaN value. The period then stores 0 and the loop goes on.
                    OnStepProcessing(ProcessEventArgsMessage.Show, String.Format("Site Index Equation {0} specified for SI species {1} in {2} on plot {3} resulted in the following error:{4}{5}", SISpec.Site_Index_Equation, SISpecies, SurveyDate, CurrentPlot.PlotNumber, Environment.NewLine, ex.Message))
                End Try
            Else
                SIResult = 0
            End If


            Try
                ' The value is written as text, and Save is called inside the loop, once per
                ' period, rather than once after all periods.
                CurrentPlot.ChangeMeasurement(SurveyDate, "CalcSiteIndex", SIResult.ToString)
                CurrentPlot.Save()
            Catch ex As Exception
                ' A change or save failure stops the step. As with the specification lookup, only
                ' ex.Message is kept in the new exception.
                Dim Msg As String = String.Format("{0}Unable to change CalcSiteIndex value.{2}{0}{0}{1}", Space(3), ex.Message, Environment.NewLine)

                Throw New Exception(Msg)
            End Try

            ' Reached only when the period's save succeeded, since the two rethrows above leave
            ' the method.
            IncrementProcessedItemCount()

        Next

        ' Runs after a normal finish and after a cancel, but not when one of the rethrown
        ' exceptions leaves the method.
        ClearProcessingDetail()

    End Sub


#End Region


#Region "Private"

    ''' <summary>
    ''' Interpolates site index from the SiteIndexAlexander table within one age class. The first
    ''' query finds the lowest tabulated height at or above the measured height, and the second
    ''' fetches the row just below it (HeightRow - 1). Site index is then interpolated linearly on
    ''' height between the two. Example: upper row height 60 with SI 70, lower row height 50 with SI
    ''' 60, and measured height 55 give weight 0.5 and SI 60 + 10 * 0.5 = 65.
    ''' </summary>
    Private Function SI_ALEX(ByVal controller As Quarara.Core.UI.IModuleController, ByVal SISpecies As Integer, ByVal SIAge As Integer, ByVal SIHeight As Integer) As Integer
        '''''' THIS ONLY WORKS FOR LP
        Dim SI As Integer = 0

        Dim AgeClass As Integer
        Dim HeightRow As Integer
        Dim SICol1 As Integer
        Dim HeightCol1 As New Single
        Dim HeightCol2 As New Single
        Dim HeightTotal1 As Single = 0
        Dim SITotal1 As New Single
        Dim heightrange As Single
        Dim heightinterval As Single

        If SIAge > 0 Then
            ' SIAge / 10 is floating division, and assigning it to Integer rounds halves to even:
            ' age 45 gives class 4, age 47 gives 5 and age 55 gives 6. SI_Meyer instead truncates
            ' with the integer division operator.
            AgeClass = SIAge / 10
        Else
            ' A zero or negative age returns 0 without opening a connection.
            Return SI
        End If
        ' Age 295 already rounds to class 30, and anything above 30 is clamped, so every age from
        ' 295 up uses class 30.
        If AgeClass > 30 Then AgeClass = 30


        ' The controller must implement IVALSAVIKController; otherwise the cast throws
        ' InvalidCastException, which Process reports as an equation error.
        Using cn As New OleDb.OleDbConnection(CType(controller, Quarara.Valsavik.UI.IVALSAVIKController).DBConnectionString)

            cn.Open()

            Using cmd As OleDb.OleDbCommand = cn.CreateCommand

                cmd.CommandType = CommandType.Text
                ' Ordering by Height ascending and stopping after the first row picks the smallest
                ' tabulated height that is not below the measured height.
                cmd.CommandText = "Select * from SiteIndexAlexander Where    AgeClass = ? and Height >= ? Order by Height"
                cmd.Parameters.AddWithValue("@AgeClass", AgeClass)
                cmd.Parameters.AddWithValue("@Height", SIHeight)

                Dim bHasData As Boolean = False
                Using dr As OleDb.OleDbDataReader = cmd.ExecuteReader

                    If dr.HasRows Then

                        Do While dr.Read
                            If dr.Item("HeightRow") IsNot "" Then _
                                HeightRow = dr.Item("HeightRow")
                            If dr.Item("SiteIndex") IsNot "" Then _
                                SITotal1 = dr.Item("SiteIndex")
                            If dr.Item("Height") IsNot "" Then _
                                HeightCol1 = dr.Item("Height")

                            ' Only the first row is needed; the rest of the result set is left
                            ' unread.
                            Exit Do

                        Loop

                    End If
                End Using

            End Using

            ' HeightRow stays 0 when no row reached the measured height, so every value stays 0
            ' and the result is 0. At HeightRow 1 there is no lower row: HeightCol2 and
            ' HeightTotal1 stay 0 and the interpolation runs from the origin. Example: table
            ' height 20 with SI 30 and measured height 10 give 30 * 10 / 20 = 15.
            If HeightRow > 1 Then

                SICol1 = HeightRow - 1
                Using cmd As OleDb.OleDbCommand = cn.CreateCommand

                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = "Select * from SiteIndexAlexander Where  AgeClass = ? and HeightRow =  ? Order by Height"
                    cmd.Parameters.AddWithValue("@AgeClass", AgeClass)
                    cmd.Parameters.AddWithValue("@HeightRow", SICol1)

                    Using dr As OleDb.OleDbDataReader = cmd.ExecuteReader()

                        If dr.HasRows Then

                            ' When several rows share that HeightRow, each pass overwrites the
                            ' values, so the last row read wins.
                            Do While dr.Read

                                If dr.Item("SiteIndex") IsNot "" Then
                                    HeightTotal1 = dr.Item("SiteIndex")
                                End If
                                If dr.Item("Height") IsNot "" Then
                                    HeightCol2 = dr.Item("Height")
                                End If

                            Loop
                        End If

                    End Using

                End Using
            End If

        End Using

        ' A zero or negative height span, including the no-data case, sets the weight to 0, so the
        ' result falls back to the lower row's site index.
        heightrange = HeightCol1 - HeightCol2
        If heightrange > 0 Then
            heightinterval = (SIHeight - HeightCol2) / heightrange
        Else
            heightinterval = 0
        End If

        ' The Single result is assigned to an Integer, which rounds to the nearest whole number
        ' with halves going to even.
        SI = HeightTotal1 + ((SITotal1 - HeightTotal1) * heightinterval)

        Return SI

    End Function

    ''' <summary>
    ''' Closed-form equation. An age slope (1.198632 - 0.00283073*age + 8.44441/age) multiplies the
    ''' height above 4.5 and also scales a growth curve in age that is subtracted from 100.43. Age 0
    ''' is rejected first because 8.44441 / SIAge would divide by zero. Math.Round uses its default
    ''' half-to-even rule, so 62.5 gives 62 and 63.5 gives 64.
    ''' </summary>
    Private Function SI_Barrett(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SI As Integer = Math.Round((100.43 - (((1.198632 - (0.00283073 * SIAge)) + (8.44441 / SIAge)) * (128.8952205 * ((1.0 - Math.Exp((-0.016959 * SIAge))) ^ 1.23114))) + (((1.198632 - (0.00283073 * SIAge)) + (8.44441 / SIAge)) * (SIHeight - 4.5))))

        Return SI

    End Function

    Private Function SI_Brickell(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        ''''Brickle -- Continuation  
        Dim SI As Integer = 0

        ' Age 0 throws here, before any branch, so the age tests inside the branches only ever see
        ' non-zero values.
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SpeciesCode As Integer = SISpecies
        Dim nb, na, BX9, BX8, BX7, Ht, Age2, Age1, BX4, BX2, B0, BX1, BX3, BX5 As Double
        Dim BX6 As Single
        Dim C1 As Double
        Dim C2 As Single
        Dim X4, X2, X1, X3, X5 As Double
        Dim X6, X7, SIValue As Single

        ' Branches are chosen by numeric species code. A code with no Case branch returns 0
        ' because SIValue starts at 0.
        Select Case SpeciesCode
            Case 119
                B0 = 0.37504453
                BX1 = 0.92503
                BX2 = -0.0207959
                BX3 = -2.4881068
            Case 122
                B0 = 0
            ' Each polynomial term in this branch is written as a difference from its value at age
            ' 100, so every X term is 0 at age 100 and the result reduces to C1 + C2 * height.
            ' Example: age 100 and height 80 give 1.029546 + 0.6297251 * 80 ≈ 51.41, stored as 51.
            Case 108
                SIAge = SIAge
                ' Negative ages and non-positive heights return 0 before Math.Log is reached.
                If Not SIAge > 0 Then
                    X7 = 0
                    SIValue = 0
                    SI = SIValue
                    Return SI
                End If
                ' Ages above 200 are evaluated as 200.
                If SIAge > 200 Then SIAge = 200
                If Not SIHeight > 0 Then
                    X7 = 0
                    SIValue = 0
                    SI = SIValue
                    Return SI
                End If

                Age2 = Age1 - 125
                BX1 = 18.310745
                BX2 = -0.0021973907000000003
                BX3 = 0.0000061670435
                BX4 = -64.32135
                BX5 = 9528.3711
                BX6 = -34848.29
                C1 = 1.029546
                C2 = 0.6297251

                X1 = BX1 * (Math.Log(SIAge) - Math.Log(100))
                X2 = BX2 * (SIAge ^ 2 - 10000)
                X3 = BX3 * (SIAge ^ 3 - 1000000.0)
                X4 = BX4 * (SIHeight / SIAge - SIHeight / 100)
                X5 = BX5 * (SIHeight / SIAge ^ 2 - SIHeight / 10000)
                X6 = BX6 * (SIHeight / SIAge ^ 2.5 - SIHeight / 100000)
                X7 = SIHeight + X1 + X2 + X3 + X4 + X5 + X6
                SIValue = C1 + C2 * X7
            Case 73
                BX1 = 21.036
                SIValue = 0.37956 * SIHeight * Math.Exp(48.4372 / SIAge)
                SIValue = 0
            Case 93
                BX1 = 10.717283
                BX2 = 0.0046314777
                BX3 = 0.74471147
                BX4 = -26413.763000000003
                BX5 = -0.04281982300000001
                BX6 = -0.0047812056
                BX7 = 0.0000049254336
                BX8 = 0.00000021975906
                BX9 = 5.1675949
                na = -0.000000014349139
                nb = -9.481014

                X1 = Math.Log(SIAge) - Math.Log(50)
                X2 = 10 ^ 10 / SIAge ^ 5 - 32
                X3 = SIHeight * (10 ^ 4 / SIAge ^ 2 - 4)
                X4 = SIHeight * ((SIAge ^ -2.5) - 0.000056568542494923805)

        End Select

        ' Assigning the Single to an Integer rounds to nearest with halves to even.
        SI = SIValue

        Return SI

    End Function

    ''' <summary>
    ''' Scales the measured height by the ratio of a fixed height-over-age curve at age 100 to the
    ''' same curve at the measured age. The value 54.3 is the table entry at index 11, which is age
    ''' 100, and the curve is interpolated linearly between decades. Example: age 45 lies between
    ''' table(5) = 36.4 and table(6) = 40.3, giving about 38.35; height 50 then gives 54.3 * 50 /
    ''' 38.35 ≈ 70.8, rounded to 71.
    ''' </summary>
    Private Function SI_EDMIN(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        Dim SI As Integer = 0
        'EDMIN
        Dim x1 As Single
        Dim table As Single()
        ' ReDim 25 gives indices 0 through 25. Index 0 is never filled, and index r holds the
        ' curve value for age (r - 1) * 10.
        ReDim table(25)

        table(1) = 4.5
        table(2) = 15.0
        table(3) = 25.5
        table(4) = 31.8
        table(5) = 36.4
        table(6) = 40.3
        table(7) = 43.7
        table(8) = 46.7
        table(9) = 49.5
        table(10) = 52.0
        table(11) = 54.3
        table(12) = 56.4
        table(13) = 58.4
        table(14) = 60.2
        table(15) = 61.8
        table(16) = 63.2
        table(17) = 64.4
        table(18) = 65.4
        table(19) = 66.2
        table(20) = 66.8
        table(21) = 67.2
        table(22) = 67.5
        table(23) = 67.7
        table(24) = 67.8
        table(25) = 67.8

        Dim Age As Integer = SIAge
        Dim y1 As Double
        Dim w2 As Double
        Dim y As Double
        Dim y2 As Double
        x1 = CSng(Age + 0.001)
        ' Capping just above 230 keeps r2 at most 25, the last filled index. Older ages reuse the
        ' 230 to 240 segment, which is flat at 67.8.
        If x1 > 230.001 Then
            x1 = 230.001
        End If
        ' r1 is the table index of the decade at or below the age and r2 the next one; w2 and y2
        ' are those two decade ages.
        Dim r1 As Int16 = Fix(x1 / 10) + 1
        Dim r2 As Int16 = r1 + 1
        w2 = (r1 - 1) * 10
        y2 = w2 + 10

        ' Linear interpolation equal to (table(r1)*(y2 - x1) + table(r2)*(x1 - w2)) / 10, since w2
        ' - y2 is always -10.
        y = ((table(r1) * (x1 - y2)) - (table(r2) * (x1 - w2))) / (w2 - y2)
        ' At age 0 the divisor is table(1), about 4.5, so the result is roughly 12 times the
        ' height.
        y1 = (54.3 * SIHeight) / y
        SI = Math.Round(y1)

        Return SI
    End Function

    ''' <summary>
    ''' Adds a weighted sum of ten age terms to the measured height. Each C term is built to be 0 at
    ''' age 80: 100/80 = 1.25, ln 80 ≈ 4.382027, 80^5 = 3276800000, 80^3 = 512000 and sqrt 80 ≈
    ''' 8.944272. So at age 80 the result is the height itself; age 80 and height 70 give 70.
    ''' </summary>
    Private Function SI_JONES(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        Dim SI As Integer = 0

        Dim y1, x1 As Single

        Dim A1, A2 As Double
        Dim C As Single()
        Dim X As Single()

        ReDim C(10)
        ReDim X(10)

        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        X(1) = -8.781084
        X(2) = -5.182456
        X(3) = -40.26085
        X(4) = 1.8589038
        X(5) = 3.4567435E-12
        X(6) = -0.00000016454828
        X(7) = -11.64764
        X(8) = 0.00019235398
        X(9) = 0.0000000000000030310785
        X(10) = -0.0008425689


        SI = 0

        A1 = SIHeight
        Dim Age As Double = SIAge
        ' Ages above 160 are evaluated as 160.
        If Age > 160 Then Age = 160
        A2 = A1 * A1
        Dim Age2, Age3, LogAge As Double
        Dim AgeRatio As Double = 100 / Age
        Age2 = Age * Age
        Age3 = Age2 * Age
        LogAge = Math.Log(Age)
        C(1) = AgeRatio - 1.25
        C(2) = LogAge - 4.382027
        C(3) = A1 * ((LogAge / Age) - 0.05477533)
        C(4) = A1 * C(1)
        C(5) = A1 * ((Age2 * Age3) - 3276800000.0)
        C(6) = A1 * (Age3 - 512000)
        C(7) = A1 * ((1000 / Math.Exp((Age / 2))) ^ 2 - 1.804851E-29)
        C(8) = A2 * (Math.Sqrt(Age) - 8.944272)
        C(9) = A1 * C(5)
        C(10) = A2 * ((10000 / Age2) - 1.5625)
        ' x1 starts at the Single default of 0 and accumulates in single precision. C(9)
        ' multiplies height into C(5) again, so it carries height squared times the age-power
        ' term.
        For i = 1 To 10
            x1 = x1 + (X(i) * C(i))
        Next

        y1 = x1 + A1

        ' The Single sum is assigned to an Integer, rounding to nearest with halves to even.
        SI = y1

        Return SI
    End Function

    ''' <summary>
    ''' Interpolates between two rows of the SiteIndexMeyer table. The cubic in height for the
    ''' measured age class gives SIMeyerMax and the cubic for the next class gives SI. The result
    ''' moves from SIMeyerMax toward SI by one tenth of their difference per year past the start of
    ''' the decade. Example: age 45 uses classes 4 and 5 with diff 45 - 40 = 5, so the result lands
    ''' halfway between the two cubic values.
    ''' </summary>
    Private Function SI_Meyer(controller As Quarara.Core.UI.IModuleController, SIAge As Integer, SIHeight As Integer) As Integer
        'Meyer Equations
        'SI=AA+(BH)+(CH^2)+(DH^3)
        Dim S As Double
        Dim SIValue As Double
        Dim ADiffer As Double
        Dim AgeClass As Integer
        Dim AACoef, BBCoef, CCCoef, DDCoef, Heigth As Double
        Dim SI As Double
        Dim SIMeyerMax As Double

        Heigth = SIHeight
        Dim DBAge As String = ""
        Dim Site_Index As Integer = 0

        'Calculate Site Index
        If Not SIAge = 0 Then
            ' Truncated to whole decades. Age 45 is class 4 and age 47 is also class 4.
            AgeClass = SIAge \ 10
            If AgeClass > 30 Then AgeClass = 30

        Else
            ' Age 0 returns 0 without a database call; unlike most equations here it does not
            ' throw.
            Return 0

        End If

        Using cn As New OleDb.OleDbConnection(CType(controller, Quarara.Valsavik.UI.IVALSAVIKController).DBConnectionString)
            cn.Open()

            Using cmdMeyer As OleDb.OleDbCommand = cn.CreateCommand
                'get AACOef,BBCoef,CCCoef and DDCoef
                cmdMeyer.CommandType = CommandType.Text
                cmdMeyer.CommandText = "Select * from SiteIndexMeyer where AgeClass = ?"
                cmdMeyer.Parameters.AddWithValue("@AgeClass", AgeClass)

                Using drMeyer As OleDb.OleDbDataReader = cmdMeyer.ExecuteReader
                    If drMeyer.HasRows Then
                        Do While drMeyer.Read
                            ' An empty coefficient is replaced by -1.0. Values pass through CSng,
                            ' so coefficients carry only single precision even though they are
                            ' held in Double.
                            If Not String.IsNullOrEmpty(drMeyer.Item("AACoef").ToString) Then
                                AACoef = CSng(drMeyer.Item("AACoef"))
                            Else
                                AACoef = -1.0
                            End If
                            If Not String.IsNullOrEmpty(drMeyer.Item("BBCoef").ToString) Then
                                BBCoef = CSng(drMeyer.Item("BBCoef"))
                            Else
                                BBCoef = -1.0
                            End If
                            If Not String.IsNullOrEmpty(drMeyer.Item("CCCoef").ToString) Then
                                CCCoef = CSng(drMeyer.Item("CCCoef"))
                            Else
                                CCCoef = -1.0
                            End If
                            If Not String.IsNullOrEmpty(drMeyer.Item("DDCoef").ToString) Then
                                DDCoef = CSng(drMeyer.Item("DDCoef"))
                            Else
                                DDCoef = -1.0
                            End If
                            SIMeyerMax = AACoef + (BBCoef * Heigth) + (CCCoef * (Heigth ^ 2)) + (DDCoef * Heigth ^ 3)

                            'elseif for the next agerange for the same heigth and geather ADiffer
                            AgeClass = AgeClass + 1
                            ' At class 30 the next class is also 30, so both cubics match, ADiffer
                            ' is 0 and the result equals SIMeyerMax.
                            If AgeClass > 30 Then AgeClass = 30
                            'get next AACOef,BBCoef,CCCoef and DDCoef
                            Using cmdMeyerNext As OleDb.OleDbCommand = cn.CreateCommand
                                cmdMeyerNext.CommandType = CommandType.Text
                                cmdMeyerNext.CommandText = "Select * from SiteIndexMeyer where AgeClass = ?"
                                cmdMeyerNext.Parameters.AddWithValue("@AgeClass", AgeClass)
                                Using drMeyerNext As OleDb.OleDbDataReader = cmdMeyerNext.ExecuteReader
                                    If drMeyerNext.HasRows Then
                                        Do While drMeyerNext.Read
                                            If Not String.IsNullOrEmpty(drMeyerNext.Item("AACoef").ToString) Then
                                                AACoef = CSng(drMeyerNext.Item("AACoef"))
                                            Else
                                                AACoef = -1.0
                                            End If
                                            If Not String.IsNullOrEmpty(drMeyerNext.Item("BBCoef").ToString) Then
                                                BBCoef = CSng(drMeyerNext.Item("BBCoef"))
                                            Else
                                                BBCoef = -1.0
                                            End If
                                            If Not String.IsNullOrEmpty(drMeyerNext.Item("CCCoef").ToString) Then
                                                CCCoef = CSng(drMeyerNext.Item("CCCoef"))
                                            Else
                                                CCCoef = -1.0
                                            End If
                                            If Not String.IsNullOrEmpty(drMeyerNext.Item("DDCoef").ToString) Then
                                                DDCoef = CSng(drMeyerNext.Item("DDCoef"))
                                            Else
                                                DDCoef = -1.0
                                            End If
                                            ' The last row read for the next class wins. If that
                                            ' class has no row, SI stays 0 and ADiffer becomes
                                            ' SIMeyerMax / 10.
                                            SI = AACoef + (BBCoef * Heigth) + (CCCoef * (Heigth ^ 2)) + (DDCoef * Heigth ^ 3)
                                        Loop

                                    End If
                                End Using
                            End Using
                        Loop

                        ADiffer = (SIMeyerMax - SI) / 10
                        Dim diff As Int16
                        ' For ages below 300, diff runs from 0 to 9. At an exact decade it is 0
                        ' and the result is SIMeyerMax itself.
                        diff = SIAge - ((AgeClass - 1) * 10)
                        If diff = 0 Then
                            SIValue = 0
                        Else
                            SIValue = ADiffer * diff
                        End If
                        S = SIMeyerMax - SIValue
                        ' The Double is assigned to an Integer with half-to-even rounding.
                        ' Site_Index stays 0 when the age class has no table row.
                        Site_Index = S
                    End If
                End Using
            End Using
        End Using

        Return Site_Index
    End Function

    ''' <summary>
    ''' Numerator and denominator both use sqrt(age) - 10, which is 0 at age 100, so at that age the
    ''' result equals the height; age 100 and height 80 give 80. Math.Round rounds halves to even.
    ''' </summary>
    Private Function SI_Minor(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        Dim SI As Integer = Math.Round((SIHeight + (1.4003 * (Math.Sqrt(SIAge) - 10))) / (1 + (0.1559 * (Math.Sqrt(SIAge) - 10))))

        Return SI
    End Function

    ''' <summary>
    ''' Scales height by (0.9333 / (1 - e^(-0.0135*age)))^1.066. Age 0 makes that denominator 0, so
    ''' the factor is infinite, the conversion to Integer throws OverflowException, and Process
    ''' reports it.
    ''' </summary>
    Private Function SI_Smith(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        Dim SI As Integer = Math.Round((SIHeight * ((0.9333 / (1 - (Math.Exp((-0.0135 * SIAge))))) ^ 1.066)))

        Return SI
    End Function

    ''' <summary>
    ''' Reads five regression coefficients for the species from SiteIndexNC128 and evaluates (4.5 +
    ''' a*H^b) * (1 - e^(c*age))^(d*H^e). An empty column becomes -1.0. When several rows match,
    ''' each one overwrites SI and the last row read is returned.
    ''' </summary>
    Private Function SI_NC128(ByVal controller As Quarara.Core.UI.IModuleController, ByVal SISpecies As Integer, ByVal SIAge As Integer, ByVal SIHeight As Integer) As Integer
        'SI NC128
        Dim SI As Integer = 0
        Dim A As Double
        A = 0

        Using cn As New OleDb.OleDbConnection(CType(controller, Quarara.Valsavik.UI.IVALSAVIKController).DBConnectionString)
            cn.Open()
            Using cmdNC128 As OleDb.OleDbCommand = cn.CreateCommand
                cmdNC128.CommandType = CommandType.Text
                cmdNC128.CommandText = "Select * from SiteIndexNC128 where SpeciesCode = ?"
                cmdNC128.Parameters.AddWithValue("@SpeciesCode", SISpecies)
                Using drNC128 As OleDb.OleDbDataReader = cmdNC128.ExecuteReader
                    If drNC128.HasRows Then
                        Do While drNC128.Read
                            Dim a1 As Double
                            If Not String.IsNullOrEmpty(drNC128.Item("RegressionCoeffA").ToString) Then
                                a1 = CSng(drNC128.Item("RegressionCoeffA"))
                            Else
                                a1 = -1.0
                            End If
                            Dim b1 As Double
                            If Not String.IsNullOrEmpty(drNC128.Item("RegressionCoeffB").ToString) Then
                                b1 = CSng(drNC128.Item("RegressionCoeffB"))
                            Else
                                b1 = -1.0
                            End If
                            Dim c1 As Double
                            If Not String.IsNullOrEmpty(drNC128.Item("RegressionCoeffC").ToString) Then
                                c1 = CSng(drNC128.Item("RegressionCoeffC"))
                            Else
                                c1 = -1.0
                            End If
                            Dim d1 As Double
                            If Not String.IsNullOrEmpty(drNC128.Item("RegressionCoeffD").ToString) Then
                                d1 = CSng(drNC128.Item("RegressionCoeffD"))
                            Else
                                d1 = -1.0
                            End If
                            Dim e1 As Double
                            If Not String.IsNullOrEmpty(drNC128.Item("RegressionCoeffE").ToString) Then
                                e1 = CSng(drNC128.Item("RegressionCoeffE"))
                            Else
                                e1 = -1.0
                            End If
                            ' Math.E ^ (c1 * SIAge) is e raised to that power. Assigning the
                            ' Double A to the Integer SI rounds halves to even.
                            A = (4.5 + (a1 * (SIHeight ^ b1))) * ((1 - (Math.E ^ (c1 * SIAge))) ^ (d1 * (SIHeight ^ e1)))
                            SI = A
                        Loop
                    Else
                        ' A species with no row throws. Process catches the exception, reports its
                        ' message and stores 0 for the period.
                        Throw New Exception(String.Format("Species {0} is not in Site Index NC128 list.", SISpecies))
                    End If
                End Using
            End Using
        End Using

        Return SI
    End Function

    '''''' THIS ONLY WORKS FOR LP
    Private Function SI_NF1(ByVal controller As Quarara.Core.UI.IModuleController, ByVal SISpecies As Integer, ByVal SIAge As Integer, ByVal SIHeight As Integer) As Integer
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        'Equations from excel spreadsheet
        Dim SI As Integer = 0
        Dim DBH As Integer = SIHeight
        Dim Age As Single = SIAge
        Dim a, b, c, obj As Double

        ' The formula switches at age 100. At exactly 100 the first branch gives a = 4.5 and b =
        ' 1, so obj is the height itself; height 70 gives 70.49, stored as 70.
        If Age <= 100 Then
            a = 4.5 + (0.2145 * (100 - Age)) + (0.0089 * ((100 - Age) ^ 2.0))
            b = 1 + (0.00386 * (100 - Age)) + (1.2518 * ((100.0 - Age) ^ 5.0) / 10000000000.0)
            obj = a + (b * (DBH - 4.5))
        Else
            a = -62.755 + (672.5 * ((1 / Age) ^ 0.5))
            b = (0.9484 + (511116.49 * ((1 / Age) ^ 2)))
            c = -0.00144 + (0.1442 * (1 / Age))
            obj = a + b * (DBH - 4.5) + c * ((DBH - 4.5) ^ 2)
        End If

        ' Adding 0.49 before the Integer assignment, which rounds to nearest, raises any value
        ' whose fraction is above 0.01. So 62.3 becomes 62.79 and is stored as 63, while 62.005
        ' becomes 62.495 and stays 62. Most equations below use the same step.
        obj = obj + 0.49
        SI = obj

        Return SI

    End Function

    Private Function SI_ASP1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        Dim SI As Integer = 0

        Dim obj As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        ' Age 0 is not checked: 1 - e^0 is 0, raising 0 to the power -0.93972 gives infinity, and
        ' the final conversion throws OverflowException.
        obj = 4.5 + (0.48274 * (DBH - 4.5) * ((1 - (Math.Exp(-0.007719 * Age))) ^ -0.93972))

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_DF(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer, PlotHabitatType As Integer) As Integer
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SI As Integer = 0

        'Douglas-fir
        Dim obj As Double, DBH As Integer, Age As Single, sc As New Single, sm As Double

        DBH = SIHeight
        Age = SIAge

        Dim c1 As Integer = 0

        Dim m1 As Double = 0
        Dim m2 As Double = 0
        Dim m3 As Double = 0

        ' The habitat type sets three 0/1 flags: m1 for types up to 300, m2 for exactly 520 and m3
        ' for 530 and above. A type from 301 to 519 or from 521 to 529 sets none, so the divisor
        ' for sm is 0 and the final conversion throws, which Process reports as an equation error.
        If PlotHabitatType <= 300 Then
            m1 = 1
        End If

        If PlotHabitatType = 520 Then
            m2 = 1
        End If

        If PlotHabitatType >= 530 Then
            m3 = 1
        End If

        ' At most one flag is 1, so each bracketed coefficient sum picks a single value. For type
        ' 520 the height slope is 0.4305 and the height-over-age coefficient is 28.415.
        obj = 38.787 - (2.805 * (Math.Log(Age)) ^ 2) + (0.0216 * Age * Math.Log(Age)) + ((0.4948 * m1 + 0.4305 * m2 + 0.3964 * m3) * DBH) + ((25.315 * m1 + 28.415 * m2 + 30.008 * m3) * DBH / Age)

        obj = obj + 0.5

        sc = CInt(obj)

        ' sm is computed from obj after its +0.5. It then gets its own +0.5 before CInt, which
        ' rounds halves to even.
        sm = (obj + 10.753) / (0.74795 * m1 + 0.71465 * m2 + 0.69648 * m3)


        sm = sm + 0.5

        SI = CInt(CSng(sm))

        Return SI

    End Function

    Private Function SI_DF1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SI As Integer = 0

        Dim obj1 As Double, obj2 As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge


        ' DBH is an Integer, so DBH - 4.5 is never 0 and the Age^2 term cannot divide by zero.
        ' 2500 / obj1 is then offset by 5.
        obj1 = (((Age ^ 2) / (DBH - 4.5)) + 0.954038 - 0.0558178 * Age + 0.000733819 * Age ^ 2) / (0.109757 + 0.00792236 * Age + 0.000197693 * Age ^ 2)
        obj2 = (2500 / obj1) + 5

        obj2 = obj2 + 0.49

        SI = obj2

        Return SI

    End Function

    Private Function SI_DF3(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SI As Integer = 0

        'Inland British Columbia
        Dim obj As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        ' Equivalent to 57.3 + slope(age) * (height - 4.5 - 114.6*(1 - e^(-0.01462 age))^1.179).
        ' The result moves away from 57.3 in proportion to how far the height sits from that age
        ' curve.
        obj = 57.3 + ((7.06 + 0.02275 * Age - 1.858 * Math.Log(Age) + 5.496 / Age ^ 2) * (DBH - 4.5 - 114.6 * (1 - Math.Exp(-0.01462 * Age)) ^ 1.179))

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_DF4(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer

        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SI As Integer = 0

        'Washington

        Dim obj As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        ' Rearranges to 84.47 + k * (height - 4.5 - e^(...)), where k = 0.52032 - 0.0013194*age +
        ' 27.2823/age appears twice. The 27.2823/age term is why age 0 is rejected above.
        obj = 84.47 - (Math.Exp(-0.37496 + 1.36164 * Math.Log(Age) - 0.00243434 * Math.Log(Age) ^ 4) * (0.52032 - 0.0013194 * Age + 27.2823 / Age)) + ((DBH - 4.5) * (0.52032 - 0.0013194 * Age + 27.2823 / Age))

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_DF6(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer

        Dim SI As Integer = 0

        'Montana
        Dim DBH As Integer, Age As Single, obj As Double, obj1 As Double, obj2 As Double

        DBH = SIHeight
        Age = SIAge

        ' Switches at age 100. At exactly 100, obj1 is 0 and obj2 is 1, so the result is the
        ' height. The second branch runs only above 100, so Age - 100 is never 0 there.
        If Age <= 100 Then

            obj1 = 0.01006 * (100 - Age) ^ 2
            obj2 = 1 + (0.00549779 * (100.0 - Age)) + (1.4684E-14 * ((100.0 - Age) ^ 7))
            obj = 4.5 + obj1 + obj2 * (DBH - 4.5)

        Else
            obj = 4.5 + 7.6672 * Math.Exp(-0.95 * (100 / (Age - 100)) ^ 2) + (1 - 0.73095 * (Math.Log(Age) - 2) ^ 0.8) * (DBH - 4.5)

        End If

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_DF7(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SI As Integer = 0

        Dim obj As Double, DBH As Integer, Age As Single
        Dim DBH1 As Integer

        ' DBH1 is an Integer, so height - 4.5 is rounded half to even: height 70 gives 65.5,
        ' stored as 66, and height 71 gives 66.5, also stored as 66. The formula then adds 4.5
        ' back as a constant.
        DBH1 = SIHeight - 4.5
        DBH = DBH1
        Age = SIAge

        obj = 111.832 + (0.721 * DBH) - (28.2175 * Math.Log(Age)) - (731.551 / (Age * Age)) + (13.164 * DBH / Age) + 4.5

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_ES1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SI As Integer = 0

        'British Columbia
        Dim obj As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        ' Each age term is centred at age 50: 10000/2500 = 4, 50^2.5 ≈ 17677.67, 50^2.75 ≈
        ' 47007.54 and 100/50 = 2. So at age 50 the result is the height; age 50 and height 60
        ' give 60. Unlike most equations here, no 0.49 is added.
        obj = DBH + 0.3216 * DBH * ((10000 / (Age * Age)) - 4) - (9846.9 * DBH * ((Age ^ -2.5) - 0.000056568542494923805)) - (0.001225 * DBH * DBH * ((10000 / (Age * Age)) - 4)) + (1.0662 * (DBH ^ 3) * ((Age ^ -2.75) - (1 / 47007.53866357992))) - (0.0000000080895 * (DBH ^ 4) * ((100 / Age) - 2))

        SI = obj

        Return SI

    End Function

    Private Function SI_ES2(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        'Idaho and Montana
        Dim SI As Integer = 0
        Dim DBH As Integer, Age As Single, obj As Double, obj1 As Double, obj2 As Double

        DBH = SIHeight
        Age = SIAge
        obj1 = 0
        obj2 = 0

        ' The two branches meet at age 50, and each is linear in height. The first needs age at
        ' least 20 and the second needs age at most 300. Outside those ranges a negative base is
        ' raised to a fractional power, giving NaN, and the final conversion throws.
        If Age < 50 Then

            obj1 = 7.3214 - (0.08797 * (Age - 20.0) ^ 1.3)
            obj2 = 2.2366 - (0.43083 * (Age - 20.0) ^ 0.31)
        Else
            obj1 = -25.4094 + (0.00001477 * (300 - Age) ^ 2.6)
            obj2 = 0.7121 + (7.4576E-17 * (300 - Age) ^ 6.5)

        End If

        obj = obj1 + obj2 * DBH

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_GF1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer

        Dim SI As Integer = 0

        Dim DBH As Integer, Age As Single, obj1 As Double, obj2 As Double, obj As Double

        DBH = SIHeight
        Age = SIAge

        obj1 = 3.886 - (1.8017 * Math.Log(Age)) + (0.2105 * Math.Log(Age) ^ 2) - (0.0000002885 * Math.Log(Age) ^ 9) + (0.000000000000000001187 * Math.Log(Age) ^ 24)
        obj2 = -0.30935 + (1.2383 * Math.Log(Age)) + (0.001762 * Math.Log(Age) ^ 4) - (0.0000054 * Math.Log(Age) ^ 9) + (0.0000002046 * Math.Log(Age) ^ 11) - (0.000000000000404 * Math.Log(Age) ^ 18)

        ' Rearranges to 89.43 + e^obj1 * (height - 4.5 - e^obj2), so e^obj2 plays the part of a
        ' reference height above 4.5 for the age and e^obj1 the slope.
        obj = (DBH - 4.5) * Math.Exp(obj1) - (Math.Exp(obj1) * Math.Exp(obj2)) + 89.43

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_LP1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SI As Integer = 0

        Dim obj As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        ' Rearranges to 59.6 + k(age) * (height - 4.5 - 96.93 * (1 - e^(-0.01955 age))^1.216),
        ' where k holds the age terms 14.82/age and 5.212/age^2 that age 0 is rejected for.
        obj = 59.6 + (1.055 - 0.006344 * Age + 14.82 / Age - 5.212 / Age ^ 2) * (DBH - 4.5 - 96.93 * ((1 - (Math.Exp(-0.01955 * Age))) ^ 1.216))
        obj = obj + 0.49

        SI = obj

        Return SI
    End Function

    Private Function SI_PP1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SI As Integer = 0

        Dim obj, obj1, obj2, obj3 As Double
        Dim DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        obj1 = 4.5 + (Age * Age / (7.2259 + 0.43169 * Age + 0.0043237 * Age * Age))
        obj2 = 3.16634 - (0.03764 * Age) + (0.00015163 * Age * Age) - (40.18412 / Age) + (350.6763 / (Age * Age))
        obj3 = 63.099999999999994 - (obj2 * (obj1 - 4.5))

        ' Combined with obj3, this gives 67.6 + obj2 * (height - obj1). obj1 is a reference height
        ' for the age and obj2 the slope, so a height exactly on the reference curve yields 67.6
        ' before the 0.49 offset.
        obj = obj3 + obj2 * (DBH - 4.5) + 4.5

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_PP2(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SI As Integer = 0

        Dim obj As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        ' Same shape as SI_LP1 around base 59.6, with a log-age slope and its own growth curve.
        obj = 59.6 + (4.787 + 0.01254 * Age - 1.141 * Math.Log(Age) + 11.44 / Age ^ 2) * (DBH - 4.5 - 121.4 * ((1 - (Math.Exp(-0.01756 * Age))) ^ 1.483))

        obj = obj + 0.4

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_PP3(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SI As Integer = 0

        Dim obj As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        ' Uses the same age slope and growth curve as SI_Barrett, adds 4.5, and then rounds with
        ' the 0.49 offset and an Integer assignment instead of Math.Round.
        obj = 100.43 - (1.198632 - 0.00283073 * Age + 8.44441 / Age) * (128.89522 * ((1 - Math.Exp(-0.016959 * Age)) ^ 1.23114)) + ((1.198632 - 0.00283073 * Age + 8.44441 / Age) * (DBH - 4.5)) + 4.5

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_RA1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        If SIAge.Equals(0) Then Throw New ArgumentException("Site Index Age is 0(zero).", "SIAge")

        Dim SI As Integer = 0

        'Alternative Models for Plantation Growth and Site Index in Western Oregon
        Dim obj1, obj2, obj As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        ' obj1 is a cubic in age and obj2 a slope in age, and the result is obj1 + obj2 * height.
        ' The 3.522 * (1/age)^3 term is why age 0 is rejected.
        obj1 = 54.185 - (4.61694 * Age) + 0.11065 * (Age * Age) - 0.0007633 * (Age * Age * Age)
        obj2 = 1.25934 - 0.012989 * Age + 3.522 * ((1 / Age) ^ 3)

        obj = obj1 + obj2 * DBH

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_SS1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer

        Dim SI As Integer = 0

        Dim obj1, obj2, obj3 As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        obj1 = 6.396816 - (4.098921 * Math.Log(Age)) + 0.76287 * (Math.Log(Age) ^ 2) - 0.00244688 * (Math.Log(Age) ^ 5) + 0.000000244581 * (Math.Log(Age) ^ 10) - 2.02215E-22 * (Math.Log(Age) ^ 30)
        obj2 = -0.20505 + 1.4496 * Math.Log(Age) - 0.01781 * (Math.Log(Age) ^ 3) + 0.0000651975 * (Math.Log(Age) ^ 5) - 1.09559E-23 * (Math.Log(Age) ^ 30)

        ' Rearranges to 90.93 + e^obj1 * (height - 4.5 - e^obj2), the same shape as SI_GF1 with
        ' its own polynomials in ln(age).
        obj3 = 90.93 - (Math.Exp(obj1) * Math.Exp(obj2)) + (Math.Exp(obj1)) * (SIHeight - 4.5)

        obj3 = obj3 + 0.49

        SI = obj3

        Return SI
    End Function

    Private Function SI_WF1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        Dim SI As Integer = 0

        'white fir

        Dim obj1, obj2, obj As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        obj1 = 3.886 - (1.8017 * Math.Log(Age)) + 0.2105 * ((Math.Log(Age)) ^ 2) - 0.0000002885 * ((Math.Log(Age)) ^ 9) + 1.187E-18 * ((Math.Log(Age)) ^ 24)
        obj2 = -0.30935 + 1.2383 * Math.Log(Age) + 0.001762 * ((Math.Log(Age)) ^ 4) - 0.0000054 * ((Math.Log(Age)) ^ 9) + 0.0000002046 * ((Math.Log(Age)) ^ 11) - 0.000000000000404 * ((Math.Log(Age)) ^ 18)

        ' Evaluates the same expression as SI_GF1, written with extra parentheses.
        obj = ((DBH - 4.5) * Math.Exp(obj1)) - (Math.Exp(obj1) * Math.Exp(obj2)) + 89.43

        obj = obj + 0.49

        SI = obj

        Return SI
    End Function

    Private Function SI_WH1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        Dim SI As Integer = 0
        Dim obj, DBH As Double, Age As Single

        DBH = SIHeight
        Age = SIAge

        ' Ratio form: 2500 * h*a(age) / (age^2 - h*b(age)) + 4.5, with h = height - 4.5 and a, b
        ' quadratics in age.
        obj = 2500.0 * (((DBH - 4.5) * (0.1394 + 0.0137 * Age + 0.00007 * Age ^ 2)) / (Age ^ 2 - (DBH - 4.5) * (-1.7307 - 0.0616 * Age + 0.00192 * Age ^ 2))) + 4.5

        obj = obj + 0.49

        SI = obj


        Return SI

    End Function

    Private Function SI_WH2(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        Dim SI As Integer = 0


        'Herman C. Abbott southeast Alaska Alleman 1981
        Dim obj, obj1, obj2, DBH As Double, Age As Single

        DBH = SIHeight
        Age = SIAge
        obj1 = -0.5004715 + 1.082291 * Math.Log(Age) - 0.2674 * (Math.Log(Age) ^ 2) + 0.00000835597 * (Math.Log(Age) ^ 8) - 0.00000000775152 * (Math.Log(Age) ^ 12) + 7.14255E-27 * (Math.Log(Age) ^ 36)
        obj2 = 0.36217 + (1.1492 * Math.Log(Age)) - (0.005618 * Math.Log(Age) ^ 3) - (0.00000726755 * Math.Log(Age) ^ 7) + (1.70819E-16 * Math.Log(Age) ^ 22) - (2.48279E-22 * Math.Log(Age) ^ 30)
        ' Rearranges to 87.7 + e^obj1 * (height - 4.5 - e^obj2), the same shape as SI_GF1 and
        ' SI_SS1. DBH is a Double here, so the subtraction of 4.5 is not rounded first.
        obj = 87.7 - Math.Exp(obj1) * Math.Exp(obj2) + Math.Exp(obj1) * (DBH - 4.5)

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_WL1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer

        Dim SI As Integer = 0

        Dim obj1, obj2, obj As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        obj1 = 3.51412 - 0.125483 * Age + 0.0023559 * (Age ^ 2) - 0.00002028 * (Age ^ 3) + 0.000000064782 * (Age ^ 4)
        obj2 = 1.46897 * Age + 0.0092466 * (Age ^ 2) - 0.00023957 * (Age ^ 3) + 0.0000011122 * (Age ^ 4)
        ' Rearranges to 78.07 + obj1 * (height - 4.5 - obj2), with obj1 a quartic slope in age and
        ' obj2 a quartic reference height. There is no log or division, so age 0 stays finite:
        ' obj2 is 0 and the result is 78.07 + 3.51412 * (height - 4.5).
        obj = 78.07 + ((DBH - 4.5) * obj1) - (obj2 * obj1)

        obj = obj + 0.49

        SI = obj
        Return SI

    End Function

    Private Function SI_WL2(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        Dim SI As Integer = 0

        Dim obj As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        ' Shape 69 + k(age) * (height - 4.5 - 127.8*(1 - e^(-0.01655 age))^1.196). Because k
        ' contains 17.06/Age, age 0 leaves k undefined and the final conversion throws.
        obj = 69 + ((-0.8019 + 17.06 / Age + 0.4268 * Math.Log(Age) - 0.00009635 * Age ^ 2) * (DBH - 4.5 - 127.8 * ((1 - Math.Exp(-0.01655 * Age)) ^ 1.196)))

        obj = obj + 0.49

        SI = obj

        Return SI

    End Function

    Private Function SI_WRC1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        Dim SI As Integer = 0


        Dim DBHmet As Single, Age As Single, obj As Double, obj1 As Double

        DBHmet = SIHeight
        Age = SIAge

        ' The height is divided by 3.28 and rounded to a whole number with halves to even before
        ' use: height 100 gives 30.49, stored as 30.
        DBHmet = CInt(DBHmet / 3.28)


        ' Above 50, the rounded value is enlarged by 0.2379545 times itself, less an age-dependent
        ' share, and rounded again.
        If DBHmet > 50 Then
            DBHmet = CInt(DBHmet + 0.2379545 * DBHmet - 0.000475909 * Age * DBHmet)
        End If

        ' Same ratio form as SI_WH1 with its own coefficients and 1.3 in place of 4.5. The ratio
        ' is then scaled by 8202.0997... and 4.5 is added.
        obj1 = (((DBHmet - 1.3) * (0.05027 + 0.01411 * Age + 0.000097667 * Age * Age)) / (Age * Age - (DBHmet - 1.3) * (-3.11785 - 0.02465 * Age + 0.00174 * Age * Age)))
        obj = 8202.099737532808 * obj1 + 4.5

        obj = obj + 0.49

        SI = obj
        Return SI

    End Function

    Private Function SI_WWP1(controller As Quarara.Core.UI.IModuleController, SISpecies As Integer, SIAge As Integer, SIHeight As Integer) As Integer
        Dim SI As Integer = 0
        Dim obj1, obj2, obj As Double, DBH As Integer, Age As Single

        DBH = SIHeight
        Age = SIAge

        ' xa = ln(age/50) is 0 at age 50, giving obj1 = 0 and obj2 = 1, so the result is the
        ' height; age 50 and height 60 give 60.49, stored as 60. At other ages the height is
        ' raised to the power obj2 and scaled by e^obj1.
        Dim xa As Double = Math.Log(Age) - Math.Log(50)
        obj1 = -2.6088 * xa - 0.71556 * (xa ^ 2)
        obj2 = 1 + 0.4084 * xa + 0.138199 * (xa ^ 2)
        obj = Math.Exp(obj1) * DBH ^ obj2

        obj = obj + 0.49

        SI = obj
        Return SI
    End Function

#End Region


End Class
