/*
 * A list of rules validated together against one target.
 */
namespace Quarara.Business.Validation.Core.Rules
{
    public interface IValidationRules
    {

        IValidationRulesData RuleList { get; set; }
        int Indent { get; set; }
        string ResultDescription { get; }
        bool Validate(object target);

    }

}
