''' <summary>
''' Holds one species' row from SpeciesNationalVolumeParms. Every field is assigned only inside
''' Fetch, which runs once from the public constructor. An instance therefore does not change
''' after construction, and a later edit to the table is not seen until a new instance is built.
''' </summary>
Public Class SpeciesNationalVolumeParameters
    Implements ISpeciesNationalVolumeParameters

    ''' <summary>
    ''' Numeric fields default to 0 and String fields to Nothing. They keep those defaults when
    ''' no row matches the species.
    ''' </summary>
    Private Regn As Short
    ''' <summary>
    ''' Filled from the Forest column through the FORST alias. The Forest property returns it.
    ''' </summary>
    Private Forst As String
    ''' <summary>
    ''' Filled from the PROD column, which the query selects without an alias, so the reader looks
    ''' it up by the table's own column name. ProductCode returns it.
    ''' </summary>
    Private Prod As String
    ''' <summary>
    ''' Filled from VolumeEquation through the VOLEQ alias and kept as text. Nothing in this class
    ''' checks it against a list of equations or changes its case before VolumeEquation returns it.
    ''' </summary>
    Private VolEq As String
    ''' <summary>
    ''' Filled from MerchDBHPrimary. The query gives that column no alias, so the reader uses the
    ''' table name. MerchantabilityDBHPrimary returns it.
    ''' </summary>
    Private DBHOB As Single
    ''' <summary>
    ''' Filled from MerchDBHSecondary, which is also unaliased. MerchantabilityDBHSecondary returns
    ''' it.
    ''' </summary>
    Private DRCOB As Single
    Private HtTot As Single
    ''' <summary>
    ''' Ht1Prd and Ht2Prd come from HeightMinTopDOBPrimary and HeightMinTopDOBSecondary through the
    ''' HT1PRD and HT2PRD aliases. They are narrowed to Single on load.
    ''' </summary>
    Private Ht1Prd As Single
    Private Ht2Prd As Single
    ''' <summary>
    ''' Text from HeightType, read through the HTTYPE alias. HeightType returns it exactly as
    ''' stored, with no mapping to a fixed set of codes.
    ''' </summary>
    Private HtType As String
    Private HtLog As Short
    ''' <summary>
    ''' UpSHt1, UpSHt2, UpSD1 and UpSD2 map one to one onto UpperStemHeight1, UpperStemHeight2,
    ''' UpperStemDiameter1 and UpperStemDiameter2. Each is read through an alias that matches the
    ''' field name in upper case.
    ''' </summary>
    Private UpSHt1 As Single
    Private UpSHt2 As Single
    Private UpSD1 As Single
    Private UpSD2 As Single
    ''' <summary>
    ''' Held as a Short, so a ReferenceHeight stored with a fraction loads as a whole number. For
    ''' example, 32.6 becomes 33.
    ''' </summary>
    Private HtRef As Short
    ''' <summary>
    ''' AvgZ1 and AvgZ2 come from FlewellingAVGZ1 and FlewellingAVGZ2. FlewellingAverageZPrimary and
    ''' FlewellingAverageZSecondary return them.
    ''' </summary>
    Private AvgZ1 As Single
    Private AvgZ2 As Single
    ''' <summary>
    ''' Read from GirardFormClass through the FCLASS alias into a Short. A stored 77.5 loads as 78,
    ''' because round-half-to-even picks the even neighbour.
    ''' </summary>
    Private FClass As Short
    ''' <summary>
    ''' Read from the DBTDBH column under the alias DBTBH. The result column carries only the alias,
    ''' so a lookup by "DBTDBH" would throw. This value is separate from
    ''' MerchantabilityRulesDoubleBarkThicknessBreastHeight, which has its own column and can
    ''' differ.
    ''' </summary>
    Private DBTBH As Single
    ''' <summary>
    ''' Read from DBTRatio through the BTR alias, and returned by BarkThicknessRatio. It is
    ''' independent of MerchantabilityRulesBarkThicknessRatio, which is loaded from a different
    ''' column.
    ''' </summary>
    Private BTR As Single
    ''' <summary>
    ''' Text from ContractSpecies through CONSPEC. If the column holds a number, CStr gives its
    ''' digits as text, so a stored 122 loads as "122".
    ''' </summary>
    Private ConSpec As String
    ''' <summary>
    ''' Read from HeightFirstLiveLimb through the HTTFLL alias into a Short. HeightFirstLiveLimb
    ''' returns it.
    ''' </summary>
    Private HtTFLL As Short
    ''' <summary>
    ''' MTOPP and MTOPS come from MerchTopPrimary and MerchTopSecondary. The
    ''' MerchantabilityRulesMinimumTopDiaInsideBark pair is loaded from other columns, and nothing
    ''' in this class derives one pair from the other.
    ''' </summary>
    Private MTOPP As Single
    Private MTOPS As Single
    ''' <summary>
    ''' Read from the StumpHeight column through STUMP. MerchantabilityRulesStumpHeight is a
    ''' separate column and field, so the two can hold different heights for the same species.
    ''' </summary>
    Private Stump As Single
    ''' <summary>
    ''' CuTFlg through SPFlg are Shorts read from TotalCUFTVolumeFlag, BoardFootVolumeFlag,
    ''' MerchCUFTVolumeFlag, CordwoodVolumeFlag, MerchCUFTSecondaryFlag, CordwoodSecondaryFlag and
    ''' SecondaryProductFlag, in that order.
    ''' </summary>
    Private CuTFlg As Short
    Private BfPFlg As Short
    Private CuPFlg As Short
    Private CdPFlg As Short
    Private CuSFlg As Short
    Private CdSFlg As Short
    Private SPFlg As Short
    Private TLogs As Short
    Private NoLogP As Single
    Private NoLogS As Single
    ''' <summary>
    ''' Read from BasalAreaAcre through the BA alias and returned by StandBasalArea. It is a stored
    ''' per-species value and is not computed from any tree data in this class.
    ''' </summary>
    Private BA As Short
    ''' <summary>
    ''' Read from SiteIndex through the SI alias and returned by StandSiteIndex. Like BA, it is held
    ''' as a Short and taken straight from the table.
    ''' </summary>
    Private SI As Short
    ''' <summary>
    ''' The brackets are required because CType is a Visual Basic keyword. Without them the name
    ''' would parse as the conversion operator.
    ''' </summary>
    Private [CType] As String

    Private ParameterDescription As String
    ''' <summary>
    ''' Text from the LiveFlag column, read under the alias LIVE. The LiveFlag property returns it.
    ''' </summary>
    Private LiveFlg As String

    'Merchantability Rules Table
    Private MerchantabilityRulesCorrectionFactor As String
    ''' <summary>
    ''' These are exposed through the Private explicit implementations further down. They can be
    ''' read only through an ISpeciesNationalVolumeParameters reference, not through a variable
    ''' typed as this class.
    ''' </summary>
    Private MerchantabilityRulesEvenOdd As Short
    Private MerchantabilityRulesOptionalVariable As Short
    ''' <summary>
    ''' From MaximumLength down, each merchantability field is a Single loaded with CSng. Only
    ''' EvenOdd and OptionalVariable above it go through CShort, and only CorrectionFactor is text.
    ''' </summary>
    Private MerchantabilityRulesMaximumLength As Single
    Private MerchantabilityRulesMinimumLengthCuFt As Single
    Private MerchantabilityRulesMerchantableLengthCuFt As Single
    Private MerchantabilityRulesMinimumLengthBdFt As Single
    Private MerchantabilityRulesMerchantableLengthBdFt As Single
    ''' <summary>
    ''' The two inside-bark top diameters come from their own columns. They are not computed from
    ''' MTOPP, MTOPS or any bark ratio held here.
    ''' </summary>
    Private MerchantabilityRulesMinimumTopDiaInsideBarkPrimary As Single
    Private MerchantabilityRulesMinimumTopDiaInsideBarkSecondary As Single
    Private MerchantabilityRulesStumpHeight As Single
    Private MerchantabilityRulesTrimAllowance As Single
    Private MerchantabilityRulesBarkThicknessRatio As Single
    Private MerchantabilityRulesMinimumLengthReqForTopwood As Single
    Private MerchantabilityRulesDoubleBarkThicknessBreastHeight As Single
    ''' <summary>
    ''' Loaded with CSng like the rest of this group. Nothing in this class compares it with DBHOB
    ''' or DRCOB.
    ''' </summary>
    Private MerchantabilityRulesMinimumDBHtoCalcBoardFoot As Single


    Public ReadOnly Property Description As String Implements ISpeciesNationalVolumeParameters.Description
        Get
            Return ParameterDescription
        End Get
    End Property

    ''' <summary>
    ''' From here to CruiseType, each property is Public and also implements its interface member.
    ''' It can therefore be read through a class-typed or an interface-typed reference, unlike the
    ''' merchantability rule members further down.
    ''' </summary>
    Public ReadOnly Property Region As Short Implements ISpeciesNationalVolumeParameters.Region
        Get
            Return Regn
        End Get
    End Property

    Public ReadOnly Property Forest As String Implements ISpeciesNationalVolumeParameters.Forest
        Get
            ' Returns the same string reference held in Forst. .NET strings are immutable, so a
            ' caller cannot change this instance's value through it.
            Return Forst
        End Get
    End Property

    Public ReadOnly Property VolumeEquation As String Implements ISpeciesNationalVolumeParameters.VolumeEquation
        Get
            Return VolEq
        End Get
    End Property

    Public ReadOnly Property MerchantabilityDBHPrimary As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityDBHPrimary
        Get
            Return DBHOB
        End Get
    End Property


    Public ReadOnly Property MerchantabilityDBHSecondary As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityDBHSecondary
        Get
            Return DRCOB
        End Get
    End Property


    Public ReadOnly Property HeightMinimumTopDOBPrimary As Single Implements ISpeciesNationalVolumeParameters.HeightMinimumTopDOBPrimary
        Get
            ' This is not MinimumMerchantableTopDiameterPrimary. This property returns Ht1Prd from
            ' HeightMinTopDOBPrimary, while that one returns MTOPP from MerchTopPrimary.
            Return Ht1Prd
        End Get
    End Property

    Public ReadOnly Property HeightMinimumTopDOBSecondary As Single Implements ISpeciesNationalVolumeParameters.HeightMinimumTopDOBSecondary
        Get
            Return Ht2Prd
        End Get
    End Property

    Public ReadOnly Property HeightType As String Implements ISpeciesNationalVolumeParameters.HeightType
        Get
            Return HtType
        End Get
    End Property


    Public ReadOnly Property UpperStemHeightPrimary As Single Implements ISpeciesNationalVolumeParameters.UpperStemHeightPrimary
        Get
            Return UpSHt1
        End Get
    End Property


    Public ReadOnly Property UpperStemHeightSecondary As Single Implements ISpeciesNationalVolumeParameters.UpperStemHeightSecondary
        Get
            Return UpSHt2
        End Get
    End Property


    Public ReadOnly Property UpperStemDiameterPrimary As Single Implements ISpeciesNationalVolumeParameters.UpperStemDiameterPrimary
        Get
            Return UpSD1
        End Get
    End Property


    Public ReadOnly Property UpperStemDiameterSecondary As Single Implements ISpeciesNationalVolumeParameters.UpperStemDiameterSecondary
        Get
            Return UpSD2
        End Get
    End Property


    Public ReadOnly Property ReferenceHeight As Short Implements ISpeciesNationalVolumeParameters.ReferenceHeight
        Get
            ' Returned as a Short, so a caller that needs a fractional reference height only ever
            ' receives the rounded whole number set during the load.
            Return HtRef
        End Get
    End Property


    Public ReadOnly Property FlewellingAverageZPrimary As Single Implements ISpeciesNationalVolumeParameters.FlewellingAverageZPrimary
        Get
            ' Single precision here, so a Flewelling value stored as a Double reaches callers with
            ' about seven significant digits.
            Return AvgZ1
        End Get
    End Property


    Public ReadOnly Property FlewellingAverageZSecondary As Single Implements ISpeciesNationalVolumeParameters.FlewellingAverageZSecondary
        Get
            Return AvgZ2
        End Get
    End Property


    Public ReadOnly Property GirardFormClass As Short Implements ISpeciesNationalVolumeParameters.GirardFormClass
        Get
            Return FClass
        End Get
    End Property


    Public ReadOnly Property DoubleBarkThickness As Single Implements ISpeciesNationalVolumeParameters.DoubleBarkThickness
        Get
            Return DBTBH
        End Get
    End Property


    Public ReadOnly Property BarkThicknessRatio As Single Implements ISpeciesNationalVolumeParameters.BarkThicknessRatio
        Get
            Return BTR
        End Get
    End Property


    Public ReadOnly Property ContractSpecies As String Implements ISpeciesNationalVolumeParameters.ContractSpecies
        Get
            Return ConSpec
        End Get
    End Property


    Public ReadOnly Property HeightFirstLiveLimb As Short Implements ISpeciesNationalVolumeParameters.HeightFirstLiveLimb
        Get
            Return HtTFLL
        End Get
    End Property


    Public ReadOnly Property MinimumMerchantableTopDiameterPrimary As Single Implements ISpeciesNationalVolumeParameters.MinimumMerchantableTopDiameterPrimary
        Get
            Return MTOPP
        End Get
    End Property


    Public ReadOnly Property MinimumMerchantableTopDiameterSecondary As Single Implements ISpeciesNationalVolumeParameters.MinimumMerchantableTopDiameterSecondary
        Get
            Return MTOPS
        End Get
    End Property


    Public ReadOnly Property StumpHeight As Single Implements ISpeciesNationalVolumeParameters.StumpHeight
        Get
            Return Stump
        End Get
    End Property


    Public ReadOnly Property TotalCubicVolumeFlag As Short Implements ISpeciesNationalVolumeParameters.TotalCubicVolumeFlag
        Get
            ' Flags are returned as the raw Short read from the table. This class attaches no
            ' meaning to particular values and does not check that they fall in any range.
            Return CuTFlg
        End Get
    End Property

    Public ReadOnly Property BoardFootVolumeFlag As Short Implements ISpeciesNationalVolumeParameters.BoardFootVolumeFlag
        Get
            Return BfPFlg
        End Get
    End Property


    Public ReadOnly Property CubicFootVolumeFlag As Short Implements ISpeciesNationalVolumeParameters.CubicFootVolumeFlag
        Get
            Return CuPFlg
        End Get
    End Property


    Public ReadOnly Property CordwoodVolumeFlag As Short Implements ISpeciesNationalVolumeParameters.CordwoodVolumeFlag
        Get
            Return CdPFlg
        End Get
    End Property


    Public ReadOnly Property CubicFootVolumeSecondaryFlag As Short Implements ISpeciesNationalVolumeParameters.CubicFootVolumeSecondaryFlag
        Get
            Return CuSFlg
        End Get
    End Property


    Public ReadOnly Property CordwoodVolumeFlagSecondaryFlag As Short Implements ISpeciesNationalVolumeParameters.CordwoodVolumeFlagSecondaryFlag
        Get
            ' Returns CdSFlg, read from CordwoodSecondaryFlag. CordwoodVolumeFlag returns the
            ' primary CdPFlg from the CordwoodVolumeFlag column instead.
            Return CdSFlg
        End Get
    End Property

    Public ReadOnly Property VolumeFlagSecondary As Short Implements ISpeciesNationalVolumeParameters.VolumeFlagSecondary
        Get
            ' Returns SPFlg, read from SecondaryProductFlag. It is not one of the per-volume
            ' secondary flags CuSFlg or CdSFlg.
            Return SPFlg
        End Get
    End Property

    Public ReadOnly Property LogCountPrimary As Single Implements ISpeciesNationalVolumeParameters.LogCountPrimary
        Get
            Return NoLogP
        End Get
    End Property


    Public ReadOnly Property LogCountSecondary As Single Implements ISpeciesNationalVolumeParameters.LogCountSecondary
        Get
            Return NoLogS
        End Get
    End Property


    Public ReadOnly Property ProductCode As String Implements ISpeciesNationalVolumeParameters.ProductCode
        Get
            Return Prod
        End Get
    End Property


    Public ReadOnly Property LiveFlag As String Implements ISpeciesNationalVolumeParameters.LiveFlag
        Get
            ' The interface exposes this as text, so whatever the LiveFlag column stores, for
            ' example a single letter or a number, is passed on as a string without
            ' interpretation.
            Return LiveFlg
        End Get
    End Property


    Public ReadOnly Property StandBasalArea As Short Implements ISpeciesNationalVolumeParameters.StandBasalArea
        Get
            Return BA
        End Get
    End Property


    Public ReadOnly Property StandSiteIndex As Short Implements ISpeciesNationalVolumeParameters.StandSiteIndex
        Get
            Return SI
        End Get
    End Property


    Public ReadOnly Property CruiseType As String Implements ISpeciesNationalVolumeParameters.CruiseType
        Get
            Return [CType]
        End Get
    End Property


    ''' <summary>
    ''' Private with an Implements clause means the member is callable only through the
    ''' interface. The ISpeciesNationalVolumeParameters_ prefix keeps its name from clashing
    ''' with the field of the same name that it returns. The same holds for every member down to
    ''' the constructors.
    ''' </summary>
    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesCorrectionFactor As String Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesCorrectionFactor
        Get
            ' Returns the correction factor as stored text. Neither this getter nor Fetch parses
            ' it, so a caller that needs a number must convert it and handle text that is not
            ' numeric.
            Return MerchantabilityRulesCorrectionFactor
        End Get
    End Property

    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesEvenOdd As Short Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesEvenOdd
        Get
            ' A Short loaded with CShort. The getter adds no validation, so any value that fit the
            ' Short range during the load is returned as is.
            Return MerchantabilityRulesEvenOdd
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesOptionalVariable As Short Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesOptionalVariable
        Get
            Return MerchantabilityRulesOptionalVariable
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesMaximumLength As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesMaximumLength
        Get
            ' This and the rules below are plain Single reads with no range check. A negative
            ' stored length, for example, comes back unchanged.
            Return MerchantabilityRulesMaximumLength
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesMinimumLengthCuFt As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesMinimumLengthCuFt
        Get
            Return MerchantabilityRulesMinimumLengthCuFt
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesMerchantableLengthCuFt As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesMerchantableLengthCuFt
        Get
            Return MerchantabilityRulesMerchantableLengthCuFt
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesMinimumLengthBdFt As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesMinimumLengthBdFt
        Get
            Return MerchantabilityRulesMinimumLengthBdFt
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesMerchantableLengthBdFt As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesMerchantableLengthBdFt
        Get
            Return MerchantabilityRulesMerchantableLengthBdFt
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesMinimumTopDiaInsideBarkPrimary As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesMinimumTopDiaInsideBarkPrimary
        Get
            Return MerchantabilityRulesMinimumTopDiaInsideBarkPrimary
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesMinimumTopDiaInsideBarkSecondary As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesMinimumTopDiaInsideBarkSecondary
        Get
            Return MerchantabilityRulesMinimumTopDiaInsideBarkSecondary
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesStumpHeight As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesStumpHeight
        Get
            ' Returns the rules-table stump height. The public StumpHeight property returns Stump,
            ' from the StumpHeight column, instead.
            Return MerchantabilityRulesStumpHeight
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesTrimAllowance As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesTrimAllowance
        Get
            Return MerchantabilityRulesTrimAllowance
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesBarkThicknessRatio As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesBarkThicknessRatio
        Get
            ' Returns the rules-table bark ratio. BarkThicknessRatio returns BTR, loaded from the
            ' DBTRatio column.
            Return MerchantabilityRulesBarkThicknessRatio
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesMinimumLengthReqForTopwood As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesMinimumLengthReqForTopwood
        Get
            Return MerchantabilityRulesMinimumLengthReqForTopwood
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesDoubleBarkThicknessBreastHeight As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesDoubleBarkThicknessBreastHeight
        Get
            ' Returns the rules-table double bark thickness. DoubleBarkThickness returns DBTBH,
            ' loaded from the DBTDBH column.
            Return MerchantabilityRulesDoubleBarkThicknessBreastHeight
        End Get
    End Property


    Private ReadOnly Property ISpeciesNationalVolumeParameters_MerchantabilityRulesMinimumDBHtoCalcBoardFoot As Single Implements ISpeciesNationalVolumeParameters.MerchantabilityRulesMinimumDBHtoCalcBoardFoot
        Get
            ' Like every explicit implementation above, it returns the loaded field as is, with
            ' nothing computed at read time.
            Return MerchantabilityRulesMinimumDBHtoCalcBoardFoot
        End Get
    End Property


    ''' <summary>
    ''' Private, so outside code cannot create an instance that skips loading from the database.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Every call opens a database connection and runs one query. Any failure inside Fetch,
    ''' such as a bad cast, a missing column or a database error, propagates out of the
    ''' constructor, and no instance is returned.
    ''' </summary>
    Public Sub New(ByVal controller As Quarara.Core.UI.IModuleController, species As Short)
        ' The species code is not checked before the query is built. Whether that code exists
        ' shows only in the rows that come back.
        Fetch(controller, species)
    End Sub

    ''' <summary>
    ''' Reads the row for one species code and copies each column into a field. A database NULL
    ''' becomes 0 for numeric fields and String.Empty for text fields, so callers cannot tell a
    ''' NULL from a stored zero or empty string.
    ''' </summary>
    Private Sub Fetch(ByVal controller As Quarara.Core.UI.IModuleController, species As Short)
        ' The species code goes into the SQL as a bare numeric literal. For example, species
        ' 202 gives "WHERE SpeciesNationalVolumeParms.SpeciesCode=202;". The aliases after
        ' "as" are the names the reader looks up below. Renaming one here without changing the
        ' matching reader("...") call makes that lookup throw.
        Dim mainQuery = "SELECT SpeciesNationalVolumeParms.Region as REGN, " &
            "        SpeciesNationalVolumeParms.Forest as FORST, " &
            "        SpeciesNationalVolumeParms.VolumeEquation as VOLEQ, " &
            "       SpeciesNationalVolumeParms.MerchDBHPrimary, " &
            "        SpeciesNationalVolumeParms.MerchDBHSecondary, " &
            "        SpeciesNationalVolumeParms.HeightMinTopDOBPrimary as HT1PRD, " &
            "        SpeciesNationalVolumeParms.HeightMinTopDOBSecondary as HT2PRD, " &
            "        SpeciesNationalVolumeParms.HeightType as HTTYPE, " &
            "        SpeciesNationalVolumeParms.UpperStemHeight1 as UPSHT1, " &
            "        SpeciesNationalVolumeParms.UpperStemHeight2 as UPSHT2, " &
            "        SpeciesNationalVolumeParms.UpperStemDiameter1 as UPSD1, " &
            "        SpeciesNationalVolumeParms.UpperStemDiameter2 as UPSD2, " &
            "        SpeciesNationalVolumeParms.ReferenceHeight as HTREF, " &
            "        SpeciesNationalVolumeParms.FlewellingAVGZ1 as AVGZ1, " &
            "        SpeciesNationalVolumeParms.FlewellingAVGZ2 as AVGZ2, " &
            "        SpeciesNationalVolumeParms.GirardFormClass as FCLASS, " &
            "        SpeciesNationalVolumeParms.DBTDBH as DBTBH, " &
            "        SpeciesNationalVolumeParms.DBTRatio as BTR, " &
            "        SpeciesNationalVolumeParms.ContractSpecies as CONSPEC, " &
            "        SpeciesNationalVolumeParms.HeightFirstLiveLimb as HTTFLL, " &
            "        SpeciesNationalVolumeParms.MerchTopPrimary as MTOPP, " &
            "        SpeciesNationalVolumeParms.MerchTopSecondary as MTOPS, " &
            "        SpeciesNationalVolumeParms.StumpHeight as STUMP, " &
            "       SpeciesNationalVolumeParms.TotalCUFTVolumeFlag as CUTFLG, " &
            "        SpeciesNationalVolumeParms.BoardFootVolumeFlag as BFPFLG, " &
            "        SpeciesNationalVolumeParms.MerchCUFTVolumeFlag as CUPFLG, " &
            "        SpeciesNationalVolumeParms.CordwoodVolumeFlag as CDPFLG, " &
            "        SpeciesNationalVolumeParms.MerchCUFTSecondaryFlag as CUSFLG, " &
            "        SpeciesNationalVolumeParms.CordwoodSecondaryFlag as CDSFLG, " &
            "        SpeciesNationalVolumeParms.SecondaryProductFlag as SPFLG, " &
            "        SpeciesNationalVolumeParms.PROD, " &
            "        SpeciesNationalVolumeParms.LiveFlag as LIVE, " &
            "        SpeciesNationalVolumeParms.BasalAreaAcre as BA, " &
            "        SpeciesNationalVolumeParms.SiteIndex as SI, " &
            "        SpeciesNationalVolumeParms.CruiseType as CruiseType, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesCorrectionFactor, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesEvenOdd, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesOptionalVariable, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesMaximumLength, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesMinimumLengthCuFt, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesMerchantableLengthCuFt, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesMinimumLengthBdFt, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesMerchantableLengthBdFt, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesMinimumTopDiaInsideBarkPrimary, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesMinimumTopDiaInsideBarkSecondary, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesStumpHeight, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesTrimAllowance, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesBarkThicknessRatio, " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesMinimumLengthReqForTopwood, " &
            "       SpeciesNationalVolumeParms.[MerchantabilityRulesDoubleBarkThicknessBreastHeight], " &
            "       SpeciesNationalVolumeParms.MerchantabilityRulesMinimumDBHtoCalcBoardFoot " &
            "       FROM SpeciesNationalVolumeParms " &
            "        WHERE SpeciesNationalVolumeParms.SpeciesCode=" & species.ToString() & ";"

        ' The controller must implement IVALSAVIKController, or this cast throws
        ' InvalidCastException. A Nothing controller passes the cast and then fails on the
        ' property access with NullReferenceException.
        Dim connString = CType(controller, IVALSAVIKController).DBConnectionString

        ' The nested Using blocks close the reader, command and connection even when a
        ' conversion below throws partway through the row.
        Using connection = New System.Data.OleDb.OleDbConnection(connString)
            ' The connection opens before the command is created and stays open until the reader,
            ' command and connection Using blocks end, in the reverse of their creation order.
            connection.Open()
            ' CreateCommand returns a command already bound to this connection, so its Connection
            ' property does not need to be set.
            Using command = connection.CreateCommand
                ' Text is the OleDbCommand default. Setting it makes plain that CommandText holds
                ' a raw SQL statement rather than a table or procedure name.
                command.CommandType = System.Data.CommandType.Text
                command.CommandText = mainQuery
                ' ExecuteReader runs the whole SELECT before any row is read. If the table lacks a
                ' column named in the query, this call throws before any field is assigned.
                Using reader = command.ExecuteReader
                    ' With no matching row nothing is assigned. Numeric properties then read 0
                    ' and string properties return Nothing rather than String.Empty, unlike a
                    ' row whose columns are NULL.
                    If reader.HasRows Then
                        ' Each row overwrites every field, so if several rows share the
                        ' species code, the last row read wins. The query has no ORDER BY, so
                        ' which row comes last is up to the database.
                        Do While reader.Read
                            ' DBNull.ToString returns an empty string, which is what this test
                            ' catches. A stored 0 gives "0" and passes through as 0. Every
                            ' column below follows the same pattern, and the assignments do
                            ' not depend on each other, so their order has no effect.
                            If Not String.IsNullOrEmpty(reader("AVGZ1").ToString) Then
                                ' CSng narrows a Double column to single precision; for
                                ' example, 12.3456789 is kept as about 12.34568. A text value
                                ' that is not numeric throws InvalidCastException.
                                Me.AvgZ1 = CSng(reader("AVGZ1"))
                            Else
                                ' The explicit reset to 0 matters when several rows are read.
                                ' Without it, a NULL in a later row would leave the earlier row's
                                ' value in place instead of clearing it.
                                Me.AvgZ1 = 0
                            End If
                            ' Each column is looked up by name twice, once for the empty test and
                            ' once for the conversion. Both lookups must use the same alias
                            ' string, or the conversion reads a different column from the one
                            ' tested.
                            If Not String.IsNullOrEmpty(reader("AVGZ2").ToString) Then
                                Me.AvgZ2 = CSng(reader("AVGZ2"))
                            Else
                                Me.AvgZ2 = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("BA").ToString) Then
                                ' CShort rounds to the nearest whole number, with ties going
                                ' to the even value: 2.5 becomes 2 and 3.5 becomes 4. Outside
                                ' -32768 to 32767 it throws OverflowException, which ends the
                                ' whole load.
                                Me.BA = CShort(reader("BA"))
                            Else
                                Me.BA = 0
                            End If
                            ' CShort also accepts a Boolean. If this column were a Yes/No field,
                            ' True would load as -1 and False as 0.
                            If Not String.IsNullOrEmpty(reader("BFPFLG").ToString) Then
                                Me.BfPFlg = CShort(reader("BFPFLG"))
                            Else
                                Me.BfPFlg = 0
                            End If
                            ' CSng on a text value follows the current culture. A stored "0.9"
                            ' converts to 0.9 only where the period is the decimal separator.
                            If Not String.IsNullOrEmpty(reader("BTR").ToString) Then
                                Me.BTR = CSng(reader("BTR"))
                            Else
                                Me.BTR = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("CDPFLG").ToString) Then
                                Me.CdPFlg = CShort(reader("CDPFLG"))
                            Else
                                Me.CdPFlg = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("CONSPEC").ToString) Then
                                ' CStr keeps the text as stored, including leading or trailing
                                ' spaces. Only a NULL or a fully empty value is replaced by
                                ' String.Empty.
                                Me.ConSpec = CStr(reader("CONSPEC"))
                            Else
                                Me.ConSpec = String.Empty
                            End If
                            ' PROD is the only text column selected without an alias, so this
                            ' lookup string has to match the table column name itself.
                            If Not String.IsNullOrEmpty(reader("PROD").ToString) Then
                                Me.Prod = CStr(reader("PROD"))
                            Else
                                Me.Prod = String.Empty
                            End If
                            If Not String.IsNullOrEmpty(reader("CUPFLG").ToString) Then
                                Me.CuPFlg = CShort(reader("CUPFLG"))
                            Else
                                Me.CuPFlg = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("CUTFLG").ToString) Then
                                Me.CuTFlg = CShort(reader("CUTFLG"))
                            Else
                                Me.CuTFlg = 0
                            End If
                            ' The lookup uses DBTBH because the alias replaces the column name
                            ' DBTDBH in the result set.
                            If Not String.IsNullOrEmpty(reader("DBTBH").ToString) Then
                                Me.DBTBH = CSng(reader("DBTBH"))
                            Else
                                Me.DBTBH = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("FCLASS").ToString) Then
                                Me.FClass = CShort(reader("FCLASS"))
                            Else
                                Me.FClass = 0
                            End If
                            ' CStr on a numeric value gives its digits as text, so a Forest column
                            ' holding 5 loads as "5".
                            If Not String.IsNullOrEmpty(reader("FORST").ToString) Then
                                Me.Forst = CStr(reader("FORST"))
                            Else
                                Me.Forst = String.Empty
                            End If
                            If Not String.IsNullOrEmpty(reader("HT1PRD").ToString) Then
                                Me.Ht1Prd = CSng(reader("HT1PRD"))
                            Else
                                Me.Ht1Prd = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("HT2PRD").ToString) Then
                                Me.Ht2Prd = CSng(reader("HT2PRD"))
                            Else
                                Me.Ht2Prd = 0
                            End If
                            ' HTREF goes through CShort, so a fractional reference height is
                            ' rounded here, before the property ever sees it.
                            If Not String.IsNullOrEmpty(reader("HTREF").ToString) Then
                                Me.HtRef = CShort(reader("HTREF"))
                            Else
                                Me.HtRef = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("HTTFLL").ToString) Then
                                Me.HtTFLL = CShort(reader("HTTFLL"))
                            Else
                                Me.HtTFLL = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("HTTYPE").ToString) Then
                                Me.HtType = CStr(reader("HTTYPE"))
                            Else
                                Me.HtType = String.Empty
                            End If
                            ' The result column is LIVE because of the alias, even though both the
                            ' table column and the property are called LiveFlag.
                            If Not String.IsNullOrEmpty(reader("LIVE").ToString) Then
                                Me.LiveFlg = CStr(reader("LIVE"))
                            Else
                                Me.LiveFlg = String.Empty
                            End If

                            If Not String.IsNullOrEmpty(reader("MTOPP").ToString) Then
                                Me.MTOPP = CSng(reader("MTOPP"))
                            Else
                                Me.MTOPP = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("MTOPS").ToString) Then
                                Me.MTOPS = CSng(reader("MTOPS"))
                            Else
                                Me.MTOPS = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("REGN").ToString) Then
                                Me.Regn = CShort(reader("REGN"))
                            Else
                                Me.Regn = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("VOLEQ").ToString) Then
                                Me.VolEq = CStr(reader("VOLEQ"))
                            Else
                                Me.VolEq = String.Empty
                            End If
                            ' CruiseType is both the column name and its alias, so this lookup
                            ' would still match without the "as CruiseType" in the query.
                            If Not String.IsNullOrEmpty(reader("CruiseType").ToString) Then
                                ' Me.[CType] is the field. The unbracketed CType in the
                                ' connection-string line is the conversion operator.
                                Me.[CType] = CStr(reader("CruiseType"))
                            Else
                                Me.[CType] = String.Empty
                            End If
                            If Not String.IsNullOrEmpty(reader("SI").ToString) Then
                                Me.SI = CShort(reader("SI"))
                            Else
                                Me.SI = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("SPFLG").ToString) Then
                                Me.SPFlg = CShort(reader("SPFLG"))
                            Else
                                Me.SPFlg = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("STUMP").ToString) Then
                                Me.Stump = CSng(reader("STUMP"))
                            Else
                                Me.Stump = 0
                            End If
                            ' The four upper-stem values load on their own. A NULL diameter loads
                            ' as 0 even when its matching height is set, and nothing here checks
                            ' that heights and diameters come in pairs.
                            If Not String.IsNullOrEmpty(reader("UPSD1").ToString) Then
                                Me.UpSD1 = CSng(reader("UPSD1"))
                            Else
                                Me.UpSD1 = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("UPSD2").ToString) Then
                                Me.UpSD2 = CSng(reader("UPSD2"))
                            Else
                                Me.UpSD2 = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("UPSHT1").ToString) Then
                                Me.UpSHt1 = CSng(reader("UPSHT1"))
                            Else
                                Me.UpSHt1 = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("UPSHT2").ToString) Then
                                Me.UpSHt2 = CSng(reader("UPSHT2"))
                            Else
                                Me.UpSHt2 = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("CUSFLG").ToString) Then
                                Me.CuSFlg = CShort(reader("CUSFLG"))
                            Else
                                Me.CuSFlg = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("CDSFLG").ToString) Then
                                Me.CdSFlg = CShort(reader("CDSFLG"))
                            Else
                                Me.CdSFlg = 0
                            End If
                            ' Loaded as Single, so a DBH such as 9.05 is held only to single
                            ' precision. A caller comparing it against an exact decimal threshold
                            ' may see a difference in the last digit.
                            If Not String.IsNullOrEmpty(reader("MerchDBHPrimary").ToString) Then
                                Me.DBHOB = CSng(reader("MerchDBHPrimary"))
                            Else
                                Me.DBHOB = 0
                            End If
                            If Not String.IsNullOrEmpty(reader("MerchDBHSecondary").ToString) Then
                                Me.DRCOB = CSng(reader("MerchDBHSecondary"))
                            Else
                                Me.DRCOB = 0
                            End If

                            ' This is the one merchantability rule held as a String. A NULL
                            ' here becomes String.Empty rather than 0, and no numeric
                            ' conversion is attempted.
                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesCorrectionFactor").ToString) Then
                                Me.MerchantabilityRulesCorrectionFactor = CStr(reader("MerchantabilityRulesCorrectionFactor"))
                            Else
                                Me.MerchantabilityRulesCorrectionFactor = String.Empty
                            End If

                            ' Stored fractions round half to even here, so 1.5 and 2.5 both load
                            ' as 2.
                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesEvenOdd").ToString) Then
                                Me.MerchantabilityRulesEvenOdd = CShort(reader("MerchantabilityRulesEvenOdd"))
                            Else
                                Me.MerchantabilityRulesEvenOdd = 0
                            End If

                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesOptionalVariable").ToString) Then
                                Me.MerchantabilityRulesOptionalVariable = CShort(reader("MerchantabilityRulesOptionalVariable"))
                            Else
                                Me.MerchantabilityRulesOptionalVariable = 0
                            End If

                            ' The length rules are taken as stored, with no check that minimum
                            ' lengths are below MaximumLength or that any of them is positive.
                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesMaximumLength").ToString) Then
                                Me.MerchantabilityRulesMaximumLength = CSng(reader("MerchantabilityRulesMaximumLength"))
                            Else
                                Me.MerchantabilityRulesMaximumLength = 0
                            End If

                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesMinimumLengthCuFt").ToString) Then
                                Me.MerchantabilityRulesMinimumLengthCuFt = CSng(reader("MerchantabilityRulesMinimumLengthCuFt"))
                            Else
                                Me.MerchantabilityRulesMinimumLengthCuFt = 0
                            End If

                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesMerchantableLengthCuFt").ToString) Then
                                Me.MerchantabilityRulesMerchantableLengthCuFt = CSng(reader("MerchantabilityRulesMerchantableLengthCuFt"))
                            Else
                                Me.MerchantabilityRulesMerchantableLengthCuFt = 0
                            End If

                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesMinimumLengthBdFt").ToString) Then
                                Me.MerchantabilityRulesMinimumLengthBdFt = CSng(reader("MerchantabilityRulesMinimumLengthBdFt"))
                            Else
                                Me.MerchantabilityRulesMinimumLengthBdFt = 0
                            End If

                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesMerchantableLengthBdFt").ToString) Then
                                Me.MerchantabilityRulesMerchantableLengthBdFt = CSng(reader("MerchantabilityRulesMerchantableLengthBdFt"))
                            Else
                                Me.MerchantabilityRulesMerchantableLengthBdFt = 0
                            End If

                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesMinimumTopDiaInsideBarkPrimary").ToString) Then
                                Me.MerchantabilityRulesMinimumTopDiaInsideBarkPrimary = CSng(reader("MerchantabilityRulesMinimumTopDiaInsideBarkPrimary"))
                            Else
                                Me.MerchantabilityRulesMinimumTopDiaInsideBarkPrimary = 0
                            End If

                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesMinimumTopDiaInsideBarkSecondary").ToString) Then
                                Me.MerchantabilityRulesMinimumTopDiaInsideBarkSecondary = CSng(reader("MerchantabilityRulesMinimumTopDiaInsideBarkSecondary"))
                            Else
                                Me.MerchantabilityRulesMinimumTopDiaInsideBarkSecondary = 0
                            End If

                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesStumpHeight").ToString) Then
                                Me.MerchantabilityRulesStumpHeight = CSng(reader("MerchantabilityRulesStumpHeight"))
                            Else
                                Me.MerchantabilityRulesStumpHeight = 0
                            End If

                            ' The trim allowance is only stored. Nothing in this class adds it to
                            ' or subtracts it from any length.
                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesTrimAllowance").ToString) Then
                                Me.MerchantabilityRulesTrimAllowance = CSng(reader("MerchantabilityRulesTrimAllowance"))
                            Else
                                Me.MerchantabilityRulesTrimAllowance = 0
                            End If

                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesBarkThicknessRatio").ToString) Then
                                Me.MerchantabilityRulesBarkThicknessRatio = CSng(reader("MerchantabilityRulesBarkThicknessRatio"))
                            Else
                                Me.MerchantabilityRulesBarkThicknessRatio = 0
                            End If

                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesMinimumLengthReqForTopwood").ToString) Then
                                Me.MerchantabilityRulesMinimumLengthReqForTopwood = CSng(reader("MerchantabilityRulesMinimumLengthReqForTopwood"))
                            Else
                                Me.MerchantabilityRulesMinimumLengthReqForTopwood = 0
                            End If

                            ' The query wraps this column name in square brackets, which only
                            ' delimit the identifier. The result column keeps the plain name, and
                            ' that is what this lookup uses.
                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesDoubleBarkThicknessBreastHeight").ToString) Then
                                Me.MerchantabilityRulesDoubleBarkThicknessBreastHeight = CSng(reader("MerchantabilityRulesDoubleBarkThicknessBreastHeight"))
                            Else
                                Me.MerchantabilityRulesDoubleBarkThicknessBreastHeight = 0
                            End If


                            ' This is the last assignment for the row. With a single matching row,
                            ' the next Read returns False and the fields keep exactly what this
                            ' row supplied.
                            If Not String.IsNullOrEmpty(reader("MerchantabilityRulesMinimumDBHtoCalcBoardFoot").ToString) Then
                                Me.MerchantabilityRulesMinimumDBHtoCalcBoardFoot = CSng(reader("MerchantabilityRulesMinimumDBHtoCalcBoardFoot"))
                            Else
                                Me.MerchantabilityRulesMinimumDBHtoCalcBoardFoot = 0
                            End If


                        Loop
                    End If
                End Using
            End Using
        End Using
    End Sub
End Class
