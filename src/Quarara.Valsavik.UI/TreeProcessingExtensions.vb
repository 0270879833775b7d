' Extension methods on ITree turn the per-period string fields a tree stores into typed values,
' classify trees as live, harvest or mortality, and scale per-tree calculated values into per-acre
' plot summary figures. The field readers call GetMeasurementForPeriod or GetCalculationForPeriod
' with a field key. They treat an empty string, and for most fields "-1", as absent, and fall back
' to 0 or an Unknown enum member. The plot summary methods build on those readers: each multiplies
' a calculated value by the adjusted per-acre expansion, net volumes then deduct a percent defect,
' and growth methods difference two periods. The Change methods write values back as strings under
' the same keys the calculated readers use, so a later read for that period sees the new value.
Imports System.Runtime.CompilerServices
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Public Module TreeProcessingExtensions
    ''' <summary>
    ''' Class codes held in the TreeClass field, numbered as stored. Unknown (-1) is also what
    ''' GetClassForPeriod returns when the field is empty.
    ''' </summary>
    Public Enum TreeClassType
        Unknown = -1
        MortalityOld = 0
        LiveDesirable = 1
        LiveAcceptable = 2
        LiveRoughCull = 3
        LiveRottenCull = 4
        Harvest = 5
        MortalityThinned = 6
        MortalitySalvable = 7
        MortalityNonSalvable = 8
        Missed = 9
    End Enum

    ''' <summary>
    ''' History codes held in the TreeHistory field. After Live = 0 each member counts up by one, so
    ''' Harvest is 1 and OutsidePlot is 9. IsOnPlotInPeriod treats OutsidePlot as off the plot under
    ''' history tracking.
    ''' </summary>
    Public Enum TreeHistoryType
        Unknown = -1
        Live = 0
        Harvest
        MortalitySalvable
        MortalityNonSalvable
        Thinned
        Missed
        Missing
        MortalityOld
        HarvestOld
        OutsidePlot
    End Enum

    ''' <summary>
    ''' Result type of GetLifeStage. Here Unknown is 0 rather than -1. It is returned both for
    ''' unrecognised codes and for tracking types outside the three handled cases.
    ''' </summary>
    Public Enum TreeLifeStage
        Unknown = 0
        Live
        Harvest
        Mortality
        Ingrowth
        OldHarvestMortality
    End Enum

    ''' <summary>
    ''' Status codes held in the TreeStatus field. Cordwood through Harvest run from 1 to 5 and
    ''' OldMortalityHarvest jumps to 9. Stored values 6 to 8 still convert, but to unnamed members
    ''' that fall into no status code list.
    ''' </summary>
    Public Enum TreeStatusType
        Unknown = -1
        Cordwood = 1
        SawTimber
        Cull
        Mortality
        Harvest
        OldMortalityHarvest = 9
    End Enum

    ''' <summary>
    ''' Product categories, numbered 0 for Unknown and then 1 to 5 in declaration order from SawLog
    ''' to Snag.
    ''' </summary>
    Public Enum TreeProductType
        Unknown = 0
        SawLog
        PulpWood
        Chips
        CutLeave
        Snag
    End Enum

    ''' <summary>
    ''' Class codes that IsLive and GetLifeStage count as live. Missed is included. MortalityOld
    ''' appears in none of the class lists, so it yields TreeLifeStage.Unknown.
    ''' </summary>
    Private TreeClassLiveCodes As IList(Of TreeClassType) = New List(Of TreeClassType)({TreeClassType.LiveDesirable, TreeClassType.LiveAcceptable, TreeClassType.LiveRoughCull, TreeClassType.LiveRottenCull, TreeClassType.Missed})
    Private TreeClassHarvestCodes As IList(Of TreeClassType) = New List(Of TreeClassType)({TreeClassType.Harvest})
    ''' <summary>
    ''' Class mortality codes. A class of Harvest (5) is matched by the harvest list instead, and
    ''' Unknown (-1) from an empty field matches no list.
    ''' </summary>
    Private TreeClassMortalityCodes As IList(Of TreeClassType) = New List(Of TreeClassType)({TreeClassType.MortalityThinned, TreeClassType.MortalitySalvable, TreeClassType.MortalityNonSalvable})
    ''' <summary>
    ''' History codes counted as live, including Missed. Missing, MortalityOld, HarvestOld and
    ''' OutsidePlot appear in no history list, so GetLifeStage returns Unknown for them.
    ''' </summary>
    Private TreeHistoryLiveCodes As IList(Of TreeHistoryType) = New List(Of TreeHistoryType)({TreeHistoryType.Live, TreeHistoryType.Missed})
    Private TreeHistoryHarvestCodes As IList(Of TreeHistoryType) = New List(Of TreeHistoryType)({TreeHistoryType.Harvest})
    ''' <summary>
    ''' History mortality codes. Thinned counts as mortality here, just as MortalityThinned does
    ''' among the class codes.
    ''' </summary>
    Private TreeHistoryMortalityCodes As IList(Of TreeHistoryType) = New List(Of TreeHistoryType)({TreeHistoryType.MortalitySalvable, TreeHistoryType.MortalityNonSalvable, TreeHistoryType.Thinned})
    ''' <summary>
    ''' Status codes counted as live. Mortality (4) and Harvest (5) are excluded, and Unknown (-1)
    ''' from an empty field matches nothing.
    ''' </summary>
    Private TreeStatusLiveCodes As IList(Of TreeStatusType) = New List(Of TreeStatusType)({TreeStatusType.Cordwood, TreeStatusType.SawTimber, TreeStatusType.Cull})
    ''' <summary>
    ''' OldMortalityHarvest (9) sits in both this list and the status mortality list. GetLifeStage
    ''' tests the harvest list before the mortality list, so status 9 yields Harvest and
    ''' IsMotalityTreeInPeriod is never true for it.
    ''' </summary>
    Private TreeStatusHarvestCodes As IList(Of TreeStatusType) = New List(Of TreeStatusType)({TreeStatusType.Harvest, TreeStatusType.OldMortalityHarvest})
    Private TreeStatusMortalityCodes As IList(Of TreeStatusType) = New List(Of TreeStatusType)({TreeStatusType.Mortality, TreeStatusType.OldMortalityHarvest})

#Region "Get Measured Value - For Processing Only"
    ''' <summary>
    ''' Reads the raw IDBH field as an integer, giving 0 for an empty value or the literal "-1".
    ''' GetRealDBHForPeriod multiplies this by 0.1 to get real units. A non-numeric string makes
    ''' CType throw InvalidCastException. The field is fetched up to three times, once for each
    ''' check and once for the conversion.
    ''' </summary>
    <Extension()>
    Public Function GetMeasuredDBHForPeriod(tree As ITree, periodYear As Integer) As Integer
        Dim dbh As Integer = 0
        If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "IDBH")) = False AndAlso tree.GetMeasurementForPeriod(periodYear, "IDBH").Equals("-1") = False Then
            dbh = CType(tree.GetMeasurementForPeriod(periodYear, "IDBH"), Integer)
        End If
        Return dbh
    End Function

    ''' <summary>
    ''' Converts the stored integer DBH to real units by multiplying by 0.1 and rounding to one
    ''' decimal. For example, a stored 125 gives 12.5, and a missing or "-1" value gives 0. The
    ''' rounding uses Math.Round's Double overload, and the result narrows back to Single on return.
    ''' </summary>
    <Extension()>
    Public Function GetRealDBHForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim measured As Integer = tree.GetMeasuredDBHForPeriod(periodYear)
        Dim dbh As Single = measured * 0.1F
        Dim roundedDBH As Double = Math.Round(dbh, 1)
        Return roundedDBH
    End Function

    ''' <summary>
    ''' Board-foot defect as read from the field, with the same empty and "-1" handling as the DBH
    ''' reader. Unlike DBH, it is parsed straight to Single with no tenths scaling.
    ''' </summary>
    <Extension()>
    Public Function GetMeasuredBDFTDefectForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim defect As Single = 0
        If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "BDFTDefect")) = False AndAlso tree.GetMeasurementForPeriod(periodYear, "BDFTDefect").Equals("-1") = False Then
            defect = CType(tree.GetMeasurementForPeriod(periodYear, "BDFTDefect"), Single)
        End If
        Return defect
    End Function

    ''' <summary>
    ''' Cubic-foot counterpart of GetMeasuredBDFTDefectForPeriod, reading the CUFTDefect key.
    ''' </summary>
    <Extension()>
    Public Function GetMeasuredCUFTDefectForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim defect As Single = 0
        If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "CUFTDefect")) = False AndAlso tree.GetMeasurementForPeriod(periodYear, "CUFTDefect").Equals("-1") = False Then
            defect = CType(tree.GetMeasurementForPeriod(periodYear, "CUFTDefect"), Single)
        End If
        Return defect
    End Function

    ''' <summary>
    ''' Tree age parsed to Int16, 0 when empty or "-1". A stored value beyond the Int16 range makes
    ''' the conversion throw rather than wrap.
    ''' </summary>
    <Extension()>
    Public Function GetMeasuredTreeAgeForPeriod(tree As ITree, periodYear As Integer) As Int16
        Dim age As Int16 = 0
        If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "TreeAge")) = False AndAlso tree.GetMeasurementForPeriod(periodYear, "TreeAge").Equals("-1") = False Then
            age = CType(tree.GetMeasurementForPeriod(periodYear, "TreeAge"), Int16)
        End If
        Return age
    End Function

    ''' <summary>
    ''' Total height from the measurement field only. GetCalculatedTotalHeightForPeriod reads a
    ''' separate calculated key that the Change method can overwrite.
    ''' </summary>
    <Extension()>
    Public Function GetMeasuredTotalHeightForPeriod(tree As ITree, periodYear As Integer) As Int16
        Dim totalHeight As Int16 = 0
        If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "TotalHeight")) = False AndAlso tree.GetMeasurementForPeriod(periodYear, "TotalHeight").Equals("-1") = False Then
            totalHeight = CType(tree.GetMeasurementForPeriod(periodYear, "TotalHeight"), Int16)
        End If
        Return totalHeight
    End Function

    ''' <summary>
    ''' Board-foot merchantable height from BDFTMerchHeight, with the same empty and "-1" rules, as
    ''' an Int16.
    ''' </summary>
    <Extension()>
    Public Function GetMeasuredBoardHeightForPeriod(tree As ITree, periodYear As Integer) As Int16
        Dim boardHeight As Int16 = 0
        If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "BDFTMerchHeight")) = False AndAlso tree.GetMeasurementForPeriod(periodYear, "BDFTMerchHeight").Equals("-1") = False Then
            boardHeight = CType(tree.GetMeasurementForPeriod(periodYear, "BDFTMerchHeight"), Int16)
        End If
        Return boardHeight
    End Function

    ''' <summary>
    ''' Cubic-foot merchantable height from CUFTMerchHeight, handled the same way.
    ''' </summary>
    <Extension()>
    Public Function GetMeasuredCubicHeightForPeriod(tree As ITree, periodYear As Integer) As Int16
        Dim cubicHeight As Int16 = 0
        If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "CUFTMerchHeight")) = False AndAlso tree.GetMeasurementForPeriod(periodYear, "CUFTMerchHeight").Equals("-1") = False Then
            cubicHeight = CType(tree.GetMeasurementForPeriod(periodYear, "CUFTMerchHeight"), Int16)
        End If
        Return cubicHeight
    End Function

    ''' <summary>
    ''' Unlike the readers above, this first checks that the CUFTMerchTopDOB key exists in the
    ''' period's measurement collection and returns 0 when it does not. Measurements(periodYear)
    ''' itself must resolve for the given year. Empty and "-1" values also give 0.
    ''' </summary>
    <Extension()>
    Public Function GetMeasuredCubicMerchTopDOBForPeriod(tree As ITree, periodYear As Integer) As Integer
        Dim dob As Integer = 0
        If tree.Measurements(periodYear).ContainsKey("CUFTMerchTopDOB") = False Then
            Return dob
        ElseIf String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "CUFTMerchTopDOB")) Then
            Return dob
        ElseIf tree.GetMeasurementForPeriod(periodYear, "CUFTMerchTopDOB").Equals("-1") Then
            Return dob
        Else
            dob = CType(tree.GetMeasurementForPeriod(periodYear, "CUFTMerchTopDOB"), Integer)
            Return dob
        End If
    End Function

    ''' <summary>
    ''' Scales the stored cubic top DOB by 0.1 and rounds to one decimal. For example, a stored 58
    ''' becomes 5.8, and an absent value stays 0.
    ''' </summary>
    <Extension()>
    Public Function GetRealCUFTMerchTopDOBForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim measured As Integer = tree.GetMeasuredCubicMerchTopDOBForPeriod(periodYear)
        Dim dob As Single = measured * 0.1F
        Dim roundedDob As Double = Math.Round(dob, 1)
        Return roundedDob
    End Function

    ''' <summary>
    ''' Board-foot twin of GetMeasuredCubicMerchTopDOBForPeriod, with the same key-existence check
    ''' before any read.
    ''' </summary>
    <Extension()>
    Public Function GetMeasuredBDFTMerchTopDOBForPeriod(tree As ITree, periodYear As Integer) As Integer
        Dim dob As Integer = 0
        If tree.Measurements(periodYear).ContainsKey("BDFTMerchTopDOB") = False Then
            Return dob
        ElseIf String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "BDFTMerchTopDOB")) Then
            Return dob
        ElseIf tree.GetMeasurementForPeriod(periodYear, "BDFTMerchTopDOB").Equals("-1") Then
            Return dob
        Else
            dob = CType(tree.GetMeasurementForPeriod(periodYear, "BDFTMerchTopDOB"), Integer)
            Return dob
        End If
    End Function

    ''' <summary>
    ''' Board-foot top DOB in real units. For example, a stored 82 gives 8.2.
    ''' </summary>
    <Extension()>
    Public Function GetRealBDFTMerchTopDOBForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim measured As Integer = tree.GetMeasuredBDFTMerchTopDOBForPeriod(periodYear)
        Dim dob As Single = measured * 0.1F
        Dim roundedDob As Double = Math.Round(dob, 1)
        Return roundedDob
    End Function

    ''' <summary>
    ''' Stem count as an Integer, 0 when empty or "-1".
    ''' </summary>
    <Extension()>
    Public Function GetMeasuredStemCountForPeriod(tree As ITree, periodYear As Integer) As Integer
        Dim stemCount As Integer = 0
        If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "StemCount")) = False AndAlso tree.GetMeasurementForPeriod(periodYear, "StemCount").Equals("-1") = False Then
            stemCount = CType(tree.GetMeasurementForPeriod(periodYear, "StemCount"), Integer)
        End If
        Return stemCount
    End Function

    ''' <summary>
    ''' Crown ratio parsed to Int16, 0 when empty or "-1".
    ''' </summary>
    <Extension()>
    Public Function GetMeasuredCrownRatioForPeriod(tree As ITree, periodYear As Integer) As Int16
        Dim crownRatio As Int16 = 0
        If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "CrownRatio")) = False AndAlso tree.GetMeasurementForPeriod(periodYear, "CrownRatio").Equals("-1") = False Then
            crownRatio = CType(tree.GetMeasurementForPeriod(periodYear, "CrownRatio"), Int16)
        End If
        Return crownRatio
    End Function

    ''' <summary>
    ''' Converts the TreeClass field to TreeClassType. Unlike the measured readers, "-1" needs no
    ''' filter because it converts to Unknown anyway. Integers outside the enum still convert, to
    ''' unnamed members that no class code list contains.
    ''' </summary>
    <Extension()>
    Public Function GetClassForPeriod(tree As ITree, periodYear As Integer) As TreeClassType
        Dim [class] As TreeClassType = TreeClassType.Unknown
        If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "TreeClass")) = False Then
            [class] = CType(tree.GetMeasurementForPeriod(periodYear, "TreeClass"), Integer)
        End If
        Return [class]
    End Function

    ''' <summary>
    ''' The same conversion for TreeHistory. An empty field gives Unknown, which IsOnPlotInPeriod
    ''' treats as on the plot.
    ''' </summary>
    <Extension()>
    Public Function GetHistoryForPeriod(tree As ITree, periodYear As Integer) As TreeHistoryType
        Dim history As TreeHistoryType = TreeHistoryType.Unknown
        If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "TreeHistory")) = False Then
            history = CType(tree.GetMeasurementForPeriod(periodYear, "TreeHistory"), Integer)
        End If
        Return history
    End Function

    ''' <summary>
    ''' The same conversion for TreeStatus, used by IsLive under status tracking.
    ''' </summary>
    <Extension()>
    Public Function GetStatusForPeriod(tree As ITree, periodYear As Integer) As TreeStatusType
        Dim status As TreeStatusType = TreeStatusType.Unknown
        If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "TreeStatus")) = False Then
            status = CType(tree.GetMeasurementForPeriod(periodYear, "TreeStatus"), Integer)
        End If
        Return status
    End Function
