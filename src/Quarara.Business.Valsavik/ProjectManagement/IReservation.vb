' Declares a reservation record linked to an agency through AgencyID. It has editable codes,
' names, program fields, three state fields and a trust flag, plus audit fields and state flags,
' and is persisted through Save or Remove.
Imports System.ComponentModel
Namespace ProjectManagement
    Public Interface IReservation

        ReadOnly Property ID As Guid
        Property AgencyID As Guid
        Property Code As String
        Property Name As String
        Property ForestName As String
        Property ProgramCategory As String
        Property ProgramType As String
        Property State1 As String
        Property State2 As String
        Property State3 As String
        Property TrustResponsibility As Boolean
        ReadOnly Property CreatedDate As Date
        ReadOnly Property UpdatedDate As Date
        ReadOnly Property LastUpdateUser As String
        ReadOnly Property IsDeleted As Boolean
        ReadOnly Property IsDirty As Boolean
        ReadOnly Property IsNew As Boolean
        ''' <summary>
        ''' Qualified as Validation.Core because this file imports only System.ComponentModel.
        ''' </summary>
        ReadOnly Property BrokenErrorChecks As Validation.Core.IBrokenErrorCheckRulesCollection


        Sub Save()
        Sub Remove()


    End Interface
End Namespace
