using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>Validates the not equal strategy.</summary>
    public class NotEqualStrategy : ValidationStrategy
    {
        /// <summary>
        /// Strategy name used as the second segment of ValidationRule.Name.
        /// </summary>
        private const string THIS_NAME = "NotEqualTo";

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.NotEqualStrategy class.
        /// </summary>
        public NotEqualStrategy() : base(THIS_NAME)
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
            bool check;
            int compareResult;

            IValidationRule rule = Context;

            // An empty or null value passes without a comparison or a result description.
            if (rule.Checkable(value))
            {
                // Numeric values compare as numbers, so "05" and "5" count as equal and fail this
                // rule.
                if (Information.IsNumeric(value) && Information.IsNumeric(rule.CheckValue))
                    compareResult =
                        Conversions.ToDouble(value).CompareTo(
                            Conversions.ToDouble(rule.CheckValue));
                else
                    compareResult = value.CompareTo(rule.CheckValue);
            }
            else
            {
                return true;
            }

            if (compareResult != 0)
            {
                rule.SetResultDescription(
                    string.Format("{0} not equal to {1}. {2}", rule.FieldName, rule.CheckValue,
                                  rule.CustomValidationMessage));
                check = true;
            }
            else
            {
                rule.SetResultDescription(
                    string.Format("{0} equal to {1}. {2}", rule.FieldName, rule.CheckValue,
                                  rule.CustomValidationMessage));
                check = false;
            }

            return check;
        }
    }
}
