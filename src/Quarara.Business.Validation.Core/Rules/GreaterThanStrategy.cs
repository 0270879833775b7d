namespace Quarara.Business.Validation.Core.Rules
{
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;

    /// <summary>
    /// Validates the greater than strategy.
    /// </summary>
    public class GreaterThanStrategy : ValidationStrategy
    {
        /// <summary>
        /// Strategy name used as the second segment of ValidationRule.Name.
        /// </summary>
        private const string THIS_NAME = "GreaterThan";

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.GreaterThanStrategy class.
        /// </summary>
        public GreaterThanStrategy() : base(THIS_NAME)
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

            // An empty or null value fails without a comparison and leaves the previous result
            // description in place.
            if (rule.Checkable(value))
            {
                // Numeric comparison applies only when both the value and CheckValue are numeric.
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
            // Strictly greater: a value equal to CheckValue fails.
            if (compareResult > 0)
            {
                rule.SetResultDescription(
                    string.Format("{0} greater than {1}. {2}", rule.FieldName, rule.CheckValue,
                                  rule.CustomValidationMessage));
                check = true;
            }
            else
            {
                rule.SetResultDescription(
                    string.Format("{0} not greater than {1}. {2}", rule.FieldName, rule.CheckValue,
                                  rule.CustomValidationMessage));
                check = false;
            }

            return check;
        }
    }
}
