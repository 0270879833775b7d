' Declares a bindable list of analysis generators addressed by file name, plus the generator item
' itself. The item belongs to one project, raises property-change notifications and reports its
' state flags and broken error checks.
Imports System.ComponentModel
Imports Quarara.Business.Validation.Core

Namespace ProjectManagement
    Public Interface IAnalysisGenerators
        Inherits IBindingList

        Function ContainsFileName(ByVal filename As String) As Boolean
        Function ItemByFileName(ByVal filename As String) As IAnalysisGenerator
        ''' <summary>
        ''' A String argument binds to this overload rather than the inherited IList.Remove(Object),
        ''' so strings are always treated as file names.
        ''' </summary>
        Sub Remove(ByVal filename As String)
        Function AddAnalysisGenerator(ByVal projectID As Guid, ByVal filename As String) As IAnalysisGenerator

    End Interface

    Public Interface IAnalysisGenerator
        Inherits INotifyPropertyChanged

        ReadOnly Property ID As Guid
        ReadOnly Property ProjectID As Guid
        Property FileName() As String
        ReadOnly Property IsDeleted As Boolean
        ReadOnly Property IsDirty As Boolean
        ReadOnly Property IsNew As Boolean
        ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection

    End Interface
End Namespace
