/*
 * Supplies SQL-style text for create, retrieve, update, delete, purge and list operations, chosen
 * by a factory for each requesting object.
 */
namespace Quarara.Business.Validation.Core.Infrastructure
{
    public interface IQueryDefinition
    {
        string CreateText();
        string RetrieveText();
        string UpdateText();
        string DeleteText();
        string PurgeText();
        string ListText();
    }

    public interface IQueryDefinitionFactory
    {
       IQueryDefinition QueryDefinitionFactory(object requestingObject);
    }

}
