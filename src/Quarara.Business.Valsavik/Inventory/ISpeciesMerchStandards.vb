' Declares a read-only contract for one species' merchandising standards. It covers integer limits
' for top diameters, minimum diameters, basal-area and frequency thresholds and log length,
' together with string-valued equation settings for volume, taper, site index, form class and
' heights.
Namespace Inventory
    ''' <summary>
    ''' Every member is read-only, so callers can read standards through this interface but never
    ''' change them.
    ''' </summary>
    Public Interface ISpeciesMerchStandards


        ''' <summary>
        ''' Integer here while ITree.SpeciesCode is Short, so matching a tree to its standards
        ''' widens the tree's code implicitly.
        ''' </summary>
        ReadOnly Property SpeciesCode As Integer
        ReadOnly Property BIAProjectID As Guid
        ReadOnly Property WoodlandKey As Integer
        ReadOnly Property CFIIndex As Integer
        ReadOnly Property CUFTTopDOB As Integer
        ReadOnly Property BDFTTopDOB As Integer
        ReadOnly Property DBHFrequencyMin As Integer
        ReadOnly Property DBHBasalAreaMin As Integer
        ReadOnly Property CUFTMinDBH As Integer
        ReadOnly Property BDFTMinDBH As Integer
        ReadOnly Property LogLength As Integer
        ReadOnly Property VolumeEquation As String
        ReadOnly Property ScaleRule As Integer
        ReadOnly Property TaperCoop As String
        ReadOnly Property TaperCoopSubregion As Integer
        ReadOnly Property SiteIndexEquation As String
        ReadOnly Property FormClassEquation As String
        ReadOnly Property TotalHeightEquation As String
        ReadOnly Property CUFTHeightEquation As String
        ReadOnly Property BDFTHeightEquation As String


    End Interface
End Namespace
