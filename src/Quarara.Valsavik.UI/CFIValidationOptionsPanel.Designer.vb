<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CFIValidationOptionsPanel
    Inherits Quarara.Controls.OptionsWindow.OptionsPanel

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RulesLabel = New System.Windows.Forms.Label()
        Me.SingleRulesTreeView = New System.Windows.Forms.TreeView()
        Me.AddValidationButton = New System.Windows.Forms.Button()
        Me.EditValidationButton = New System.Windows.Forms.Button()
        Me.RemoveValidationButton = New System.Windows.Forms.Button()
        Me.TreeTabControl = New System.Windows.Forms.TabControl()
        Me.SingleTabPage = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ComplexRuleTreeView = New System.Windows.Forms.TreeView()
        Me.TreeTabControl.SuspendLayout()
        Me.SingleTabPage.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'RulesLabel
        '
        Me.RulesLabel.AutoSize = True
        Me.RulesLabel.Location = New System.Drawing.Point(2, 0)
        Me.RulesLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.RulesLabel.Name = "RulesLabel"
        Me.RulesLabel.Size = New System.Drawing.Size(34, 13)
        Me.RulesLabel.TabIndex = 0
        Me.RulesLabel.Text = "Rules"
        '
        'SingleRulesTreeView
        '
        Me.SingleRulesTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SingleRulesTreeView.HideSelection = False
        Me.SingleRulesTreeView.Location = New System.Drawing.Point(5, 5)
        Me.SingleRulesTreeView.Margin = New System.Windows.Forms.Padding(2)
        Me.SingleRulesTreeView.Name = "SingleRulesTreeView"
        Me.SingleRulesTreeView.Size = New System.Drawing.Size(364, 180)
        Me.SingleRulesTreeView.TabIndex = 1
        '
        'AddValidationButton
        '
        Me.AddValidationButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddValidationButton.Location = New System.Drawing.Point(149, 237)
        Me.AddValidationButton.Name = "AddValidationButton"
        Me.AddValidationButton.Size = New System.Drawing.Size(75, 23)
        Me.AddValidationButton.TabIndex = 2
        Me.AddValidationButton.Text = "&Add"
        Me.AddValidationButton.UseVisualStyleBackColor = True
        '
        'EditValidationButton
        '
        Me.EditValidationButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditValidationButton.Location = New System.Drawing.Point(231, 238)
        Me.EditValidationButton.Name = "EditValidationButton"
        Me.EditValidationButton.Size = New System.Drawing.Size(75, 23)
        Me.EditValidationButton.TabIndex = 3
        Me.EditValidationButton.Text = "&Edit"
        Me.EditValidationButton.UseVisualStyleBackColor = True
        '
        'RemoveValidationButton
        '
        Me.RemoveValidationButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveValidationButton.Location = New System.Drawing.Point(313, 238)
        Me.RemoveValidationButton.Name = "RemoveValidationButton"
        Me.RemoveValidationButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveValidationButton.TabIndex = 4
        Me.RemoveValidationButton.Text = "&Remove"
        Me.RemoveValidationButton.UseVisualStyleBackColor = True
        '
        'TreeTabControl
        '
        Me.TreeTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeTabControl.Controls.Add(Me.SingleTabPage)
        Me.TreeTabControl.Controls.Add(Me.TabPage2)
        Me.TreeTabControl.Location = New System.Drawing.Point(5, 16)
        Me.TreeTabControl.Name = "TreeTabControl"
        Me.TreeTabControl.SelectedIndex = 0
        Me.TreeTabControl.Size = New System.Drawing.Size(382, 216)
        Me.TreeTabControl.TabIndex = 5
        '
        'SingleTabPage
        '
        Me.SingleTabPage.Controls.Add(Me.SingleRulesTreeView)
        Me.SingleTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SingleTabPage.Name = "SingleTabPage"
        Me.SingleTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SingleTabPage.Size = New System.Drawing.Size(374, 190)
        Me.SingleTabPage.TabIndex = 0
        Me.SingleTabPage.Text = "Single"
        Me.SingleTabPage.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ComplexRuleTreeView)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(374, 190)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Complex"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ComplexRuleTreeView
        '
        Me.ComplexRuleTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComplexRuleTreeView.Location = New System.Drawing.Point(4, 4)
        Me.ComplexRuleTreeView.Name = "ComplexRuleTreeView"
        Me.ComplexRuleTreeView.Size = New System.Drawing.Size(364, 183)
        Me.ComplexRuleTreeView.TabIndex = 0
        '
        'CFIValidationOptionsPanel
        '
        Me.AccessibleDescription = "CFI data validation rules specification."
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CategoryPath = "CFI\Validation\ValidationPanel"
        Me.Controls.Add(Me.TreeTabControl)
        Me.Controls.Add(Me.RemoveValidationButton)
        Me.Controls.Add(Me.EditValidationButton)
        Me.Controls.Add(Me.AddValidationButton)
        Me.Controls.Add(Me.RulesLabel)
        Me.DisplayName = "Rules"
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "CFIValidationOptionsPanel"
        Me.Size = New System.Drawing.Size(391, 277)
        Me.TreeTabControl.ResumeLayout(False)
        Me.SingleTabPage.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RulesLabel As System.Windows.Forms.Label
    Friend WithEvents SingleRulesTreeView As System.Windows.Forms.TreeView
    Friend WithEvents AddValidationButton As System.Windows.Forms.Button
    Friend WithEvents EditValidationButton As System.Windows.Forms.Button
    Friend WithEvents RemoveValidationButton As System.Windows.Forms.Button
    Friend WithEvents TreeTabControl As System.Windows.Forms.TabControl
    Friend WithEvents SingleTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ComplexRuleTreeView As System.Windows.Forms.TreeView
End Class