#End Region

#Region "Get Calculated Value - For Everything"
    ''' <summary>
    ''' Reads the calculated PerAcreExpansion and treats only an empty value as missing. A stored
    ''' "-1" comes back as -1, which GetPlotSummaryAdjustedPerAcreExpansionForPeriod turns into 1
    ''' through Math.Abs.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedPerAcreExpansionForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim pae As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "PerAcreExpansion")) = False Then
            pae = CType(tree.GetCalculationForPeriod(periodYear, "PerAcreExpansion"), Single)
        End If
        Return pae
    End Function

    ''' <summary>
    ''' Calculated DBH, already in real units with no 0.1 scaling. An empty value gives 0, which
    ''' HasCalculatedDBHInPeriod reports as having no DBH. A stored "-1" is returned unchanged as
    ''' -1.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedDBHForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim dbh As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcDBH")) = False Then
            dbh = CType(tree.GetCalculationForPeriod(periodYear, "CalcDBH"), Single)
        End If
        Return dbh
    End Function

    ''' <summary>
    ''' Calculated cubic top DOB, 0 for empty or "-1". ChangeCalculatedCUFTTopDOBForPeriod writes
    ''' this same key.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedCUFTTopDOBForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim dob As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcCUFTTopDOB")) Then
            Return dob
        ElseIf tree.GetCalculationForPeriod(periodYear, "CalcCUFTTopDOB").Equals("-1") Then
            Return dob
        Else
            dob = CType(tree.GetCalculationForPeriod(periodYear, "CalcCUFTTopDOB"), Single)
            Return dob
        End If
    End Function

    ''' <summary>
    ''' Board-foot counterpart, reading the CalcBDFTTopDOB key that
    ''' ChangeCalculatedBDFTTopDOBForPeriod writes.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedBDFTTopDOBForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim dob As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcBDFTTopDOB")) Then
            Return dob
        ElseIf tree.GetCalculationForPeriod(periodYear, "CalcBDFTTopDOB").Equals("-1") Then
            Return dob
        Else
            dob = CType(tree.GetCalculationForPeriod(periodYear, "CalcBDFTTopDOB"), Single)
            Return dob
        End If
    End Function

    ''' <summary>
    ''' Calculated basal area for the single tree, 0 when empty, with no "-1" filter.
    ''' GetPlotSummaryBasalAreaForPeriod scales it to a per-acre value.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedBasalAreaForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim ba As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcBA")) = False Then
            ba = CType(tree.GetCalculationForPeriod(periodYear, "CalcBA"), Single)
        End If
        Return ba
    End Function

    ''' <summary>
    ''' Calculated board-foot defect, which GetPlotSummaryBDFTNetVolumeForPeriod uses as a
    ''' percentage. An empty value gives 0, so net volume equals gross.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedBDFTDefectForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim defect As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcBDFTDefect")) = False Then
            defect = CType(tree.GetCalculationForPeriod(periodYear, "CalcBDFTDefect"), Single)
        End If
        Return defect
    End Function

    ''' <summary>
    ''' Calculated cubic-foot defect, the percentage both cubic net volume summaries deduct.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedCUFTDefectForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim defect As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcCUFTDefect")) = False Then
            defect = CType(tree.GetCalculationForPeriod(periodYear, "CalcCUFTDefect"), Single)
        End If
        Return defect
    End Function

    ''' <summary>
    ''' Calculated total height, 0 for empty or "-1". ChangeCalculatedTotalHeightForPeriod writes
    ''' this key.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedTotalHeightForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim totalHeight As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcTotalHeight")) = False AndAlso tree.GetCalculationForPeriod(periodYear, "CalcTotalHeight").Equals("-1") = False Then
            totalHeight = CType(tree.GetCalculationForPeriod(periodYear, "CalcTotalHeight"), Single)
        End If
        Return totalHeight
    End Function

    ''' <summary>
    ''' Calculated board-foot merchantable height, 0 for empty or "-1".
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedBDFTHeightForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim boardHeight As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcBDFTHeight")) = False AndAlso tree.GetCalculationForPeriod(periodYear, "CalcBDFTHeight").Equals("-1") = False Then
            boardHeight = CType(tree.GetCalculationForPeriod(periodYear, "CalcBDFTHeight"), Single)
        End If
        Return boardHeight
    End Function

    ''' <summary>
    ''' Calculated cubic-foot merchantable height, 0 for empty or "-1".
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedCUFTHeightForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim cubicHeight As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcCUFTHeight")) = False AndAlso tree.GetCalculationForPeriod(periodYear, "CalcCUFTHeight").Equals("-1") = False Then
            cubicHeight = CType(tree.GetCalculationForPeriod(periodYear, "CalcCUFTHeight"), Single)
        End If
        Return cubicHeight
    End Function

    ''' <summary>
    ''' Calculated board-foot top DIB, 0 for empty or "-1". ChangeCalculatedBDFTTopDIBForPeriod
    ''' writes this key.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedBDFTTopDIBForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim dib As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcBDFTTopDIB")) = False AndAlso tree.GetCalculationForPeriod(periodYear, "CalcBDFTTopDIB").Equals("-1") = False Then
            dib = CType(tree.GetCalculationForPeriod(periodYear, "CalcBDFTTopDIB"), Single)
        End If
        Return dib
    End Function

    ''' <summary>
    ''' Calculated cubic-foot top DIB, 0 for empty or "-1". ChangeCalculatedCUFTTopDIBForPeriod
    ''' writes this key.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedCUFTTopDIBForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim dib As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcCUFTTopDIB")) = False AndAlso tree.GetCalculationForPeriod(periodYear, "CalcCUFTTopDIB").Equals("-1") = False Then
            dib = CType(tree.GetCalculationForPeriod(periodYear, "CalcCUFTTopDIB"), Single)
        End If
        Return dib
    End Function

    ''' <summary>
    ''' Calculated form class, 0 for empty or "-1".
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedFormClassForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim formClass As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcFormClass")) = False AndAlso tree.GetCalculationForPeriod(periodYear, "CalcFormClass").Equals("-1") = False Then
            formClass = CType(tree.GetCalculationForPeriod(periodYear, "CalcFormClass"), Single)
        End If
        Return formClass
    End Function

    ''' <summary>
    ''' Calculated tree SDI value, which GetPlotSummaryTreeSDIForPeriod multiplies by the adjusted
    ''' expansion.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedTreeSDIForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim treeSDI As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcTreeSDI")) = False AndAlso tree.GetCalculationForPeriod(periodYear, "CalcTreeSDI").Equals("-1") = False Then
            treeSDI = CType(tree.GetCalculationForPeriod(periodYear, "CalcTreeSDI"), Single)
        End If
        Return treeSDI
    End Function

    ''' <summary>
    ''' Calculated cubic gross volume for the single tree. The cubic gross, net and growth summaries
    ''' all start from this value.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedCUFTGrossVolumeForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim treeVolume As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcCUFTGrossVol")) = False AndAlso tree.GetCalculationForPeriod(periodYear, "CalcCUFTGrossVol").Equals("-1") = False Then
            treeVolume = CType(tree.GetCalculationForPeriod(periodYear, "CalcCUFTGrossVol"), Single)
        End If
        Return treeVolume
    End Function

    ''' <summary>
    ''' Calculated board-foot gross volume for the single tree. The board-foot gross, net and growth
    ''' summaries all start from this value.
    ''' </summary>
    <Extension()>
    Public Function GetCalculatedBDFTGrossVolumeForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim treeVolume As Single = 0
        If String.IsNullOrEmpty(tree.GetCalculationForPeriod(periodYear, "CalcBDFTGrossVol")) = False AndAlso tree.GetCalculationForPeriod(periodYear, "CalcBDFTGrossVol").Equals("-1") = False Then
            treeVolume = CType(tree.GetCalculationForPeriod(periodYear, "CalcBDFTGrossVol"), Single)
        End If
        Return treeVolume
    End Function

    ''' <summary>
    ''' Writes basal area through ChangeCalculatedField under CalcBA, the key
    ''' GetCalculatedBasalAreaForPeriod reads. Single.ToString formats with the current culture, and
    ''' the readers' CType parse also uses the current culture.
    ''' </summary>
    <Extension()>
    Public Sub ChangeCalculatedBasalAreaForPeriod(tree As ITree, periodYear As Integer, basalArea As Single)
        tree.ChangeCalculatedField(periodYear, "CalcBA", basalArea.ToString())
    End Sub

    ''' <summary>
    ''' Writes CalcDBH in real units. GetCalculatedDBHForPeriod reads it back, and the
    ''' minimum-diameter check and the QMD summary both depend on it.
    ''' </summary>
    <Extension()>
    Public Sub ChangeCalculatedDBHForPeriod(tree As ITree, periodYear As Integer, dbh As Single)
        tree.ChangeCalculatedField(periodYear, "CalcDBH", dbh.ToString())
    End Sub

    ''' <summary>
    ''' Writes CalcCUFTTopDOB, which GetCalculatedCUFTTopDOBForPeriod reads. A written -1 reads back
    ''' as 0.
    ''' </summary>
    <Extension()>
    Public Sub ChangeCalculatedCUFTTopDOBForPeriod(tree As ITree, periodYear As Integer, dob As Single)
        tree.ChangeCalculatedField(periodYear, "CalcCUFTTopDOB", dob.ToString())
    End Sub

    ''' <summary>
    ''' Writes CalcBDFTTopDOB, which GetCalculatedBDFTTopDOBForPeriod reads.
    ''' </summary>
    <Extension()>
    Public Sub ChangeCalculatedBDFTTopDOBForPeriod(tree As ITree, periodYear As Integer, dob As Single)
        tree.ChangeCalculatedField(periodYear, "CalcBDFTTopDOB", dob.ToString())
    End Sub

    ''' <summary>
    ''' Writes CalcCUFTTopDIB for the calculated cubic top DIB reader.
    ''' </summary>
    <Extension()>
    Public Sub ChangeCalculatedCUFTTopDIBForPeriod(tree As ITree, periodYear As Integer, dib As Single)
        tree.ChangeCalculatedField(periodYear, "CalcCUFTTopDIB", dib.ToString())
    End Sub

    ''' <summary>
    ''' Writes CalcBDFTTopDIB for the calculated board-foot top DIB reader.
    ''' </summary>
    <Extension()>
    Public Sub ChangeCalculatedBDFTTopDIBForPeriod(tree As ITree, periodYear As Integer, dib As Single)
        tree.ChangeCalculatedField(periodYear, "CalcBDFTTopDIB", dib.ToString())
    End Sub

    ''' <summary>
    ''' Writes CalcTotalHeight. The measured TotalHeight field is left untouched.
    ''' </summary>
    <Extension()>
    Public Sub ChangeCalculatedTotalHeightForPeriod(tree As ITree, periodYear As Integer, height As Single)
        tree.ChangeCalculatedField(periodYear, "CalcTotalHeight", height.ToString())
    End Sub
