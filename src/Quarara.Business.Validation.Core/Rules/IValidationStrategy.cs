/*
 * Pluggable check logic that runs a rule against a value.
 */
namespace Quarara.Business.Validation.Core.Rules
{
    public interface IValidationStrategy
    {
        IValidationRule Context { get; set; }
        string StrategyName { get; }
        bool Validate(object target, string value);
    }

}
