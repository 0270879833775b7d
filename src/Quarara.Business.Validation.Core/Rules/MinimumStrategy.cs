using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>
    /// Validates the minimum strategy.
    /// </summary>
    public class MinimumStrategy : ValidationStrategy
    {
        /// <summary>
        /// Strategy name used as the second segment of ValidationRule.Name.
        /// </summary>
        private const string THIS_NAME = "Minimum";

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.MinimumStrategy class.
        /// </summary>
        public MinimumStrategy() : base(THIS_NAME)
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

            if (rule.Checkable(value))
            {
                if (Information.IsNumeric(value) && Information.IsNumeric(rule.CheckValue))
                    compareResult =
                        Conversions.ToDouble(value).CompareTo(
                            Conversions.ToDouble(rule.CheckValue));
                else
                    compareResult = value.CompareTo(rule.CheckValue);
            }
            else
                compareResult = 1;

            // Inclusive: a value equal to CheckValue passes.
            if (compareResult >= 0)
            {
                rule.SetResultDescription(
                    string.Format("{0} equal or greater than {1}. {2}", rule.FieldName, rule.CheckValue,
                        rule.CustomValidationMessage));
                check = true;
            }
            else
            {
                rule.SetResultDescription(
                    string.Format("{0} less than {1}. {2}", rule.FieldName, rule.CheckValue,
                        rule.CustomValidationMessage));
                check = false;
            }

            return check;
        }
    }
}
