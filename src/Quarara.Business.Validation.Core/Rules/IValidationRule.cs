/*
 * Contract for one validation rule. It names the field to read and the value to compare, delegates
 * the check to a swappable strategy, and exposes a result description and indent.
 */
namespace Quarara.Business.Validation.Core.Rules
{
    public interface IValidationRule
    {

        string Name { get; }
        string FieldName { get; }
        string CheckValue { get; }
        string ValidationNumber { get; }
        int Indent { get; set; }
        string ResultDescription { get; }
        string CustomValidationMessage { get; }
        IValidationStrategy ValidationStrategy { get; set; }
        bool Validate(object target, string value);
        void SetResultDescription(string description);
        bool Checkable(string value);

    }

}
