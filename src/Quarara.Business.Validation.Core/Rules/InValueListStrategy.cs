namespace Quarara.Business.Validation.Core.Rules
{
    using System.Collections.Generic;

    /// <summary>Validates whether the subject is in a value list.</summary>
    public class InValueListStrategy : ValidationStrategy
    {
        /// <summary>
        /// Strategy name used as the second segment of ValidationRule.Name.
        /// </summary>
        private const string THIS_NAME = "InValueList";

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.InValueListStrategy class.
        /// </summary>
        public InValueListStrategy() : base(THIS_NAME)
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
            var checkList = new List<string>();
            // CheckValue is a comma-separated list; items are not trimmed, so "A, B" holds " B"
            // with its leading space.
            checkList.AddRange(Context.CheckValue.Split(','));
            bool isInList = false;
            IValidationRule rule = Context;

            // Matching is exact and case-sensitive; an empty value is never in the list and fails.
            if (rule.Checkable(value))
                isInList = checkList.Contains(value);

            if (isInList)
            {
                rule.SetResultDescription(
                    string.Format("{0} value {1} in value list ({2}). {3}", rule.FieldName,
                                  value, rule.CheckValue, rule.CustomValidationMessage));
                check = true;
            }
            else
            {
                rule.SetResultDescription(
                    string.Format("{0} value {1} not in value list ({2}). {3}", rule.FieldName,
                                  value, rule.CheckValue, rule.CustomValidationMessage));
                check = false;
            }

            return check;
        }
    }
}
