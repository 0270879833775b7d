using System;
using System.Text.RegularExpressions;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Quarara.Business.Validation.Core
{
    /// <summary>
    /// Error check methods (ErrorCheckHandler shaped) shared by business objects, with their
    /// argument classes. The target property is read by the field name in the args.
    /// </summary>
    public static class CommonErrorChecks
    {
        /// <summary>Args for IntegerMinValue: the field and its smallest allowed value.</summary>
        public class IntegerMinValueRuleArgs : ErrorCheckArgs
        {
            private int _MinValue;

            public int MinValue
            {
                get
                {
                    return _MinValue;
                }
            }

            public IntegerMinValueRuleArgs(string fieldname, int minValue) : base(fieldname)
            {
                _MinValue = minValue;
            }

            public override string ToString()
            {
                return base.ToString() + "!" + _MinValue.ToString();
            }
        }

        /// <summary>Args for RegExMatch: the field and the pattern its text must match.</summary>
        public class RegExRuleArgs : ErrorCheckArgs
        {
            private Regex _Regex;

            public Regex RegEx
            {
                get
                {
                    return _Regex;
                }
            }

            public RegExRuleArgs(string fieldname, string pattern) : base(fieldname)
            {
                _Regex = new Regex(pattern);
            }

            public override string ToString()
            {
                return base.ToString() + "!" + _Regex.ToString();
            }
        }

        /// <summary>Fails when the field's integer value is less than MinValue.</summary>
        public static bool IntegerMinValue(object target, IErrorCheckArgs e)
        {
            IntegerMinValueRuleArgs args = (IntegerMinValueRuleArgs)e;
            int value = Conversions.ToInteger(Interaction.CallByName(target, e.FieldName, CallType.Get));
            if (value < args.MinValue)
            {
                e.Description = string.Format("{0} can not be less than {1}", e.FieldName, args.MinValue);
                return false;
            }
            return true;
        }

        /// <summary>Fails when the field's text does not match the pattern.</summary>
        public static bool RegExMatch(object target, IErrorCheckArgs e)
        {
            RegExRuleArgs args = (RegExRuleArgs)e;
            string value = Conversions.ToString(Interaction.CallByName(target, e.FieldName, CallType.Get));
            if (!args.RegEx.IsMatch(value ?? string.Empty))
            {
                e.Description = string.Format("{0} does not match the pattern {1}", e.FieldName, args.RegEx);
                return false;
            }
            return true;
        }
    }
}
