using System;
using System.ComponentModel;
using System.Configuration;
using System.Windows.Forms;

namespace Quarara.Controls.OptionsWindow
{
    /// <summary>
    /// Base of the options forms. Closing with OK has every page save and then saves the settings;
    /// closing any other way has every page reset.
    /// </summary>
    public class OptionsFormBase : Form, IOptionsForm
    {
        private readonly OptionsPanelList panels = new OptionsPanelList();

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public ApplicationSettingsBase AppSettings { get; set; }

        [Browsable(false)]
        public OptionsPanelList Panels
        {
            get { return panels; }
        }

        /// <summary>
        /// Shows the selected page's place in the tree above it instead of its name alone.
        /// </summary>
        [Category("Options"), DefaultValue(false)]
        public bool ShowOptionsPanelPath { get; set; }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            base.OnFormClosing(e);
            if (e.Cancel)
                return;
            foreach (OptionsPanel panel in Panels)
            {
                if (DialogResult == DialogResult.OK)
                    panel.SaveOptions(this, EventArgs.Empty);
                else
                    panel.ResetOptions(this, EventArgs.Empty);
            }
            if (DialogResult == DialogResult.OK && AppSettings != null)
                AppSettings.Save();
        }
    }
}
