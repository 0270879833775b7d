using Microsoft.VisualBasic;

namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>
    /// Validates the string not empty strategy.
    /// </summary>
    public class StringNotEmptyStrategy : ValidationStrategy
    {
        /// <summary>
        /// Strategy name used as the second segment of ValidationRule.Name.
        /// </summary>
        private const string THIS_NAME = "StringNotEmpty";

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.StringNotEmptyStrategy class.
        /// </summary>
        public StringNotEmptyStrategy() : base(THIS_NAME)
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

            // Strings.Len returns 0 for null, so null fails as well as ""; a value of only spaces
            // passes.
            if (Strings.Len(value) == 0)
            {
                rule.SetResultDescription(
                    string.Format("{0} cannot be empty. {1}", rule.FieldName,
                                  rule.CustomValidationMessage));
                check = false;
            }
            else
            {
                rule.SetResultDescription(
                    string.Format("{0} specified. {1}", rule.FieldName, rule.CustomValidationMessage));
                check = true;
            }

            return check;
        }
    }
}
