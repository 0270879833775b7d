using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>Validates the equal strategy.</summary>
    public class EqualStrategy : ValidationStrategy
    {
        /// <summary>
        /// Strategy name passed to the base class; it appears as the second segment of
        /// ValidationRule.Name.
        /// </summary>
        private const string THIS_NAME = "EqualTo";

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.EqualStrategy class.
        /// </summary>
        public EqualStrategy() : base(THIS_NAME)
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

            // An empty or null value is not checkable and fails without comparing or setting a
            // result description.
            if (rule.Checkable(value))
            {
                // Numeric input is compared as numbers so that "9" ranks below "10"; other input
                // falls back to ordinal string comparison.
                if (Information.IsNumeric(value) && Information.IsNumeric(rule.CheckValue))
                    compareResult =
                        Conversions.ToDouble(value).CompareTo(
                            Conversions.ToDouble(rule.CheckValue));
                else
                    compareResult = value.CompareTo(rule.CheckValue);
            }
            else
            {
                return false;
            }
            // The description is set on both outcomes so the rule always reports the result of its
            // latest check.
            if (compareResult == 0)
            {
                rule.SetResultDescription(
                    string.Format("{0} equal to {1}. {2}", rule.FieldName, rule.CheckValue,
                        rule.CustomValidationMessage));
                check = true;
            }
            else
            {
                rule.SetResultDescription(
                    string.Format("{0} not equal to {1}. {2}", rule.FieldName, rule.CheckValue,
                        rule.CustomValidationMessage));
                check = false;
            }

            return check;
        }
    }
}
