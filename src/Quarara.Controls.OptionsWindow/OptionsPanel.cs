using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Quarara.Controls.OptionsWindow
{
    /// <summary>
    /// A page of the options form. <see cref="CategoryPath"/> places it in the form's tree: every part
    /// but the last is a category node, and the page itself shows there under <see cref="DisplayName"/>.
    /// </summary>
    public class OptionsPanel : UserControl
    {
        /// <summary>
        /// Backslash separated path, e.g. "Environment\AppOptionsPanel".
        /// </summary>
        [Category("Options"), DefaultValue("")]
        public string CategoryPath { get; set; } = string.Empty;

        /// <summary>
        /// Text of the page's node in the tree; the last part of the path when empty.
        /// </summary>
        [Category("Options"), DefaultValue("")]
        public string DisplayName { get; set; } = string.Empty;

        /// <summary>
        /// Set by the page when its values change; cleared when they are saved or reset.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool OptionsUpdated { get; set; }

        /// <summary>
        /// Runs when the form is closed with OK. Pages override it to keep their values.
        /// </summary>
        protected virtual void OptionsSaving(object sender, EventArgs e)
        {
            OptionsUpdated = false;
        }

        /// <summary>
        /// Runs when the form is closed without OK. Pages override it to undo their changes.
        /// </summary>
        protected virtual void ResetForm(object sender, EventArgs e)
        {
            OptionsUpdated = false;
        }

        internal void SaveOptions(object sender, EventArgs e)
        {
            OptionsSaving(sender, e);
        }

        internal void ResetOptions(object sender, EventArgs e)
        {
            ResetForm(sender, e);
        }
    }
}
