/*
 * Validates a target against an ordered rule list. For each rule, Validate reads the property
 * named by the rule's FieldName through late binding, converts it to a string and passes it to the
 * rule. The rule's result description is then appended to a combined description. Validation stops
 * at the first failure and clears the combined description, so ResultDescription holds text only
 * after every rule has passed.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
namespace Quarara.Business.Validation.Core.Rules
{
    public class ValidationRules : IValidationRules {

        private IValidationRulesData RulesData;

        private int RulesIndent;

        /// <summary>
        /// Rebuilt at the start of each Validate call. On failure it is replaced with an empty
        /// builder.
        /// </summary>
        private System.Text.StringBuilder RuleListResultDescription;

        public ValidationRules() {
            this.RulesIndent = 0;
            this.RuleListResultDescription = new System.Text.StringBuilder();
        }

        public virtual IValidationRulesData RuleList {
            get {
                return this.RulesData;
            }
            set {
                this.RulesData = value;
            }
        }

        public virtual int Indent {
            get {
                return this.RulesIndent;
            }
            set {
                this.RulesIndent = value;
            }
        }

        public virtual string ResultDescription {
            get {
                return this.RuleListResultDescription.ToString();
            }
        }

        protected void ClearResultDescription() {
            this.RuleListResultDescription.Clear();
        }

        public virtual bool Validate(object target) {
            bool validatedOK = true;
            this.RuleListResultDescription = new System.Text.StringBuilder();
            foreach (IValidationRule rule in this.RuleList) {
                string val;
                // A rule whose field is not a property of the target is skipped and counts as
                // passing, because validatedOK is still true from the previous rule.
                if (target.GetType().GetProperty(rule.FieldName) != null) {
                    val = Conversions.ToString(Interaction.CallByName(RuntimeHelpers.GetObjectValue(target), rule.FieldName, CallType.Get));
                    validatedOK = rule.Validate(RuntimeHelpers.GetObjectValue(target), val);
                }
                // Also runs for a skipped rule, appending whatever ResultDescription that rule
                // last held.
                this.SetRuleListResultDescription(rule.ResultDescription);
                if (!validatedOK) {
                    // Leaves ResultDescription empty once a rule fails.
                    this.RuleListResultDescription = new System.Text.StringBuilder();
                    break;
                }
            }
            return validatedOK;
        }

        /// <summary>
        /// The first description gets " WITH " when RuleList is non-empty, and later ones get " AND
        /// ". For example, descriptions a and b produce " WITH a AND b".
        /// </summary>
        public virtual void SetRuleListResultDescription(string description) {
            if (!string.IsNullOrEmpty(this.RuleListResultDescription.ToString())) {
                this.RuleListResultDescription.Append(" AND ");
            } else if (this.RuleList.Count > 0) {
                this.RuleListResultDescription.Append(" WITH ");
            }
            this.RuleListResultDescription.Append(description);
        }

    }

}
