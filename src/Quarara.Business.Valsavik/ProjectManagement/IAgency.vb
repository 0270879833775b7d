' Declares an agency record linked to a region through RegionID, with editable code and name,
' read-only audit fields, New, Dirty and Deleted flags, broken error checks, and Save and Remove
' as its persistence operations.
Imports Quarara.Business.Validation.Core

Namespace ProjectManagement
    Public Interface IAgency
        ReadOnly Property AgencyID As Guid
        Property RegionID As Guid
        Property AgencyCode As String
        Property AgencyName As String
        ReadOnly Property CreatedDate As Date
        ReadOnly Property UpdatedDate As Date
        ReadOnly Property LastUpdateUser As String
        ReadOnly Property IsDeleted As Boolean
        ReadOnly Property IsDirty As Boolean
        ReadOnly Property IsNew As Boolean
        ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection

        Sub Save()
        Sub Remove()
    End Interface
End Namespace
