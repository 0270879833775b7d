namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>
    /// Defines the Core.Rules.IValidationStrategy.
    /// </summary>
    public abstract class ValidationStrategy : IValidationStrategy
    {
        private IValidationRule    StrategyContext;
        private string             StrategyName;
        /// <summary>
        /// Text shown in place of an empty value; only InRangeStrategy uses it.
        /// </summary>
        private string             StrategyNullMessage;

        /// <summary>Validates the specified value.</summary>
        /// <param name="target">The target object.</param>
        /// <param name="value">The value to be validated.</param>
        /// <returns>
        /// True if validated, false if not validated.
        /// </returns>
        public abstract bool Validate(object target, string value);

        /// <summary>
        /// Initializes a new instance of the
        /// Core.Rules.ValidationStrategy class.
        /// </summary>
        /// <param name="name">The name of the
        /// Core.Rules.ValidationStrategy.</param>
        public ValidationStrategy(string name)
        {
            // Defaults to "empty"; subclasses may replace it through NullMessage.
            StrategyNullMessage = "empty";
            StrategyName = name;
        }

        /// <summary>
        /// Gets or sets the context of the
        /// Core.Rules.ValidationStrategy.
        /// </summary>
        public IValidationRule Context
        {
            get
            {
                // Null until a ValidationRule assigns itself; calling Validate before that throws
                // a null reference.
                return StrategyContext;
            }
            set
            {
                StrategyContext = value;
            }
        }

        /// <summary>
        /// Implemented explicitly, so the name is reachable only through the IValidationStrategy
        /// interface.
        /// </summary>
        string IValidationStrategy.StrategyName
        {
            get
            {
                return StrategyName;
            }
        }

        /// <summary>Gets or sets the null message.</summary>
        protected string NullMessage
        {
            get
            {
                return StrategyNullMessage;
            }

            set
            {
                StrategyNullMessage = value;
            }
        }
    }
}
