/*
 * Describes persisted validation-rule metadata: identifiers for rule, project, parent rule and
 * column, rule type, check value, and enabled, negate, dirty, new and deleted flags. It also
 * covers change notification, XML output, and Reset and SetOriginals. IValidationCollection is a
 * bindable list of these rules, keyed by validation GUID, that can add, remove, save, enable and
 * serialize them to XML.
 */
using System;
using System.Data.OleDb;
using System.ComponentModel;
using System.Xml;

namespace Quarara.Business.Validation.Core
{

    public interface IValidation : INotifyPropertyChanged
    {

        Guid ValidationID { get; set; }
        Guid ProjectID { get; set; }
        ValidationType TypeID { get; set; }
        Guid ParentRuleID { get; set; }
        Guid ColumnID { get; set; }
        string ColumnName { get; set; }
        int TableID { get; set; }
        string ApplicablePeriods { get; set; }
        bool Enabled { get; set; }
        bool Negate { get; set; }
        string CheckValue { get; set; }
        string ValidationNumber { get; set; }
        int ValidationSequenceNumber { get; set; }
        string ValidationDescription { get; set; }
        string CustomValidationMessage { get; set; }
        bool IsDeleted { get; set; }
        bool IsDirty { get; set; }
        bool IsNew { get; set; }
        System.Data.Common.DbConnection DbConnection { get; }
        IValidationCollection ConditionCollection { get; set; }
        XmlNode ToXMLNode(XmlDocument doc, string prefix, string ns);
        void Reset();
        void SetOriginals();

    }

    public interface IValidationCollection : IBindingList
    {

        bool isDirty { get; }

        bool Contains(Guid validationID);

        IValidation ItemByKey(Guid validationID);

        /// <summary>
        /// Creates a rule under the given project and parent rule and returns it.
        /// </summary>
        IValidation Add(Guid projectID, Guid parentRuleID);

        void Remove(Guid validationID);

        XmlNode ToXMLNode(XmlDocument doc, string prefix, string ns);

        void Save();

        void ToEnable();

    }

}
