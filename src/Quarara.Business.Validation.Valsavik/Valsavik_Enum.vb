''' <summary>
''' Defines shared types. AddErrorChecks switches on ErrorCheckedRecordType through
''' IErrorCheckedObject.RecordType to pick table checks, and ICFIValidation.Category holds a
''' SubjectType.
''' </summary>
Public Enum ErrorCheckedRecordType
    Plot = 0
    Tree = 1
    Regen = 2
    Fuels = 3
    TreeCalculation = 4
End Enum
Public Interface IErrorCheckedObject
    ReadOnly Property RecordType() As ErrorCheckedRecordType
    ReadOnly Property RecordID() As Guid
    ReadOnly Property BrokenErrorChecks() As Quarara.Business.Validation.Core.IBrokenErrorCheckRulesCollection
    ReadOnly Property IsValid() As Boolean
End Interface
Public Enum SubjectType
    Plot = 1
    Tree = 2
    Regen = 3
    Fuels = 4
    InActive = 5
End Enum

Public Enum ErrorCheckFlagType
    PlotOrLiveTree = 1
    HarvestTree = 2
    MortalityTree = 3
    PreviousMortHarvTree = 4
End Enum
