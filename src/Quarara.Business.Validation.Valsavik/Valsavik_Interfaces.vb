Imports Quarara.Business.Validation.Core

''' <summary>
''' A validation rule of this module: adds the subject category and types its child conditions
''' as ICFIValidationCollection.
''' </summary>
Public Interface ICFIValidation
    Inherits IValidation
    Property Category As SubjectType
    Shadows Property ConditionCollection As ICFIValidationCollection
    Sub OnPropertyChanged(ByVal fieldname As String)
    Sub SetOriginal()
End Interface

''' <summary>
''' Shadows the base members so they return ICFIValidation; ValidationCollection implements both
''' forms.
''' </summary>
Public Interface ICFIValidationCollection
    Inherits IValidationCollection
    Shadows Function ItemByKey(ByVal validationID As Guid) As ICFIValidation
    Shadows Function Add(ByVal projectID As Guid, ByVal parentRuleID As Guid) As ICFIValidation

End Interface

Public Interface ICFIValidationService
    Inherits IValidationService
    ''' <summary>
    ''' Same result as GetValidationRuleCollection, typed for this module.
    ''' </summary>
    Function GetCFIValidationRuleCollection(ByVal projectID As Guid) As ICFIValidationCollection
    Function GetCFIValidation(ByVal projectID As Guid) As ICFIValidation
End Interface
