/*
 * Shows the options pages as a tree on the left and the selected page on the right. Each time the
 * form becomes visible, the tree and the host panel are rebuilt from Panels and the first page is
 * selected. The AfterSelect handler then sets the labels and docks that page into PanelHost.
 */
using System.ComponentModel;
using System.Configuration;
using System.Linq;
using System.Windows.Forms;

namespace Quarara.Controls.OptionsWindow
{
    /// <summary>
    /// Options form with the tree of pages on the left and the selected page on the right. The tree
    /// is built from <see cref="OptionsFormBase.Panels"/> each time the form is shown.
    /// </summary>
    public partial class OptionsForm : OptionsFormBase
    {
        public OptionsForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Chains to the parameterless constructor, so InitializeComponent runs before the settings
        /// are stored.
        /// </summary>
        public OptionsForm(ApplicationSettingsBase appSettings) : this()
        {
            AppSettings = appSettings;
        }

        /// <summary>
        /// Shows the selected page's name (or path) in bold above it.
        /// </summary>
        [Category("Options"), DefaultValue(false)]
        public bool ShowCategoryHeader { get; set; }

        /// <summary>
        /// Shows the selected page's AccessibleDescription above it.
        /// </summary>
        [Category("Options"), DefaultValue(false)]
        public bool ShowCategoryDescription { get; set; }

        protected override void OnVisibleChanged(System.EventArgs e)
        {
            base.OnVisibleChanged(e);
            // Rebuilding on every show picks up pages added or removed since the last show, and
            // hiding the form does nothing.
            if (Visible)
                FillCategoryTree();
        }

        private void FillCategoryTree()
        {
            CategoryTreeView.BeginUpdate();
            CategoryTreeView.Nodes.Clear();
            // The hosted page is removed as well, so no page from the last showing stays on
            // screen.
            PanelHost.Controls.Clear();
            TreeNode firstPanelNode = null;
            foreach (OptionsPanel panel in Panels)
            {
                // Empty parts are dropped, so "\Environment\General\" splits into just
                // "Environment" and "General".
                string[] parts = panel.CategoryPath.Split(new[] { '\\' }, System.StringSplitOptions.RemoveEmptyEntries);
                TreeNodeCollection nodes = CategoryTreeView.Nodes;
                // Every part but the last is a category node, found by key at the current level or
                // added there. For an empty path, Take(-1) yields nothing and the page goes at the
                // root.
                foreach (string category in parts.Take(parts.Length - 1))
                {
                    TreeNode categoryNode = nodes[category] ?? nodes.Add(category, category);
                    nodes = categoryNode.Nodes;
                }
                // A non-empty DisplayName wins over the last part of the path.
                string text = string.IsNullOrEmpty(panel.DisplayName) ? parts.LastOrDefault() : panel.DisplayName;
                TreeNode panelNode = nodes.Add(text, text);
                panelNode.Tag = panel;
                if (firstPanelNode == null)
                    firstPanelNode = panelNode;
            }
            CategoryTreeView.ExpandAll();
            CategoryTreeView.EndUpdate();
            // Set after EndUpdate. With no pages, nothing is selected.
            CategoryTreeView.SelectedNode = firstPanelNode;
        }

        private void CategoryTreeView_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // Category nodes have no Tag, so panel is null for them: the header may still show,
            // but the description is hidden and the host stays empty.
            OptionsPanel panel = e.Node.Tag as OptionsPanel;
            HeaderLabel.Visible = ShowCategoryHeader;
            // FullPath joins the node texts with the tree's " > " separator, for example
            // "Environment > General".
            HeaderLabel.Text = ShowOptionsPanelPath ? e.Node.FullPath : e.Node.Text;
            DescriptionLabel.Visible = ShowCategoryDescription && panel != null;
            DescriptionLabel.Text = panel == null ? string.Empty : panel.AccessibleDescription;
            PanelHost.Controls.Clear();
            if (panel != null)
            {
                panel.Dock = DockStyle.Fill;
                PanelHost.Controls.Add(panel);
            }
        }
    }
}
