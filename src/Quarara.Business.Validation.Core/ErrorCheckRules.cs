/*
 * Holds error checks for one target object, grouped by field name, and tracks which of them fail.
 * AddCheck wraps each handler in an ErrorCheckMethod that captures the current target. CheckRules
 * runs the checks: a failing check is added to a broken-checks collection and a passing one is
 * removed from it. IsValid is true when that collection is empty. Set the target before adding
 * checks, because a later SetTarget does not rebind existing checks until
 * SetErrorCheckMethodTargets is called.
 */
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using Quarara.Business.Validation.Core.Infrastructure;

namespace Quarara.Business.Validation.Core
{
    public interface IErrorCheckArgs
    {
        string FieldName { get; }
        string Description { get; set; }
        string ToString();
    }

    /// <summary>
    /// Argument bag handed to every handler call. The field name is fixed at construction and the
    /// description can be set at any time.
    /// </summary>
    public class ErrorCheckArgs : IErrorCheckArgs
    {
        private string _FieldName;
        private string _Description;
        public string FieldName
        {
            get
            {
                return _FieldName;
            }
        }
        public string Description
        {
            get
            {
                return _Description;
            }
            set
            {
                _Description = value;
            }
        }
        public ErrorCheckArgs(string fieldname)
        {
            _FieldName = fieldname;
        }
        /// <summary>
        /// The field name returned here becomes the part after "!" in ErrorCheckMethod's check
        /// name.
        /// </summary>
        public override string ToString()
        {
            return _FieldName;
        }
    }
    public interface IErrorCheckRules
    {

        object Target { get; }
        void SetTarget(object objecttocheck);
        void AddCheck(ErrorCheckHandler handler, string fieldName);
        void AddCheck(ErrorCheckHandler handler, IErrorCheckArgs args);
        bool CheckRules(string fieldname);
        bool CheckRules();
        IBrokenErrorCheckRulesCollection GetBrokenErrorCheckRules();
        Dictionary<string, List<ErrorCheckMethod>> GetErrorCheckRulesList();

    }

    public partial class ErrorCheckRules : IErrorCheckRules
    {

        /// <summary>
        /// Object that newly added checks are bound to. Checks added earlier keep the target they
        /// captured.
        /// </summary>
        private object RulesTarget;

        /// <summary>
        /// Maps each field name to its checks, in the order they were added. Created on first use
        /// through ErrorCheckRulesList.
        /// </summary>
        private Dictionary<string, List<ErrorCheckMethod>> RulesErrorCheckRulesList;

        /// <summary>
        /// Created lazily by BrokenErrorCheckRulesList, so it stays null until a check runs or the
        /// broken list is requested.
        /// </summary>
        private BrokenErrorCheckRulesCollection RulesBrokenErrorChecks;

        public ErrorCheckRules(object objectToCheck)
        {
            this.SetTarget(RuntimeHelpers.GetObjectValue(objectToCheck));
        }

        public virtual void SetTarget(object objectToCheck)
        {
            this.RulesTarget = RuntimeHelpers.GetObjectValue(objectToCheck);
        }

        private BrokenErrorCheckRulesCollection BrokenErrorCheckRulesList
        {
            get
            {
                if (RulesBrokenErrorChecks == null)
                {
                    this.RulesBrokenErrorChecks = new BrokenErrorCheckRulesCollection();
                }
                return RulesBrokenErrorChecks;
            }
        }

        private Dictionary<string, List<ErrorCheckMethod>> ErrorCheckRulesList
        {
            get
            {
                if (this.RulesErrorCheckRulesList == null)
                {
                    this.RulesErrorCheckRulesList = new Dictionary<string, List<ErrorCheckMethod>>();
                }
                return this.RulesErrorCheckRulesList;
            }
        }

        /// <summary>
        /// Returns the field's existing list, or registers a new empty list and returns that, so
        /// adding the first check for a field creates its entry.
        /// </summary>
        protected List<ErrorCheckMethod> GetChecksForField(string fieldname)
        {
            List<ErrorCheckMethod> l = null;
            if (this.ErrorCheckRulesList.ContainsKey(fieldname))
            {
                l = this.ErrorCheckRulesList[fieldname];
            }
            if (l == null)
            {
                l = new List<ErrorCheckMethod>();
                this.ErrorCheckRulesList.Add(fieldname, l);
            }
            return l;
        }

        /// <summary>
        /// Builds the check's args from the field name alone, so the check name reads as the
        /// handler method name, then "!", then the field.
        /// </summary>
        public virtual void AddCheck(ErrorCheckHandler handler, string fieldName)
        {
            this.GetChecksForField(fieldName).Add(new ErrorCheckMethod(RuntimeHelpers.GetObjectValue(RulesTarget), handler, fieldName));
        }

