using Microsoft.VisualBasic;

namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>
    /// Validates the string empty strategy.
    /// </summary>
    public class StringEmptyStrategy : ValidationStrategy
    {
        /// <summary>
        /// Strategy name used as the second segment of ValidationRule.Name.
        /// </summary>
        private const string THIS_NAME = "StringEmpty";

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.StringEmptyStrategy class.
        /// </summary>
        public StringEmptyStrategy() : base(THIS_NAME)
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

            // Strings.Len returns 0 for null, so both null and "" count as empty; whitespace
            // counts as content.
            if (Strings.Len(value) > 0)
            {
                rule.SetResultDescription(
                    string.Format("{0} must be empty. {1}", rule.FieldName,
                                  rule.CustomValidationMessage));
                check = false;
            }
            else
            {
                rule.SetResultDescription(string.Format("{0} empty. {1}", rule.FieldName,
                    rule.CustomValidationMessage));
                check = true;
            }

            return check;
        }
    }
}
