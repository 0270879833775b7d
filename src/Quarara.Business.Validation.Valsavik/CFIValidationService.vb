Imports Quarara.Business.Validation.Core
Imports System.Collections.Generic

Public Class CFIValidationService
    Inherits ValidationServiceBase
    Implements ICFIValidationService

    ''' <summary>
    ''' Keyed by the target type's simple Name, so one rule list is shared by all objects of
    ''' that type.
    ''' </summary>
    Private ErrorCheckRulesLists As New SortedDictionary(Of String, Object)
    ''' <summary>
    ''' Reuses the cached list for the target's type and only repoints it with SetTarget; throws
    ''' ArgumentNullException when targetObject is Nothing.
    ''' </summary>
    Public Overrides Function NewErrorCheckRules(targetObject As Object) As IErrorCheckRules
        Dim newList As IErrorCheckRules = Nothing
        If targetObject Is Nothing Then Throw New ArgumentNullException("targetObject", String.Format("Parameter required for {0}.NewErrorCheckRules", Me.GetType().Name))
        If Not ErrorCheckRulesLists.ContainsKey(targetObject.GetType().Name) Then
            newList = New CFIErrorCheckRules(targetObject)
            ErrorCheckRulesLists.Add(targetObject.GetType().Name, newList)
        Else
            newList = CType(ErrorCheckRulesLists(targetObject.GetType().Name), ErrorCheckRules)
            newList.SetTarget(targetObject)
        End If
        Return newList
    End Function
    Public Function GetCFIValidationRuleCollection(projectID As Guid) As ICFIValidationCollection Implements ICFIValidationService.GetCFIValidationRuleCollection
        Return GetValidationRuleCollection(projectID)
    End Function

    Public Overrides Function GetValidationRuleCollection(projectID As Guid) As IValidationCollection
        Return ValidationCollection.GetValidationCollection(projectID, ConnectionString)
    End Function

    Public Function GetCFIValidation(projectID As Guid) As ICFIValidation Implements ICFIValidationService.GetCFIValidation
        Return GetValidation(projectID)
    End Function

    Public Overrides Function GetValidation(projectID As Guid) As IValidation
        Return New Validation(projectID)
    End Function
    ''' <summary>
    ''' Adds checks only when no cache key equals Target.ToString(). Target must implement
    ''' IErrorCheckedObject, or CType throws InvalidCastException.
    ''' </summary>
    Public Overloads Overrides Sub AddErrorChecks(errorCheckRulesList As IErrorCheckRules)
        If Not ErrorCheckRulesLists.ContainsKey(errorCheckRulesList.Target.ToString()) Then
            Select Case CType(errorCheckRulesList.Target, IErrorCheckedObject).RecordType
                Case ErrorCheckedRecordType.Plot
                    AddPlotChecks(errorCheckRulesList)
                Case ErrorCheckedRecordType.Tree
                    AddTreeChecks(errorCheckRulesList)
                Case ErrorCheckedRecordType.Regen
                    AddRegenChecks(errorCheckRulesList)
                Case ErrorCheckedRecordType.Fuels
                    AddFuelsChecks(errorCheckRulesList)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Replaces the whole cache. Each type gets a list bound to the shared placeholder lkup
    ''' until NewErrorCheckRules sets a real target.
    ''' </summary>
    Public Overrides Sub PreLoadErrorChecks(ParamArray typeList() As Type)
        Dim errorCheckRulesList As IErrorCheckRules = Nothing
        Dim lkup = New Object
        ErrorCheckRulesLists = New SortedDictionary(Of String, Object)
        If typeList.Length > 0 Then
            For Each item As Type In typeList
                If Not ErrorCheckRulesLists.ContainsKey(item.Name) Then
                    errorCheckRulesList = New CFIErrorCheckRules(lkup)
                    ErrorCheckRulesLists.Add(item.Name, errorCheckRulesList)
                End If
                ' Matching is by simple type name, so any type named Plot, Tree, Regen or
                ' Fuels gets these checks. Other names get an empty list.
                Select Case item.Name
                    Case "Plot"
                        AddPlotChecks(errorCheckRulesList)
                    Case "Tree"
                        AddTreeChecks(errorCheckRulesList)
                    Case "Regen"
                        AddRegenChecks(errorCheckRulesList)
                    Case "Fuels"
                        AddFuelsChecks(errorCheckRulesList)
                    Case Else

                End Select
            Next
        End If
    End Sub

    Private Sub AddPlotChecks(ByVal errorCheckRulesList As IErrorCheckRules)
        'Plots, plot measurements, plot custom measurements, tree measurements, tree custom measurements, plot update queries, tree update queries, plot inserts, tree inserts
        Dim TableList As New ArrayList
        TableList.AddRange(New String() {"Plots", "PlotMeasurements", "PlotCustomMeasurements"})
        AddChecks(errorCheckRulesList, TableList)
    End Sub

    Private Sub AddTreeChecks(ByVal errorCheckRulesList As IErrorCheckRules)
        'Plots, plot measurements, plot custom measurements, tree measurements, tree custom measurements, plot update queries, tree update queries, plot inserts, tree inserts
        Dim TableList As New ArrayList
        TableList.AddRange(New String() {"Trees", "TreeMeasurements", "TreeCustomMeasurements"})
        AddChecks(errorCheckRulesList, TableList)
    End Sub

    Private Sub AddRegenChecks(ByVal errorCheckRulesList As IErrorCheckRules)
        'Plots, plot measurements, plot custom measurements, tree measurements, tree custom measurements, plot update queries, tree update queries, plot inserts, tree inserts
        Dim TableList As New ArrayList
        TableList.AddRange(New String() {"RegenMeasurements", "RegenCustomMeasurements"})
        AddChecks(errorCheckRulesList, TableList)
    End Sub


    Private Sub AddFuelsChecks(ByVal errorCheckRulesList As IErrorCheckRules)
        'Plots, plot measurements, plot custom measurements, tree measurements, tree custom measurements, plot update queries, tree update queries, plot inserts, tree inserts
        Dim TableList As New ArrayList

    End Sub

    ''' <summary>
    ''' Loads the rules of each table in order and registers one QUARARAValidator.Validate check
    ''' per rule, with the rule's field name in its args.
    ''' </summary>
    Private Sub AddChecks(errorCheckRulesList As IErrorCheckRules, ByVal tableList As ArrayList)

        Dim rules As Core.Rules.IValidationRules = Nothing
        For Each tableName As String In tableList
            rules = New Valsavik.Rules.CFIValidationRules(Me.ConnectionString, tableName, 0)
            For Each rule As Core.Rules.IValidationRule In rules.RuleList
                Dim args As New Core.Rules.ValidationRuleArgs(rule.FieldName, rule)
                errorCheckRulesList.AddCheck(AddressOf QUARARAValidator.Validate, args)
            Next
        Next

    End Sub

End Class
