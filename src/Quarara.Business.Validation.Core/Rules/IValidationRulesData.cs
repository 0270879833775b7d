using System.Collections.Generic;

namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>The rule list of an IValidationRules and the strategies its rules use.</summary>
    public interface IValidationRulesData : IList<IValidationRule>
    {
        IValidationStrategy CreateStrategy(ValidationType checkType);
    }
}
