/*
 * Interfaces for a bindable list of broken checks, which can look up the first broken check of a
 * field, and for one broken check's name, description and field.
 */
using System.ComponentModel;
using Quarara.Business.Validation.Core.Infrastructure;

namespace Quarara.Business.Validation.Core
{
    public interface IBrokenErrorCheckRulesCollection : IBindingList
    {
        IBrokenErrorCheck GetFirstBrokenCheck(string fieldname);
        string ToString();
    }
        
    public interface IBrokenErrorCheck
    {
        string ErrorCheckName { get; }
        string Description { get; }
        string FieldName { get; }
    }

}
