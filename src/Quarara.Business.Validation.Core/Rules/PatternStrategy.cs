namespace Quarara.Business.Validation.Core.Rules
{
    using System.Text.RegularExpressions;

    /// <summary>
    /// Validates the pattern strategy.
    /// </summary>
    public class PatternStrategy : ValidationStrategy
    {
        /// <summary>
        /// Strategy name used as the second segment of ValidationRule.Name.
        /// </summary>
        private const string THIS_NAME = "Pattern";

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.PatternStrategy class.
        /// </summary>
        public PatternStrategy() : base(THIS_NAME)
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
            bool check, patternCheck;

            // CheckValue is used as the regular expression and is compiled on every call; an
            // invalid pattern throws here.
            var regex = new Regex(Context.CheckValue);
            IValidationRule rule = Context;

            // An empty value passes, so this rule alone does not make a field required. IsMatch
            // also succeeds on a partial match unless the pattern is anchored.
            if (rule.Checkable(value))
                patternCheck = regex.IsMatch(value);
            else
                patternCheck = true;

            if (!(patternCheck))
            {
                rule.SetResultDescription(
                    string.Format("{0} does not match pattern {1}. {2}", rule.FieldName,
                                  rule.CheckValue, rule.CustomValidationMessage));
                check = false;
            }
            else
            {
                rule.SetResultDescription(
                    string.Format("{0} matches pattern {1}. {2}", rule.FieldName, rule.CheckValue,
                                  rule.CustomValidationMessage));
                check = true;
            }

            return check;
        }
    }
}
