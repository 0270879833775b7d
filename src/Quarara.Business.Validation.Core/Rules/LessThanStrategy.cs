using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>
    /// Validates the less than strategy.
    /// </summary>
    public class LessThanStrategy : ValidationStrategy
    {
        /// <summary>
        /// Strategy name used as the second segment of ValidationRule.Name.
        /// </summary>
        private const string THIS_NAME = "LessThan";

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.LessThanStrategy class.
        /// </summary>
        public LessThanStrategy() : base(THIS_NAME)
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

            // Unlike GreaterThan, an empty or null value passes here, without setting a result
            // description.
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
            {
                return true;
            }
            // Strictly less: a value equal to CheckValue fails.
            if (compareResult < 0)
            {
                rule.SetResultDescription(
                    string.Format("{0} less than {1}. {2}", rule.FieldName, rule.CheckValue,
                                  rule.CustomValidationMessage));
                check = true;
            }
            else
            {
                rule.SetResultDescription(
                    string.Format("{0} not less than {1}. {2}", rule.FieldName, rule.CheckValue,
                                  rule.CustomValidationMessage));
                check = false;
            }

            return check;
        }
    }
}
