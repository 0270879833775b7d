using System;
using System.Data.Common;

namespace Quarara.Business.Validation.Core.Rules
{
    /// <summary>Validation rule data class.</summary>
    public class ValidationRuleData : IValidationRuleData
    {
        /// <summary>
        /// Values are read-only to callers and set only through the protected setters, so
        /// subclasses fill them in, for example from a database.
        /// </summary>
        private DbConnection RuleConnection;
        private Guid            RuleID;
        private string          RuleFieldName;
        private string          RuleCheckValue;
        private string          RuleValidationNumber;
        private string          RuleCustomValidationMessage;

        /// <summary>
        /// Initializes a new instance of the 
        /// Core.Rules.ValidationRuleData class.
        /// </summary>
        public ValidationRuleData()
        {
            // Defaults to empty so that formatting and ResultDescription never see null for these;
            // FieldName starts as null and the connection as unset.
            RuleCheckValue = string.Empty;
            RuleValidationNumber = string.Empty;
            RuleCustomValidationMessage = string.Empty;
        }

        /// <summary>Gets the active DbConnection connection to an external
        /// data source.</summary>
        public virtual DbConnection Connection
        {
            get
            {
                return RuleConnection;
            }
        }

        /// <summary>
        /// Gets the Core.Rules.ValidationRule identifier of
        /// the Core.Rules.ValidationRuleData.
        /// </summary>
        public virtual Guid ID
        {
            get
            {
                return RuleID;
            }
        }

        /// <summary>
        /// Gets the name of the validation rule field.
        /// </summary>
        public virtual string FieldName
        {
            get
            {
                return RuleFieldName;
            }
        }

        /// <summary>
        /// Gets the value to check during validation.
        /// </summary>
        public virtual string CheckValue
        {
            get
            {
                return RuleCheckValue;
            }
        }

        /// <summary>
        /// Gets the number assigned to the validation rule.
        /// </summary>
        public virtual string ValidationNumber
        {
            get
            {
                return RuleValidationNumber;
            }
        }

        /// <summary>
        /// Gets the custom message if the validation
        /// validate failed.
        /// </summary>
        public virtual string CustomValidationMessage
        {
            get
            {
                return RuleCustomValidationMessage;
            }
        }

        /// <summary>
        /// Sets the active DbConnection connection to an external
        /// data source.
        /// </summary>
        /// <param name="connection">DbConnection connection 
        /// to set to.</param>
        protected void SetConnection(DbConnection connection)
        {
            RuleConnection = connection;
        }

        /// <summary>
        /// Sets the system default unique identifier of the
        /// Core.Rules.ValidationRuleData.
        /// </summary>
        /// <param name="id">ID to set to.</param>
        protected void SetID(Guid id)
        {
            RuleID = id;
        }

        /// <summary>
        /// Sets the name of the validation rule field.
        /// </summary>
        /// <param name="name">Name to set to.</param>
        protected void SetFieldName(string name)
        {
            RuleFieldName = name;
        }

        /// <summary>
        /// Sets the value to be checked during validation.
        /// </summary>
        /// <param name="value">Value to set to.</param>
        protected void SetCheckValue(string value)
        {
            // A null passed here reaches the strategies, which call Split on CheckValue and would
            // then throw.
            RuleCheckValue = value;
        }

        /// <summary>
        /// Sets the number assigned for validation rule.
        /// </summary>
        /// <param name="number">Number to set to.</param>
        protected void SetValidationNumber(string number)
        {
            RuleValidationNumber = number;
        }

        /// <summary>
        /// Sets the message if the validation rule validate
        /// failed.
        /// </summary>
        /// <param name="message">Message to set to.</param>
        protected void SetCustomValidationMessage(string message)
        {
            RuleCustomValidationMessage = message;
        }
    }
}
