/*
 * Stores a bound error check and a snapshot of a failed one. ErrorCheckMethod pairs a handler with
 * a target object and args, and Invoke calls the handler with both. ErrorCheckRules treats a true
 * result as passing and a false result as broken. BrokenErrorCheck copies a check's name,
 * description and field when it is built, so a later change to the args description does not reach
 * an existing snapshot.
 */
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;

namespace Quarara.Business.Validation.Core.Infrastructure
{
    public class BrokenErrorCheck : IBrokenErrorCheck
    {

        private string _ErrorCheckName;
        private string _Description;
        private string _FieldName;

        /// <summary>
        /// Reads the description from the args at this moment, so set any failure text before the
        /// snapshot is taken.
        /// </summary>
        internal BrokenErrorCheck(ErrorCheckMethod check)
        {
            this._ErrorCheckName = check.ErrorCheckName;
            this._Description = check.ErrorCheckArgs.Description;
            this._FieldName = check.ErrorCheckArgs.FieldName;
        }

        public string ErrorCheckName
        {
            get
            {
                return this._ErrorCheckName;
            }
        }

        public string Description
        {
            get
            {
                return this._Description;
            }
        }

        public string FieldName
        {
            get
            {
                return this._FieldName;
            }
        }

    }

    public class ErrorCheckMethod
    {

        private object _Target;

        private ErrorCheckHandler _Handler;

        private string _ErrorCheckName;

        private IErrorCheckArgs _ErrorCheckArgs;

        public override string ToString()
        {
            return this._ErrorCheckName;
        }

        public ErrorCheckHandler Handler
        {
            get
            {
                return this._Handler;
            }
        }

        public string ErrorCheckName
        {
            get
            {
                return this._ErrorCheckName;
            }
        }

        public IErrorCheckArgs ErrorCheckArgs
        {
            get
            {
                return this._ErrorCheckArgs;
            }
        }

        public ErrorCheckMethod(object target, ErrorCheckHandler handler, string fieldname)
        {
            this._ErrorCheckName = string.Empty;
            this._Target = RuntimeHelpers.GetObjectValue(target);
            this._Handler = handler;
            this._ErrorCheckArgs = new ErrorCheckArgs(fieldname);
            // The handler must not be null, since its Method is read here. For example, handler
            // method CheckAge on field Age gives "CheckAge!Age".
            this._ErrorCheckName = this._Handler.Method.Name + "!" + this._ErrorCheckArgs.ToString();
        }

        public ErrorCheckMethod(object target, ErrorCheckHandler handler, IErrorCheckArgs args)
        {
            this._ErrorCheckName = string.Empty;
            this._Target = RuntimeHelpers.GetObjectValue(target);
            this._Handler = handler;
            this._ErrorCheckArgs = args;
            // The suffix comes from the args' own ToString. For ErrorCheckArgs that is the field
            // name.
            this._ErrorCheckName = this._Handler.Method.Name + "!" + this._ErrorCheckArgs.ToString();
        }

        public bool Invoke()
        {
            // Passes the stored target and the same args instance on every call, so a handler that
            // sets Description affects later snapshots.
            return this._Handler.Invoke(RuntimeHelpers.GetObjectValue(this._Target), this._ErrorCheckArgs);
        }

        public void SetTarget(object target)
        {
            this._Target = RuntimeHelpers.GetObjectValue(target);
        }

    }

}
