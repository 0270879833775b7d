Imports Quarara.Business.Validation.Core.Infrastructure

Namespace Infrastructure
    ''' <summary>
    ''' Query definition factory of this module: a validation rule and a rule collection both get a
    ''' ValidationEditQueryDefinition. Any other type returns Nothing.
    ''' </summary>
    Public Class CFIQueryBuilder
        Implements IQueryDefinitionFactory

        Public Function QueryDefinitionFactory(ByVal requestingObject As Object) As IQueryDefinition Implements IQueryDefinitionFactory.QueryDefinitionFactory
            Dim theReturnQueryDefinition As IQueryDefinition = Nothing
            Select Case requestingObject.GetType.Name
                Case GetType(Validation).Name, GetType(ValidationCollection).Name
                    theReturnQueryDefinition = New ValidationEditQueryDefinition
            End Select
            Return theReturnQueryDefinition
        End Function

    End Class

    ''' <summary>
    ''' The name the rule collection uses for the module's query definition factory.
    ''' </summary>
    Public Class ValidationQueryDefinitions
        Inherits CFIQueryBuilder
    End Class
End Namespace
