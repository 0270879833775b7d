/*
 * Read-only data a rule is built from: connection, identifier, field name, check value, number and
 * custom message.
 */
using System;
using System.Data.Common;

namespace Quarara.Business.Validation.Core.Rules
{

    public interface IValidationRuleData
    {

        DbConnection Connection { get; }
        Guid ID { get; }
        string FieldName { get; }
        string CheckValue { get; }
        string ValidationNumber { get; }
        string CustomValidationMessage { get; }

    }

}
