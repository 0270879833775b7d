/*
 * Holds a bindable list of validation rules and turns a ValidationType into a new strategy object
 * for a rule. CreateStrategy builds a fresh instance on each call, with no Context set. Assigning
 * that instance to a ValidationRule's ValidationStrategy property points its Context at that rule.
 * Each strategy's Validate then reads the field name and check value from Context and writes its
 * result description back through it. Since Context is a single field, one strategy instance
 * serves one rule at a time.
 */
using System.ComponentModel;

namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>Validation rule collection data class.</summary>
    public class ValidationRulesData : BindingList<IValidationRule>, IValidationRulesData
    {
        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.ValidationRulesData class.
        /// </summary>
        public ValidationRulesData() : base()
        {
        }

        /// <summary>
        /// Creates a Core.Rules.IValidationStrategy
        /// based on the given type.
        /// </summary>
        /// <param name="checkType">Strategy type to create.</param>
        /// <returns>
        /// A Core.Rules.IValidationStrategy
        /// </returns>
        public virtual IValidationStrategy CreateStrategy(ValidationType checkType)
        {
            IValidationStrategy strategy;

            // IntegerMaximum and IntegerMinimum map to MaximumStrategy and MinimumStrategy. These
            // compare values as doubles when both sides are numeric and as strings otherwise, so
            // they are not limited to integers.
            switch (checkType)
            {
                case ValidationType.Equal:
                    strategy = new EqualStrategy();
                    break;
                case ValidationType.GreaterThan:
                    strategy = new GreaterThanStrategy();
                    break;
                // Range and ValueList strategies split CheckValue on commas; for example, "1,10"
                // gives a minimum of 1 and a maximum of 10.
                case ValidationType.Range:
                    strategy = new InRangeStrategy();
                    break;
                case ValidationType.ValueList:
                    strategy = new InValueListStrategy();
                    break;
                case ValidationType.LessThan:
                    strategy = new LessThanStrategy();
                    break;
                case ValidationType.IntegerMaximum:
                    strategy = new MaximumStrategy();
                    break;
                case ValidationType.IntegerMinimum:
                    strategy = new MinimumStrategy();
                    break;
                case ValidationType.NotEqual:
                    strategy = new NotEqualStrategy();
                    break;
                case ValidationType.PatternMatch:
                    strategy = new PatternStrategy();
                    break;
                case ValidationType.StringEmpty:
                    strategy = new StringEmptyStrategy();
                    break;
                case ValidationType.StringNotEmpty:
                    strategy = new StringNotEmptyStrategy();
                    break;
                case ValidationType.StringRequired:
                    strategy = new StringRequiredStrategy();
                    break;
                // Any ValidationType without a case here yields null instead of throwing.
                default:
                    strategy = null;
                    break;
            }

            return strategy;
        }
    }
}
