Imports Quarara.Business.Validation.Core

''' <summary>
''' Shadows the base members so they return ICFIValidation; ValidationCollection implements both
''' forms.
''' </summary>
Public Interface ICFIValidationCollection
    Inherits IValidationCollection
    Shadows Function ItemByKey(ByVal validationID As Guid) As ICFIValidation
    Shadows Function Add(ByVal projectID As Guid, ByVal validationID As Guid) As ICFIValidation

End Interface

Public Interface ICFIValidationService
    Inherits IValidationService
    ''' <summary>
    ''' Same result as GetValidationRuleCollection, typed for this module.
    ''' </summary>
    Function GetCFIValidationRuleCollection(ByVal projectID As Guid) As ICFIValidationCollection
    Function GetCFIValidation(ByVal projectID As Guid) As ICFIValidation
End Interface
