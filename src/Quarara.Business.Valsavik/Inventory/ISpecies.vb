' Read-only species description: identifiers, names, taxonomy and merchantability standards.
Namespace Inventory

    ''' <summary>
    ''' Interface definition for Species
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface ISpecies

        ReadOnly Property SpeciesID As Guid
        ''' <summary>
        ''' Int32 here, while IRegen and DefineSpecies take species codes as Int16.
        ''' </summary>
        ReadOnly Property SpeciesCode As Int32
        ReadOnly Property SpeciesName As String
        ReadOnly Property CoopSpeciesCode As String
        ReadOnly Property NickName As String
        ReadOnly Property Family As String
        ReadOnly Property Genus As String
        ReadOnly Property MerchStandards As ISpeciesMerchStandards

    End Interface

End Namespace
