using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using Quarara.Business.Validation.Core.Rules;

namespace Quarara.Business.Validation.Core
{

    public enum ValidationType
    {
        StringRequired = 1,
        StringEmpty = 2,
        StringNotEmpty = 3,
        PatternMatch = 4,
        IntegerMinimum = 5,
        IntegerMaximum = 6,
        Range = 7,
        CodeList = 8,
        ValueList = 9,
        Equal = 10,
        NotEqual = 11,
        LessThan = 12,
        GreaterThan = 13,
        IncreasingTrend = 14,
        PastValueList = 15
    }

    public interface IValidationService
    {

        string ConnectionString { get; set; }
        IErrorCheckRules NewErrorCheckRules(object targetObject);
        void AddErrorChecks(IErrorCheckRules errorCheckRulesList);
        void PreLoadErrorChecks(params Type[] typeList);
        IValidationCollection GetValidationRuleCollection(Guid projectID);
        IValidation GetValidation(Guid projectID);

    }

    /// <summary>
    /// ValidationService is responsible for creating and maintaining ErrorCheckRules objects and Validation objects.
    /// It implements a convention of having one and only one ErrorCheckRules collection per object type.
    /// It also manages Validation collections and single Validation objects but that functionality must
    /// be implemented in the concrete service class.
    /// <seealso cref="ErrorCheckRules">ErrorCheckRules</seealso>
    /// <seealso cref="IValidationCollection">ValidationCollection</seealso>
    /// <seealso cref="IValidation">Validation</seealso>
    /// </summary>
    public abstract class ValidationServiceBase : IValidationService
    {
        private SortedDictionary<string, object> ErrorCheckRulesLists;

        private string _dataBaseConnectionString;

        protected ValidationServiceBase()
        {
            this.ErrorCheckRulesLists = new SortedDictionary<string, object>();
            this._dataBaseConnectionString = string.Empty;
        }

        /// <summary>
        /// Optionally use this to save a connection string needed for validation use.
        /// </summary>
        /// <value>The connection string.</value>
        public virtual string ConnectionString
        {
            get
            {
                return this._dataBaseConnectionString;
            }
            set
            {
                this._dataBaseConnectionString = value;
            }
        }

        /// <summary>
        /// Use this service method to get an empty ErrorCheckRules collection that will contain
        /// broken rules related to the current object.
        /// </summary>
        /// <param name="targetObject">A reference to the object for which the ErrorCheckRules hold error check information.</param>
        /// <returns>An ErrorCheckRules collection to which you can add error check methods.</returns>
        /// <remarks>
        /// The ErrorCheckRules methods you add will hold all the rules for how the target object is
        /// to be checked for broken rule violations. The broken rules that occur can be monitored
        /// by getting a reference to the ErrorCheckRules object's BrokenRules collection.
        /// Broken rules can be viewed on a user interface and otherwise manipulated.like any .NET list because the BrokenRules collection
        /// inherits from IBindingList.
        /// <seealso cref="ErrorCheckRules">ErrorCheckRules</seealso>
        /// </remarks>
        public virtual IErrorCheckRules NewErrorCheckRules(object targetObject)
        {
            ErrorCheckRules ecr = null;
            if (targetObject == null)
            {
                throw new ArgumentNullException("targetObject", string.Format("Parameter required for {0}.NewErrorCheckRules", this.GetType().Name));
            }
            if (!this.ErrorCheckRulesLists.ContainsKey(targetObject.ToString()))
            {
                ecr = new ErrorCheckRules(RuntimeHelpers.GetObjectValue(targetObject));
                this.ErrorCheckRulesLists.Add(targetObject.ToString(), ecr);
            }
            else
            {
                ecr = (ErrorCheckRules)this.ErrorCheckRulesLists[targetObject.ToString()];
                ecr.SetTarget(RuntimeHelpers.GetObjectValue(targetObject));
            }
            return ecr;
        }

        /// <summary>
        /// Get a collection of Validation objects that are configured to enforce
        /// a specific project's set of business rules.
        /// Validation objects and collections are subclassed from Validation ability
        /// to communicate with some underlying persistent data storage, usually a relational database.
        /// Therefore the service implementation class must provide the Validation class itself.
        /// </summary>
        /// <param name="projectID">The sole identifier for a project, for a company business rule enforcement initiative.</param>
        /// <returns>A collection of Validations of individual validation rule metadata.</returns>
        public abstract IValidationCollection GetValidationRuleCollection(Guid projectID);

        public abstract IValidation GetValidation(Guid projectID);

        public abstract void AddErrorChecks(IErrorCheckRules errorCheckRulesList);

        public abstract void PreLoadErrorChecks(params Type[] typeList);
    }

}
