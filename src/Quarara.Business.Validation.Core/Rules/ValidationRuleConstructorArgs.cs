using System;
using System.Data.Common;

namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>
    /// Validation rule constructor arguments class.
    /// </summary>
    public class ValidationRuleConstructorArgs
    {
        /// <summary>
        /// Read-only carrier of rule settings; every value is fixed at construction.
        /// </summary>
        private DbConnection ArgsConnection;
        private Guid            ArgsID;
        private string          ArgsFieldName;
        private string          ArgsCheckValue;
        private string          ArgsValidationNumber;
        /// <summary>
        /// Kept as a raw string; nothing here parses or applies it.
        /// </summary>
        private string          ArgsApplicablePeriods;

        /// <summary>
        /// Gets the active DbConnection connection to an external
        /// data source.
        /// </summary>
        public virtual DbConnection Connection
        {
            get
            {
                return ArgsConnection;
            }
        }

        /// <summary>
        /// Gets the Core.Rules.ValidationRule identifier
        /// of the Core.Rules.ValidationRuleConstructorArgs.
        /// </summary>
        public virtual Guid ID
        {
            get
            {
                return ArgsID;
            }
        }

        /// <summary>
        /// Gets the name of the validation rule field.
        /// </summary>
        public virtual string FieldName
        {
            get
            {
                return ArgsFieldName;
            }
        }

        /// <summary>
        /// Gets the value to check during validation.
        /// </summary>
        public virtual string CheckValue
        {
            get
            {
                return ArgsCheckValue;
            }
        }

        /// <summary>
        /// Gets the number used to reference the validation rule.
        /// </summary>
        public virtual string ValidationNumber
        {
            get
            {
                return ArgsValidationNumber;
            }
        }

        /// <summary>
        /// Gets the applicable periods when this rule can be used during validation.
        /// </summary>
        public virtual string ApplicablePeriods
        {
            get
            {
                return ArgsApplicablePeriods;
            }
        }

        /// <summary>
        /// Initializes a new instance of the
        /// Core.Rules.ValidationRuleConstructorArgs class.
        /// </summary>
        /// <param name="cn">DbConnection connection to an external
        /// data source.</param>
        /// <param name="ID">Validation rule identifier.</param>
        /// <param name="fieldName">The name of the validation rule
        /// field.</param>
        /// <param name="checkValue">Value to check during validation.</param>
        /// <param name="validationNumber">Number assigned for validation
        /// rule reference.</param>
        /// <param name="applicablePeriods">Lists applicable periods
        /// when this rule can be used during validation.</param>
        public ValidationRuleConstructorArgs(DbConnection cn, Guid ID, string fieldName,
                            string checkValue, string validationNumber, string applicablePeriods)
        {
            // Values are stored as given; null is neither checked nor replaced with a default.
            ArgsConnection = cn;
            ArgsID = ID;
            ArgsFieldName = fieldName;
            ArgsCheckValue = checkValue;
            ArgsValidationNumber = validationNumber;
            ArgsApplicablePeriods = applicablePeriods;
        }
    }
}
