namespace Quarara.Business.Validation.Core.Rules
{
    using System.Text;

    /// <summary>Defines the Core.Rules.IValidationRule.</summary>
    public class ValidationRule : IValidationRule
    {
        /// <summary>
        /// Field name, check value, number and message all come from this data; while it is null
        /// they read as empty strings.
        /// </summary>
        private IValidationRuleData    RuleData;
        private IValidationStrategy    RuleStrategy;
        /// <summary>
        /// Prerequisite rules; when present they are validated before this rule's own strategy.
        /// </summary>
        private IValidationRules       RuleGivens;
        private int                  RuleIndent = 0;
        private string               RuleResultDescription;
        private string[] RuleCustomValidationMessage;

        /// <summary>
        /// Gets or sets the data of the rule.
        /// </summary>
        public IValidationRuleData Data
        {
            get
            {
                return RuleData;
            }

            set
            {
                RuleData = value;
            }
        }

        /// <summary>
        /// Gets or sets the Core.Rules.ValidationRule
        /// strategy.
        /// </summary>
        public virtual IValidationStrategy ValidationStrategy
        {
            get
            {
                return RuleStrategy;
            }
            set
            {
                RuleStrategy = value;
                // Binding the context lets the strategy read this rule's data and write its result
                // description. Setting null throws here.
                RuleStrategy.Context = this;
            }
        }

        /// <summary>
        /// Gets or sets the given rules.
        /// </summary>
        public virtual IValidationRules Givens
        {
            get
            {
                return RuleGivens;
            }
            set
            {
                RuleGivens = value;
            }
        }

        /// <summary>
        /// Gets the name of the
        /// Core.Rules.ValidationRule.
        /// </summary>
        public virtual string Name
        {
            // Key built as Field!Strategy!CheckValue!Given1!...; for example "Age!Minimum!18".
            // Givens recurse through their own Name.
            get
            {
                string name;
                if (RuleStrategy != null)
                {
                    var rule = new StringBuilder();
                    rule.Append(FieldName);
                    rule.Append("!");
                    rule.Append(RuleStrategy.StrategyName);
                    rule.Append("!");
                    rule.Append(CheckValue);
                    if (RuleGivens != null)
                    {
                        foreach (IValidationRule given in RuleGivens.RuleList)
                        {
                            rule.Append("!");
                            rule.Append(given.Name);
                        }
                    }
                    name = rule.ToString();
                }
                else
                {
                    // Without a strategy the name is empty, even if data and givens are set.
                    name = string.Empty;
                }
                return name;
            }
        }

        /// <summary>
        /// Gets the name of the validation rule
        /// field.
        /// </summary>
        public virtual string FieldName
        {
            get
            {
                string fieldName;
                if (RuleData != null)
                    fieldName = RuleData.FieldName;
                else
                    fieldName = string.Empty;
                return fieldName;
            }
        }

        /// <summary>
        /// Gets the rule check value.
        /// </summary>
        public virtual string CheckValue
        {
            get
            {
                string checkValue;
                if (RuleData != null)
                    checkValue = RuleData.CheckValue;
                else
                    checkValue = string.Empty;
                return checkValue;
            }
        }

        /// <summary>
        /// Gets the rule validation number.
        /// </summary>
        public virtual string ValidationNumber
        {
            get
            {
                string number;
                if (RuleData != null)
                    number = RuleData.ValidationNumber;
                else
                    number = string.Empty;
                return number;
            }
        }

        /// <summary>
        /// Gets or sets the indent level of the rule.
        /// </summary>
        public virtual int Indent
        {
            get
            {
                return RuleIndent;
            }
            set
            {
                RuleIndent = value;
            }
        }

        /// <summary>
        /// Gets the last validation result description.
        /// </summary>
        public virtual string ResultDescription
        {
            get
            {
                string msg = string.Empty;
                // Prefixes this rule's own description with its number in angle brackets, for
                // example "<V1>Age less than 18. ", followed by the givens' descriptions.
                if (!string.IsNullOrEmpty(RuleResultDescription) &&
                    RuleGivens != null)
                    msg = string.Format("<{0}>{1}{2}", ValidationNumber,
                                        RuleResultDescription, RuleGivens.ResultDescription);
                else if (!string.IsNullOrEmpty(RuleResultDescription))
                    msg = string.Format("<{0}>{1}", ValidationNumber, RuleResultDescription);
                else if (RuleGivens != null)
                    msg = RuleGivens.ResultDescription;
                return msg;
            }
        }

        /// <summary>
        /// Gets the custom validation message.
        /// </summary>
        public virtual string CustomValidationMessage
        {
            get
            {
                string message;
                if (RuleData != null)
                    message = RuleData.CustomValidationMessage;
                else
                    message = string.Empty;
                return message;
            }
        }

        /// <summary>Validates the specified target object.</summary>
        /// <param name="target">The target object.</param>
        /// <param name="value">The value to be validated.</param>
        /// <returns>
        /// True if valid, false if not valid.
        /// </returns>
        public virtual bool Validate(object target, string value)
        {
            bool check = true;

            // Givens run first and their description is stored as this rule's own, so a strategy
            // that skips SetResultDescription leaves the givens' text in place.
            if (RuleGivens != null &&
                RuleGivens.RuleList.Count > 0)
            {
                check = RuleGivens.Validate(target);
                SetResultDescription(RuleGivens.ResultDescription);
            }

            // Short-circuit: when a given fails, the strategy is not run and the givens'
            // description remains. ValidationStrategy must be set, or this throws.
            check = check && ValidationStrategy.Validate(target, value);

            return check;
        }

        /// <summary>
        /// Set validation rule last result description.
        /// </summary>
        /// <param name="description">The description of
        /// the validation result.</param>
        public virtual void SetResultDescription(string description)
        {
            RuleResultDescription = description;
        }

        /// <summary>
        /// Indicates whether the given validation value is checkable.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>
        ///   <c>true</c> if the given validation value is checkable;
        /// otherwise, <c>false</c>.
        /// </returns>
        public virtual bool Checkable(string value)
        {
            // Null and "" are not checkable; whitespace is checkable.
            return !string.IsNullOrEmpty(value);
        }
    }
}
