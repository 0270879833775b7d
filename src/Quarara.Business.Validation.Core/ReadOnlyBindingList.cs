/*
 * Wraps BindingList<T> so that the list itself, not only bound controls, rejects insert, replace,
 * remove and clear while IsReadOnly is true. Subclasses lower IsReadOnly through the protected
 * setter to change the list and raise it again afterwards, and AddNew is refused in every state.
 */
using System;
using System.ComponentModel;

namespace Quarara.Business.Validation.Core
{
    /// <summary>
    /// A BindingList that refuses changes while IsReadOnly is true; subclasses open it for
    /// their own changes by setting IsReadOnly to false and back.
    /// </summary>
    public class ReadOnlyBindingList<T> : BindingList<T>
    {
        /// <summary>
        /// Starts true, so a new list stays locked until a subclass opens it.
        /// </summary>
        private bool _IsReadOnly = true;

        /// <summary>
        /// Turning these flags off tells bound controls not to offer add, edit or remove, and the
        /// overrides below enforce the same rule in code.
        /// </summary>
        protected ReadOnlyBindingList()
        {
            this.AllowNew = false;
            this.AllowEdit = false;
            this.AllowRemove = false;
        }

        public bool IsReadOnly
        {
            get
            {
                return _IsReadOnly;
            }
            protected set
            {
                _IsReadOnly = value;
            }
        }

        protected override void ClearItems()
        {
            if (IsReadOnly)
                throw new NotSupportedException("Clear is invalid on a read only list");
            // AllowRemove is raised only for the base call and then restored, so the constructor's
            // setting survives a clear.
            bool allowRemove = this.AllowRemove;
            this.AllowRemove = true;
            base.ClearItems();
            this.AllowRemove = allowRemove;
        }

        /// <summary>
        /// Refused even when IsReadOnly is false, so items can only enter through InsertItem.
        /// </summary>
        protected override object AddNewCore()
        {
            throw new NotSupportedException("AddNew is invalid on a read only list");
        }

        protected override void InsertItem(int index, T item)
        {
            if (IsReadOnly)
                throw new NotSupportedException("Insert is invalid on a read only list");
            base.InsertItem(index, item);
        }

        protected override void RemoveItem(int index)
        {
            if (IsReadOnly)
                throw new NotSupportedException("Remove is invalid on a read only list");
            // BindingList's own RemoveItem throws while AllowRemove is false, so the flag is
            // raised just for this call and put back after it.
            bool allowRemove = this.AllowRemove;
            this.AllowRemove = true;
            base.RemoveItem(index);
            this.AllowRemove = allowRemove;
        }

        protected override void SetItem(int index, T item)
        {
            if (IsReadOnly)
                throw new NotSupportedException("Change is invalid on a read only list");
            base.SetItem(index, item);
        }
    }
}