        /// <summary>
        /// Files the check under args.FieldName. The args object is kept and passed to the handler
        /// on every run.
        /// </summary>
        public virtual void AddCheck(ErrorCheckHandler handler, IErrorCheckArgs args)
        {
            this.GetChecksForField(args.FieldName).Add(new ErrorCheckMethod(RuntimeHelpers.GetObjectValue(RulesTarget), handler, args));
        }

        /// <summary>Runs the checks of one field; returns IsValid afterwards.</summary>
        public virtual bool CheckRules(string fieldname)
        {
            // An unregistered field runs nothing, but the call still returns the overall IsValid.
            if (this.ErrorCheckRulesList.ContainsKey(fieldname))
            {
                List<ErrorCheckMethod> fieldValidationRules = this.ErrorCheckRulesList[fieldname];
                if (fieldValidationRules != null)
                {
                    foreach (ErrorCheckMethod check in fieldValidationRules)
                    {
                        if (check.Invoke())
                        {
                            this.BrokenErrorCheckRulesList.Remove(check);
                        }
                        else
                        {
                            this.BrokenErrorCheckRulesList.Add(check);
                        }
                    }
                }
            }
            // Reflects broken checks from every field and every earlier run. For example, if field
            // A failed before, checking a passing field B still returns false.
            return this.IsValid;
        }

        /// <summary>Runs every check; returns IsValid afterwards.</summary>
        public virtual bool CheckRules()
        {
            // Runs every field's checks in dictionary order, updating the broken collection the
            // same way as the single-field overload.
            foreach (KeyValuePair<string, List<ErrorCheckMethod>> pair in this.ErrorCheckRulesList)
            {
                List<ErrorCheckMethod> fieldValidationRules = pair.Value;
                foreach (ErrorCheckMethod check in fieldValidationRules)
                {
                    if (check.Invoke())
                    {
                        this.BrokenErrorCheckRulesList.Remove(check);
                    }
                    else
                    {
                        this.BrokenErrorCheckRulesList.Add(check);
                    }
                }
            }
            return this.IsValid;
        }

        /// <summary>
        /// True before any check has run, because the lazily created collection starts empty.
        /// </summary>
        public virtual bool IsValid
        {
            get
            {
                return this.BrokenErrorCheckRulesList.Count == 0;
            }
        }

        /// <summary>
        /// Returns the live collection, not a snapshot, so later CheckRules calls change what the
        /// caller sees.
        /// </summary>
        public virtual IBrokenErrorCheckRulesCollection GetBrokenErrorCheckRules()
        {
            return this.BrokenErrorCheckRulesList;
        }

        public virtual object Target
        {
            get
            {
                return this.RulesTarget;
            }
        }

        /// <summary>
        /// Clears only a collection that already exists, so no empty collection is created just to
        /// clear it.
        /// </summary>
        protected void ClearBrokenRules()
        {
            if (this.RulesBrokenErrorChecks != null)
            {
                this.RulesBrokenErrorChecks.ClearItems();
            }
        }

        /// <summary>
        /// Rebinds every registered check to the current Target. Call it after SetTarget so the
        /// existing checks see the new object.
        /// </summary>
        protected void SetErrorCheckMethodTargets(object objectToCheck)
        {
            if (this.ErrorCheckRulesList != null && this.ErrorCheckRulesList.Count > 0)
            {
                foreach (KeyValuePair<string, List<ErrorCheckMethod>> pair in this.ErrorCheckRulesList)
                {
                    foreach (ErrorCheckMethod check in pair.Value)
                    {
                        check.SetTarget(RuntimeHelpers.GetObjectValue(Target));
                    }
                }
            }
        }

        /// <summary>
        /// Returns a new dictionary that shares the same per-field lists, so adding to a returned
        /// list adds a live check. Returns null when no field has checks.
        /// </summary>
        public virtual Dictionary<string, List<ErrorCheckMethod>> GetErrorCheckRulesList()
        {
            Dictionary<string, List<ErrorCheckMethod>> errorCheckRulesList = default(Dictionary<string, List<ErrorCheckMethod>>);
            if (this.ErrorCheckRulesList.Count > 0)
            {
                errorCheckRulesList = new Dictionary<string, List<ErrorCheckMethod>>();
                foreach (KeyValuePair<string, List<ErrorCheckMethod>> item in this.ErrorCheckRulesList)
                {
                    errorCheckRulesList.Add(item.Key, item.Value);
                }
            }
            else
            {
                errorCheckRulesList = null;
            }
            return errorCheckRulesList;
        }

    }
}
