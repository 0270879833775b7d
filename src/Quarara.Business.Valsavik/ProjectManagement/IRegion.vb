' Declares a region record with editable code, names and index, read-only audit fields, state
' flags and broken error checks, persisted through Save or Remove.
Imports Quarara.Business.Validation.Core

Namespace ProjectManagement
    Public Interface IRegion

        ReadOnly Property RegionID As Guid
        Property RegionCode As String
        Property RegionName As String
        Property AreaName As String
        Property RegionIndex As Integer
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
