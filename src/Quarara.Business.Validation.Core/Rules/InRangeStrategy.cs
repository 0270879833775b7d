namespace Quarara.Business.Validation.Core.Rules
{
    using System.Collections.Generic;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;

    /// <summary>Validates whether the value is in range.</summary>
    public class InRangeStrategy : ValidationStrategy
    {
        /// <summary>
        /// Strategy name used as the second segment of ValidationRule.Name.
        /// </summary>
        private const string THIS_NAME = "InRange";

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.InRangeStrategy class.
        /// </summary>
        public InRangeStrategy() : base(THIS_NAME)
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
            bool     check;
            var checkRange = new List<string>();
            // CheckValue holds "minimum,maximum"; for example "1,10" gives minimum "1" and maximum
            // "10". A check value without a comma has no second item, so indexing it throws.
            checkRange.AddRange(Context.CheckValue.Split(','));
            string minimumValue = checkRange[0];
            string maximumValue = checkRange[1];
            int    compareResult1, compareResult2;
            IValidationRule rule = Context;
            if (rule.Checkable(value))
            {
                // A bound is compared as a number when it and the value are both numeric, else as a
                // date or a string, chosen by the type of the value.
                if (Information.IsNumeric(value) && Information.IsNumeric(minimumValue))
                    compareResult1 =
                        Conversions.ToDouble(value).CompareTo(
                            Conversions.ToDouble(minimumValue));
                else if (Information.IsDate(value))
                    compareResult1 =
                        Conversions.ToDate(value).CompareTo(
                            Conversions.ToDate(minimumValue));
                else
                    compareResult1 = value.CompareTo(minimumValue);

                if (Information.IsNumeric(value) && Information.IsNumeric(maximumValue))
                    compareResult2 =
                        Conversions.ToDouble(value).CompareTo(
                            Conversions.ToDouble(maximumValue));
                else if (Information.IsDate(value))
                    compareResult2 =
                        Conversions.ToDate(value).CompareTo(
                            Conversions.ToDate(maximumValue));
                else
                    compareResult2 = value.CompareTo(maximumValue);
            }
            else
            {
                // An empty value is reported as the null message, and the sentinel results force
                // the out-of-range branch, so empty input always fails.
                value = NullMessage;
                compareResult1 = int.MinValue;
                compareResult2 = int.MaxValue;
            }

            // Both bounds are inclusive: a value equal to the minimum or the maximum passes.
            if ((compareResult1 < 0) ||
                (compareResult2 > 0))
            {
                rule.SetResultDescription(
                    string.Format("{0} value {1} outside range {2} to {3}. {4}", rule.FieldName, value,
                                  minimumValue, maximumValue, rule.CustomValidationMessage));
                check = false;
            }
            else
            {
                rule.SetResultDescription(
                    string.Format("{0} value {1} in range {2} to {3}. {4}", rule.FieldName, value,
                                  minimumValue, maximumValue, rule.CustomValidationMessage));
                check = true;
            }

            return check;
        }
    }
}
