''' <summary>
''' Declares a read-only record of national volume parameters for one species, covering equation
''' choice, merchantability and height limits, bark values, volume flags, log counts and a block of
''' merchantability rules. Many values come as Primary and Secondary pairs, and several appear both
''' here and in the rules block.
''' </summary>
Public Interface ISpeciesNationalVolumeParameters

    ReadOnly Property Description() As String
    ReadOnly Property Region() As Short
    ReadOnly Property Forest() As String
    ReadOnly Property VolumeEquation() As String
    ''' <summary>
    ''' Primary and Secondary are separate members rather than one indexed value, so each consumer
    ''' must read the variant it needs explicitly.
    ''' </summary>
    ReadOnly Property MerchantabilityDBHPrimary() As Single
    ReadOnly Property MerchantabilityDBHSecondary() As Single
    ReadOnly Property HeightMinimumTopDOBPrimary() As Single
    ReadOnly Property HeightMinimumTopDOBSecondary() As Single
    ReadOnly Property HeightType() As String
    ReadOnly Property UpperStemHeightPrimary() As Single
    ReadOnly Property UpperStemHeightSecondary() As Single
    ReadOnly Property UpperStemDiameterPrimary() As Single
    ReadOnly Property UpperStemDiameterSecondary() As Single
    ReadOnly Property ReferenceHeight() As Short
    ReadOnly Property FlewellingAverageZPrimary() As Single
    ReadOnly Property FlewellingAverageZSecondary() As Single
    ReadOnly Property GirardFormClass() As Short
    ''' <summary>
    ''' DoubleBarkThickness and BarkThicknessRatio have counterparts in the MerchantabilityRules
    ''' group below, MerchantabilityRulesDoubleBarkThicknessBreastHeight and
    ''' MerchantabilityRulesBarkThicknessRatio. Reading one does not read the other.
    ''' </summary>
    ReadOnly Property DoubleBarkThickness() As Single
    ReadOnly Property BarkThicknessRatio() As Single
    ReadOnly Property ContractSpecies() As String
    ReadOnly Property HeightFirstLiveLimb() As Short
    ReadOnly Property MinimumMerchantableTopDiameterPrimary() As Single
    ReadOnly Property MinimumMerchantableTopDiameterSecondary() As Single
    ''' <summary>
    ''' StumpHeight is distinct from MerchantabilityRulesStumpHeight further down; the interface
    ''' does not tie the two together.
    ''' </summary>
    ReadOnly Property StumpHeight() As Single
    ''' <summary>
    ''' Volume flags are typed Short rather than Boolean, so callers must compare numeric values
    ''' instead of testing true or false.
    ''' </summary>
    ReadOnly Property TotalCubicVolumeFlag() As Short
    ReadOnly Property BoardFootVolumeFlag() As Short
    ReadOnly Property CubicFootVolumeFlag() As Short
    ReadOnly Property CordwoodVolumeFlag() As Short
    ReadOnly Property CubicFootVolumeSecondaryFlag() As Short
    ReadOnly Property CordwoodVolumeFlagSecondaryFlag() As Short
    ReadOnly Property VolumeFlagSecondary() As Short
    ReadOnly Property LogCountPrimary() As Single
    ReadOnly Property LogCountSecondary() As Single
    ReadOnly Property ProductCode() As String
    ReadOnly Property LiveFlag() As String
    ReadOnly Property StandBasalArea() As Short
    ReadOnly Property StandSiteIndex() As Short
    ReadOnly Property CruiseType() As String
    ''' <summary>
    ''' The correction factor is a String, while every other MerchantabilityRules member is numeric.
    ''' </summary>
    ReadOnly Property MerchantabilityRulesCorrectionFactor() As String
    ReadOnly Property MerchantabilityRulesEvenOdd() As Short
    ReadOnly Property MerchantabilityRulesOptionalVariable() As Short
    ''' <summary>
    ''' The cubic and board length limits come as separate minimum and merchantable pairs, so each
    ''' volume type is checked against its own values.
    ''' </summary>
    ReadOnly Property MerchantabilityRulesMaximumLength() As Single
    ReadOnly Property MerchantabilityRulesMinimumLengthCuFt() As Single
    ReadOnly Property MerchantabilityRulesMerchantableLengthCuFt() As Single
    ReadOnly Property MerchantabilityRulesMinimumLengthBdFt() As Single
    ReadOnly Property MerchantabilityRulesMerchantableLengthBdFt() As Single
    ReadOnly Property MerchantabilityRulesMinimumTopDiaInsideBarkPrimary() As Single
    ReadOnly Property MerchantabilityRulesMinimumTopDiaInsideBarkSecondary() As Single
    ReadOnly Property MerchantabilityRulesStumpHeight() As Single
    ReadOnly Property MerchantabilityRulesTrimAllowance() As Single
    ReadOnly Property MerchantabilityRulesBarkThicknessRatio() As Single
    ReadOnly Property MerchantabilityRulesMinimumLengthReqForTopwood() As Single
    ReadOnly Property MerchantabilityRulesDoubleBarkThicknessBreastHeight() As Single
    ReadOnly Property MerchantabilityRulesMinimumDBHtoCalcBoardFoot() As Single
End Interface
