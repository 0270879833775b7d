namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>Validation rule argument class.</summary>
    public class ValidationRuleArgs : ErrorCheckArgs
    {
        /// <summary>
        /// Only set in the constructor, so the rule cannot change after creation.
        /// </summary>
        private IValidationRule ArgRule;

        /// <summary>
        /// Gets the Core.Rules.ValidationRule of the 
        /// Core.Rules.ValidationRuleArgs.
        /// </summary>
        public IValidationRule Rule
        {
            get
            {
                return ArgRule;
            }
        }

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.ValidationRuleArgs class.
        /// </summary>
        /// <param name="propertyName">The name of the property 
        /// associated with the validation rule.</param>
        /// <param name="Rule">The Core.Rules.ValidationRule 
        /// to initialize the validation arguments.</param>
        public ValidationRuleArgs(string propertyName, IValidationRule Rule)
            : base(propertyName)
        {
            ArgRule = Rule;
        }

        /// <summary>
        /// Returns the String that represents the validation rule.
        /// </summary>
        /// <returns>
        /// A System.String that represents the validation rule.
        /// </returns>
        public override string ToString()
        {
            // Throws if the args were built with a null rule.
            return Rule.Name;
        }
    }
}