#End Region

#Region "Calculated Plot Summary Values"
    ''' <summary>
    ''' The per-acre multiplier every plot summary method uses: the absolute value of the calculated
    ''' expansion, or 1 when that is 0, including an empty field. For example, -6.0 gives 6.0. A
    ''' tree with no expansion counts as one tree per acre instead of dropping out of totals.
    ''' </summary>
    <Extension()>
    Public Function GetPlotSummaryAdjustedPerAcreExpansionForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim adjusted As Single = 1.0F
        adjusted = Math.Abs(tree.GetCalculatedPerAcreExpansionForPeriod(periodYear))
        If adjusted.Equals(0.0F) Then adjusted = 1.0F
        Return adjusted
    End Function

    ''' <summary>
    ''' Returns the squared calculated DBH times the adjusted expansion, a weighted square rather
    ''' than a diameter. For example, DBH 10 with expansion 5 gives 500. No square root is taken
    ''' here.
    ''' </summary>
    <Extension()>
    Public Function GetPlotSummmaryQuadraticMeanDiameterForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim qmd As Single = 0.0F
        Dim adjusted As Single = tree.GetPlotSummaryAdjustedPerAcreExpansionForPeriod(periodYear)
        qmd = Math.Pow(tree.GetCalculatedDBHForPeriod(periodYear), 2) * adjusted
        Return qmd
    End Function

    ''' <summary>
    ''' Per-acre basal area: calculated basal area times the adjusted expansion. For example, 0.5
    ''' with expansion 20 gives 10.
    ''' </summary>
    <Extension()>
    Public Function GetPlotSummaryBasalAreaForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim ba As Single = tree.GetCalculatedBasalAreaForPeriod(periodYear)
        Dim adjusted As Single = tree.GetPlotSummaryAdjustedPerAcreExpansionForPeriod(periodYear)
        Return ba * adjusted
    End Function

    ''' <summary>
    ''' Per-acre SDI: the calculated tree SDI times the adjusted expansion.
    ''' </summary>
    <Extension()>
    Public Function GetPlotSummaryTreeSDIForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim treeSDI As Single = tree.GetCalculatedTreeSDIForPeriod(periodYear)
        Dim adjusted As Single = tree.GetPlotSummaryAdjustedPerAcreExpansionForPeriod(periodYear)
        Return treeSDI * adjusted
    End Function

    ''' <summary>
    ''' Per-acre cubic gross volume. A missing or "-1" calculated volume gives 0 whatever the
    ''' expansion.
    ''' </summary>
    <Extension()>
    Public Function GetPlotSummaryCUFTGrossVolumeForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim treeVolume As Single = tree.GetCalculatedCUFTGrossVolumeForPeriod(periodYear)
        Dim adjusted As Single = tree.GetPlotSummaryAdjustedPerAcreExpansionForPeriod(periodYear)
        Return treeVolume * adjusted
    End Function

    <Extension()>
    Public Function GetPlotSummaryCUFTGrossSawTimberVolumeForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim treeVolume As Single = 0.0F
        Dim adjusted As Single = tree.GetPlotSummaryAdjustedPerAcreExpansionForPeriod(periodYear)
        Return treeVolume * adjusted
    End Function

    ''' <summary>
    ''' Per-acre board-foot gross volume, scaled the same way as the cubic version.
    ''' </summary>
    <Extension()>
    Public Function GetPlotSummaryBDFTGrossVolumeForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim treeVolume As Single = tree.GetCalculatedBDFTGrossVolumeForPeriod(periodYear)
        Dim adjusted As Single = tree.GetPlotSummaryAdjustedPerAcreExpansionForPeriod(periodYear)
        Return treeVolume * adjusted
    End Function

    ''' <summary>
    ''' Difference of the two periods' per-acre cubic gross volumes divided by
    ''' growthMeasurementPeriod. For example, 120 now and 100 before over 5 gives 4. A period of
    ''' zero or less returns 0 instead of dividing. Each period uses its own expansion, so a change
    ''' in expansion alone also shows up as growth.
    ''' </summary>
    <Extension()>
    Public Function GetPlotSummaryCUFTGrossGrowthVolumeForPeriod(tree As ITree, currentPeriodYear As Integer, previousPeriodYear As Integer, growthMeasurementPeriod As Integer) As Single
        Dim growth As Single = 0.0F
        Dim currentVolume As Single = tree.GetPlotSummaryCUFTGrossVolumeForPeriod(currentPeriodYear)
        Dim previousVolume As Single = tree.GetPlotSummaryCUFTGrossVolumeForPeriod(previousPeriodYear)
        If growthMeasurementPeriod > 0 Then
            growth = (currentVolume - previousVolume) / growthMeasurementPeriod
        End If
        Return growth
    End Function
    ''' <summary>
    ''' Board-foot gross growth, computed the same way and with the same guard against a
    ''' non-positive period.
    ''' </summary>
    <Extension()>
    Public Function GetPlotSummaryBDFTGrossGrowthVolumeForPeriod(tree As ITree, currentPeriodYear As Integer, previousPeriodYear As Integer, growthMeasurementPeriod As Integer) As Single
        Dim growth As Single = 0.0F
        Dim currentVolume As Single = tree.GetPlotSummaryBDFTGrossVolumeForPeriod(currentPeriodYear)
        Dim previousVolume As Single = tree.GetPlotSummaryBDFTGrossVolumeForPeriod(previousPeriodYear)
        If growthMeasurementPeriod > 0 Then
            growth = (currentVolume - previousVolume) / growthMeasurementPeriod
        End If
        Return growth
    End Function

    <Extension()>
    Public Function GetPlotSummaryCUFTNetSawTimberVolumeForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim treeVolume As Single = 0.0F
        Dim grossVolume As Single = tree.GetPlotSummaryCUFTGrossSawTimberVolumeForPeriod(periodYear)
        Dim topDefect As Single = tree.GetCalculatedCUFTDefectForPeriod(periodYear)
        treeVolume = grossVolume * ((100.0F - topDefect) * 0.01F)
        Return treeVolume
    End Function

    ''' <summary>
    ''' Per-acre cubic net volume: gross times (100 - defect) × 0.01, so the defect is a percentage.
    ''' For example, gross 200 with defect 15 gives 170. The defect is not clamped, so a value above
    ''' 100 gives a negative result.
    ''' </summary>
    <Extension()>
    Public Function GetPlotSummaryCUFTNetVolumeForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim treeVolume As Single = 0.0F
        Dim grossVolume As Single = tree.GetPlotSummaryCUFTGrossVolumeForPeriod(periodYear)
        Dim topDefect As Single = tree.GetCalculatedCUFTDefectForPeriod(periodYear)
        treeVolume = grossVolume * ((100.0F - topDefect) * 0.01F)
        Return treeVolume
    End Function

    ''' <summary>
    ''' Board-foot net volume, deducting the calculated board-foot defect percentage the same way.
    ''' </summary>
    <Extension()>
    Public Function GetPlotSummaryBDFTNetVolumeForPeriod(tree As ITree, periodYear As Integer) As Single
        Dim treeVolume As Single = 0.0F
        Dim grossVolume As Single = tree.GetPlotSummaryBDFTGrossVolumeForPeriod(periodYear)
        Dim topDefect As Single = tree.GetCalculatedBDFTDefectForPeriod(periodYear)
        treeVolume = grossVolume * ((100.0F - topDefect) * 0.01F)
        Return treeVolume
    End Function
    ''' <summary>
    ''' Growth of per-acre cubic net volume between two periods, with the same non-positive-period
    ''' guard. Each period's own defect is applied before the two are differenced.
    ''' </summary>
    <Extension()>
    Public Function GetPlotSummaryCUFTNetGrowthVolumeForPeriod(tree As ITree, currentPeriodYear As Integer, previousPeriodYear As Integer, growthMeasurementPeriod As Integer) As Single
        Dim growth As Single = 0.0F
        Dim currentVolume As Single = tree.GetPlotSummaryCUFTNetVolumeForPeriod(currentPeriodYear)
        Dim previousVolume As Single = tree.GetPlotSummaryCUFTNetVolumeForPeriod(previousPeriodYear)
        If growthMeasurementPeriod > 0 Then
            growth = (currentVolume - previousVolume) / growthMeasurementPeriod
        End If
        Return growth
    End Function
    ''' <summary>
    ''' Board-foot net growth, built on GetPlotSummaryBDFTNetVolumeForPeriod for both periods.
    ''' </summary>
    <Extension()>
    Public Function GetPlotSummaryBDFTNetGrowthVolumeForPeriod(tree As ITree, currentPeriodYear As Integer, previousPeriodYear As Integer, growthMeasurementPeriod As Integer) As Single
        Dim growth As Single = 0.0F
        Dim currentVolume As Single = tree.GetPlotSummaryBDFTNetVolumeForPeriod(currentPeriodYear)
        Dim previousVolume As Single = tree.GetPlotSummaryBDFTNetVolumeForPeriod(previousPeriodYear)
        If growthMeasurementPeriod > 0 Then
            growth = (currentVolume - previousVolume) / growthMeasurementPeriod
        End If
        Return growth
    End Function


#End Region

    ''' <summary>
    ''' True only when the calculated DBH is positive. An empty CalcDBH reads as 0 and a stored "-1"
    ''' stays negative, so both give False.
    ''' </summary>
    <Extension()>
    Public Function HasCalculatedDBHInPeriod(tree As ITree, periodYear As Integer) As Boolean
        Return tree.GetCalculatedDBHForPeriod(periodYear) > 0
    End Function

    ''' <summary>
    ''' Looks up the species merchantability specs from the processor by SpeciesCode, then delegates
    ''' to the specs overload.
    ''' </summary>
    <Extension()>
    Public Function IsTimberSpecies(tree As ITree, processor As IProcessor) As Boolean
        Dim specifications As ISpeciesMerchSpecs = processor.GetSpeciesMerchantabilitySpecifications(tree.SpeciesCode)
        Return tree.IsTimberSpecies(specifications)
    End Function

    ''' <summary>
    ''' A species is timber when Woodland_key is 0. IsWoodlandSpecies tests the opposite, so for any
    ''' one spec exactly one of the two is true. The result comes from the specs alone.
    ''' </summary>
    <Extension()>
    Public Function IsTimberSpecies(tree As ITree, specifications As ISpeciesMerchSpecs) As Boolean
        Return specifications.Woodland_key = 0
    End Function

    ''' <summary>
    ''' Same lookup as IsTimberSpecies, delegating to the woodland test.
    ''' </summary>
    <Extension()>
    Public Function IsWoodlandSpecies(tree As ITree, processor As IProcessor) As Boolean
        Dim specifications As ISpeciesMerchSpecs = processor.GetSpeciesMerchantabilitySpecifications(tree.SpeciesCode)
        Return tree.IsWoodlandSpecies(specifications)
    End Function

    <Extension()>
    Public Function IsWoodlandSpecies(tree As ITree, specifications As ISpeciesMerchSpecs) As Boolean
        Return specifications.Woodland_key <> 0
    End Function

    ''' <summary>
    ''' Uses the calculated DBH in real units, not the measured field, so the result depends on
    ''' CalcDBH having been stored for the period.
    ''' </summary>
    <Extension()>
    Public Function IsMinimumDiameterOrGreaterTree(tree As ITree, periodYear As Integer, merchSpecs As ISpeciesMerchSpecs) As Boolean
        Dim realDBH As Single = tree.GetCalculatedDBHForPeriod(periodYear)
        Return tree.GivenDiameterIsMinimumOrGreater(realDBH, merchSpecs)
    End Function

    ''' <summary>
    ''' Inclusive threshold against DBH_Frequency_Min. With a minimum of 5.0, a DBH of exactly 5.0
    ''' returns True.
    ''' </summary>
    <Extension()>
    Public Function GivenDiameterIsMinimumOrGreater(tree As ITree, givenDBH As Single, merchSpecs As ISpeciesMerchSpecs) As Boolean
        If givenDBH >= merchSpecs.DBH_Frequency_Min Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Compares measured DBH, scaled to real units, across two periods and reports a shrinking
    ''' diameter. Both readings must be positive, so a missing or "-1" reading in either period
    ''' gives False. For example, 12.5 then 12.3 gives True, while 12.5 then 12.5 gives False.
    ''' </summary>
    <Extension()>
    Public Function HasGreaterDiameterInPeriodThanNextPeriod(tree As ITree, periodYear As Integer, subsequentYear As Integer) As Boolean
        Dim realDBH As Single = tree.GetRealDBHForPeriod(periodYear)
        Dim subsequentDBH As Single = tree.GetRealDBHForPeriod(subsequentYear)
        If realDBH > 0 AndAlso subsequentDBH > 0 AndAlso realDBH > subsequentDBH Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Picks the code list and typed reader for the tracking type and tests whether the integer
    ''' code is in the list. It uses the same lists and the same -1 default as GetLifeStage, which
    ''' checks the live list first, so IsLive is True exactly when GetLifeStage returns Live. Any
    ''' other tracking type returns False.
    ''' </summary>
    <Extension()>
    Public Function IsLive(tree As ITree, periodYear As Integer, trackingType As TreeTrackingType) As Boolean
        Dim codeList As Integer() : Dim measurementAsInteger As Integer = -1
        Select Case trackingType
            Case TreeTrackingType.[Class]
                codeList = TreeClassLiveCodes.ToArray()
                measurementAsInteger = CType(tree.GetClassForPeriod(periodYear), Integer)
            Case TreeTrackingType.History
                codeList = TreeHistoryLiveCodes.ToArray()
                measurementAsInteger = CType(tree.GetHistoryForPeriod(periodYear), Integer)
            Case TreeTrackingType.Status
                codeList = TreeStatusLiveCodes.ToArray()
                measurementAsInteger = CType(tree.GetStatusForPeriod(periodYear), Integer)
            Case Else
                Return False
        End Select
        Return codeList.Contains(measurementAsInteger)
    End Function

    ''' <summary>
    ''' True only when GetLifeStage yields Harvest. Under status tracking this includes
    ''' OldMortalityHarvest.
    ''' </summary>
    <Extension()>
    Public Function IsHarvestTreeInPeriod(tree As ITree, periodYear As Integer, trackingType As TreeTrackingType) As Boolean
        Return tree.GetLifeStage(periodYear, trackingType).Equals(TreeLifeStage.Harvest)
    End Function

    ''' <summary>
    ''' True only when GetLifeStage yields Mortality. Status OldMortalityHarvest never qualifies
    ''' because it resolves to Harvest first.
    ''' </summary>
    <Extension()>
    Public Function IsMotalityTreeInPeriod(tree As ITree, periodYear As Integer, trackingType As TreeTrackingType) As Boolean
        Return tree.GetLifeStage(periodYear, trackingType).Equals(TreeLifeStage.Mortality)
    End Function

    ''' <summary>
    ''' Under history tracking, only OutsidePlot marks the tree as off the plot. Other tracking
    ''' types check the Problem1, Problem2 and Problem3 fields in turn, and the code "97" in any of
    ''' them means off the plot.
    ''' </summary>
    <Extension()>
    Public Function IsOnPlotInPeriod(tree As ITree, periodYear As Integer, trackingType As TreeTrackingType) As Boolean
        If trackingType.Equals(TreeTrackingType.History) Then
            If tree.GetHistoryForPeriod(periodYear).Equals(TreeHistoryType.OutsidePlot) Then
                Return False
            Else
                Return True
            End If
        Else
            If tree.GetMeasurementForPeriod(periodYear, "Problem1").Equals("97") Then
                Return False
            ElseIf tree.GetMeasurementForPeriod(periodYear, "Problem2").Equals("97") Then
                Return False
            ElseIf tree.GetMeasurementForPeriod(periodYear, "Problem3").Equals("97") Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the raw field for the tracking type, defaulting to -1 when it is empty. It then tests
    ''' the live, harvest and mortality lists in that order, so a code found in more than one list
    ''' takes the earliest stage. Codes in no list, and tracking types outside the three cases, give
    ''' Unknown. For example, class 7 gives Mortality and class 0 gives Unknown.
    ''' </summary>
    <Extension()>
    Public Function GetLifeStage(tree As ITree, periodYear As Integer, trackingType As TreeTrackingType) As TreeLifeStage
        Dim liveList, harvestList, mortalityList As Integer() : Dim measurementAsInteger As Integer = -1
        Select Case trackingType
            Case TreeTrackingType.[Class]
                liveList = TreeClassLiveCodes.ToArray()
                harvestList = TreeClassHarvestCodes.ToArray()
                mortalityList = TreeClassMortalityCodes.ToArray()
                If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "TreeClass")) = False Then
                    measurementAsInteger = CType(tree.GetMeasurementForPeriod(periodYear, "TreeClass"), Integer)
                End If
            Case TreeTrackingType.History
                liveList = TreeHistoryLiveCodes.ToArray()
                harvestList = TreeHistoryHarvestCodes.ToArray()
                mortalityList = TreeHistoryMortalityCodes.ToArray()
                If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "TreeHistory")) = False Then
                    measurementAsInteger = CType(tree.GetMeasurementForPeriod(periodYear, "TreeHistory"), Integer)
                End If
            Case TreeTrackingType.Status
                liveList = TreeStatusLiveCodes.ToArray()
                harvestList = TreeStatusHarvestCodes.ToArray()
                mortalityList = TreeStatusMortalityCodes.ToArray()
                If String.IsNullOrEmpty(tree.GetMeasurementForPeriod(periodYear, "TreeStatus")) = False Then
                    measurementAsInteger = CType(tree.GetMeasurementForPeriod(periodYear, "TreeStatus"), Integer)
                End If
            Case Else
                Return TreeLifeStage.Unknown
        End Select

        ' The order matters: status 9 is in both the harvest and mortality lists and resolves to
        ' Harvest only because harvest is tested first.
        If liveList.Contains(measurementAsInteger) Then
            Return TreeLifeStage.Live
        ElseIf harvestList.Contains(measurementAsInteger) Then
            Return TreeLifeStage.Harvest
        ElseIf mortalityList.Contains(measurementAsInteger) Then
            Return TreeLifeStage.Mortality
        Else
            Return TreeLifeStage.Unknown
        End If
    End Function

End Module
