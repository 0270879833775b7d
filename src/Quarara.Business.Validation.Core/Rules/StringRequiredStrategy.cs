using Microsoft.VisualBasic;

namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>
    /// Validates the string required strategy.
    /// </summary>
    public class StringRequiredStrategy : ValidationStrategy
    {
        /// <summary>
        /// Strategy name used as the second segment of ValidationRule.Name.
        /// </summary>
        private const string THIS_NAME = "StringRequired";

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.StringRequiredStrategy class.
        /// </summary>
        public StringRequiredStrategy() : base(THIS_NAME)
        {
        }

        /// <summary>Validates the specified value.</summary>
        /// <param name="target">The target object.</param>
        /// <param name="value">The value to be validated.</param>
        /// <returns>
        /// True if validated, false if not validated.
        /// </returns>
        public override bool Validate(object target, string value)
        {
            var check = default(bool);

            IValidationRule rule = Context;

            // Same test as StringNotEmpty, with different wording: null or "" fails, while
            // whitespace passes.
            if (Strings.Len(value) == 0)
            {
                rule.SetResultDescription(
                    string.Format("{0} required. {1}", rule.FieldName, rule.CustomValidationMessage));
                check = false;
            }
            else
            {
                rule.SetResultDescription(
                    string.Format("Required {0} specified. {1}", rule.FieldName, rule.CustomValidationMessage));
                check = true;
            }

            return check;
        }
    }
}
