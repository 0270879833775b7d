' Declares a bindable collection of application columns keyed by Guid, which receives a library
' controller and saves as a whole. Each column item describes a table column with its type and
' category identifiers and an optional code list, and exposes state flags and broken error checks.
Imports Quarara.Business.Core
Imports System.ComponentModel
Imports Quarara.Business.Validation.Core

Namespace ProjectManagement
    Public Interface IAppColumns
        Inherits IBindingList

        Function ContainsKey(ByVal key As Guid) As Boolean
        Function ItemByKey(ByVal key As Guid) As IAppColumn
        Sub SetController(ByVal controller As ILibraryController)
        Sub AddAppColumn(ByVal appID As Guid)
        Sub save()
    End Interface

    Public Interface IAppColumn

        ReadOnly Property AppColumnID As Guid
        ReadOnly Property TableID As Integer
        ReadOnly Property TableName As String
        ReadOnly Property DataTypeID As Integer
        ReadOnly Property CategoryTypeID As Integer
        ReadOnly Property ColumnName As String
        ReadOnly Property Description As String
        ''' <summary>
        ''' Sorted by key with the default string comparer, so codes enumerate in that order.
        ''' </summary>
        ReadOnly Property CodeList As SortedDictionary(Of String, String)
        ''' <summary>
        ''' The only writable member of IAppColumn; every other column detail can only be read here.
        ''' </summary>
        Property Active As Boolean
        ReadOnly Property IsDeleted As Boolean
        ReadOnly Property IsNew As Boolean
        ReadOnly Property IsDirty As Boolean
        ReadOnly Property BrokenErrorChecking As IBrokenErrorCheckRulesCollection
    End Interface

End Namespace
