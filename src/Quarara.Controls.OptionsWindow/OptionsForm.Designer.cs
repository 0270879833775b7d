namespace Quarara.Controls.OptionsWindow
{
    partial class OptionsForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.CategoryTreeView = new System.Windows.Forms.TreeView();
            this.PagePanel = new System.Windows.Forms.Panel();
            this.PanelHost = new System.Windows.Forms.Panel();
            this.DescriptionLabel = new System.Windows.Forms.Label();
            this.HeaderLabel = new System.Windows.Forms.Label();
            this.ButtonPanel = new System.Windows.Forms.Panel();
            this.OkButton = new System.Windows.Forms.Button();
            this.CancelOptionsButton = new System.Windows.Forms.Button();
            this.PagePanel.SuspendLayout();
            this.ButtonPanel.SuspendLayout();
            this.SuspendLayout();
            //
            // CategoryTreeView
            //
            this.CategoryTreeView.Dock = System.Windows.Forms.DockStyle.Left;
            this.CategoryTreeView.HideSelection = false;
            this.CategoryTreeView.Name = "CategoryTreeView";
            this.CategoryTreeView.PathSeparator = " > ";
            this.CategoryTreeView.Size = new System.Drawing.Size(180, 403);
            this.CategoryTreeView.TabIndex = 0;
            this.CategoryTreeView.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.CategoryTreeView_AfterSelect);
            //
            // PagePanel
            //
            this.PagePanel.Controls.Add(this.PanelHost);
            this.PagePanel.Controls.Add(this.DescriptionLabel);
            this.PagePanel.Controls.Add(this.HeaderLabel);
            this.PagePanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PagePanel.Name = "PagePanel";
            this.PagePanel.Padding = new System.Windows.Forms.Padding(6, 0, 0, 0);
            this.PagePanel.TabIndex = 1;
            //
            // PanelHost
            //
            this.PanelHost.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PanelHost.Name = "PanelHost";
            this.PanelHost.TabIndex = 2;
            //
            // DescriptionLabel
            //
            this.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Top;
            this.DescriptionLabel.Name = "DescriptionLabel";
            this.DescriptionLabel.Size = new System.Drawing.Size(400, 22);
            this.DescriptionLabel.TabIndex = 1;
            this.DescriptionLabel.Visible = false;
            //
            // HeaderLabel
            //
            this.HeaderLabel.Dock = System.Windows.Forms.DockStyle.Top;
            this.HeaderLabel.Font = new System.Drawing.Font(System.Drawing.SystemFonts.DialogFont, System.Drawing.FontStyle.Bold);
            this.HeaderLabel.Name = "HeaderLabel";
            this.HeaderLabel.Size = new System.Drawing.Size(400, 22);
            this.HeaderLabel.TabIndex = 0;
            this.HeaderLabel.Visible = false;
            //
            // ButtonPanel
            //
            this.ButtonPanel.Controls.Add(this.OkButton);
            this.ButtonPanel.Controls.Add(this.CancelOptionsButton);
            this.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.ButtonPanel.Name = "ButtonPanel";
            this.ButtonPanel.Size = new System.Drawing.Size(604, 37);
            this.ButtonPanel.TabIndex = 2;
            //
            // OkButton
            //
            this.OkButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.OkButton.Location = new System.Drawing.Point(436, 7);
            this.OkButton.Name = "OkButton";
            this.OkButton.Size = new System.Drawing.Size(75, 23);
            this.OkButton.TabIndex = 0;
            this.OkButton.Text = "OK";
            this.OkButton.UseVisualStyleBackColor = true;
            //
            // CancelOptionsButton
            //
            this.CancelOptionsButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.CancelOptionsButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CancelOptionsButton.Location = new System.Drawing.Point(517, 7);
            this.CancelOptionsButton.Name = "CancelOptionsButton";
            this.CancelOptionsButton.Size = new System.Drawing.Size(75, 23);
            this.CancelOptionsButton.TabIndex = 1;
            this.CancelOptionsButton.Text = "Cancel";
            this.CancelOptionsButton.UseVisualStyleBackColor = true;
            //
            // OptionsForm
            //
            this.AcceptButton = this.OkButton;
            this.CancelButton = this.CancelOptionsButton;
            this.ClientSize = new System.Drawing.Size(604, 440);
            this.Controls.Add(this.PagePanel);
            this.Controls.Add(this.CategoryTreeView);
            this.Controls.Add(this.ButtonPanel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "OptionsForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Options";
            this.PagePanel.ResumeLayout(false);
            this.ButtonPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.TreeView CategoryTreeView;
        private System.Windows.Forms.Panel PagePanel;
        private System.Windows.Forms.Panel PanelHost;
        private System.Windows.Forms.Label DescriptionLabel;
        private System.Windows.Forms.Label HeaderLabel;
        private System.Windows.Forms.Panel ButtonPanel;
        private System.Windows.Forms.Button OkButton;
        private System.Windows.Forms.Button CancelOptionsButton;
    }
}
