' Declares an analysis project that exposes its generator collection, file names, size and paths,
' audit fields and state flags. Save, Remove and Reset are its lifecycle operations, and
' property-change notifications let bound views follow edits to the writable fields.
Imports System.ComponentModel
Imports Quarara.Business.Validation.Core

Namespace ProjectManagement
    Public Interface IAnalysisProject
        Inherits INotifyPropertyChanged

        ReadOnly Property ProjectID As Guid
        ReadOnly Property Description As String
        ''' <summary>
        ''' Read-only, so callers change generators through IAnalysisGenerators rather than
        ''' replacing the collection.
        ''' </summary>
        ReadOnly Property Generators As IAnalysisGenerators
        Property TUNFileSize As Integer
        Property TUNFileName() As String
        Property REFFileName() As String
        Property CFIDataPath As String
        Property ProjectPath As String
        ReadOnly Property CreatedDate As Date
        ReadOnly Property UpdatedDate As Date
        ReadOnly Property LastUpdateUser As String
        ReadOnly Property IsDeleted As Boolean
        ReadOnly Property IsDirty As Boolean
        ReadOnly Property IsNew As Boolean
        ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection

        Sub Save()
        Sub Remove()
        Sub Reset()

    End Interface
End Namespace
