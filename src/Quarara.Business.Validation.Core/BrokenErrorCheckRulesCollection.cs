using Quarara.Business.Validation.Core.Infrastructure;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace Quarara.Business.Validation.Core
{
    public class BrokenErrorCheckRulesCollection : ReadOnlyBindingList<IBrokenErrorCheck>, IBrokenErrorCheckRulesCollection
    {
        public IBrokenErrorCheck GetFirstBrokenCheck(string fieldname)
        {
            foreach (IBrokenErrorCheck rule in this)
            {
                BrokenErrorCheck r = (BrokenErrorCheck)rule;
                // Compares FieldName case-sensitively; an entry whose type is not BrokenErrorCheck
                // fails this cast with an InvalidCastException.
                if (Operators.CompareString(r.FieldName, fieldname, false) == 0)
                    return rule;
            }
            // Null when no broken check matches the field, including on an empty list.
            return null;
        }

        internal BrokenErrorCheckRulesCollection()
        { }

        /// <summary>
        /// Removes any entry with the same check name first, so a check appears at most once and a
        /// re-failed check moves to the end of the list.
        /// </summary>
        internal void Add(ErrorCheckMethod rule)
        {

            // ensure no other rule results for same check
            Remove(rule);

            // bypass exceptions thrown in ReadOnlyList
            IsReadOnly = false;

            // add the rule
            base.Add(new BrokenErrorCheck(rule));

            // restore the read only status
            IsReadOnly = true;
        }

        internal void Remove(ErrorCheckMethod rule)
        {

            // bypass exceptions thrown in ReadOnlyList
            IsReadOnly = false;

            // look for existing rule
            for (int index = 0; index <= Count - 1; index += 1)
            {
                // Matching is by ErrorCheckName with an ordinal, case-sensitive compare
                // (textCompare false), so names differing only in case count as different checks;
                // only the first match is removed, which is enough while Add keeps each name once.
                if (Operators.CompareString(this[index].ErrorCheckName, rule.ErrorCheckName, false) == 0)
                {
                    RemoveAt(index);
                    break;

                }
            }

            // restore the read only status
            IsReadOnly = true;

        }

        internal void ClearItems()
        {

            // bypass exceptions thrown in ReadOnlyList
            IsReadOnly = false;

            base.ClearItems();

            // restore the read only status
            IsReadOnly = true;

        }

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            bool first = true;
            foreach (IBrokenErrorCheck rule in this)
            {
                BrokenErrorCheck r = (BrokenErrorCheck)rule;
                // Separators go only between descriptions, so one check yields no newline and an
                // empty list yields an empty string.
                if (first)
                    first = false;
                else
                    sb.Append(System.Environment.NewLine);
                sb.Append(r.Description);
            }
            return sb.ToString();
        }

    }
}
