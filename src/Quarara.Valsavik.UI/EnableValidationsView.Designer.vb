Option Explicit On
Option Strict On
Option Infer Off

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EnableValidationsView
    Inherits Quarara.Core.UI.WinForms.ViewBase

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
        Me.components = New System.ComponentModel.Container()
        Me.IValidationCollectionBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.IValidationBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ValidationsListView = New System.Windows.Forms.ListView()
        Me.CategoryColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FieldNameColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DescriptionColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EnableButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        CType(Me.IValidationCollectionBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IValidationBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'IValidationCollectionBindingSource
        '
        Me.IValidationCollectionBindingSource.DataSource = GetType(Quarara.Business.Validation.Core.IValidationCollection)
        '
        'IValidationBindingSource
        '
        Me.IValidationBindingSource.DataSource = GetType(Quarara.Business.Validation.Core.IValidation)
        '
        'ValidationsListView
        '
        Me.ValidationsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CategoryColumn, Me.FieldNameColumn, Me.DescriptionColumn})
        Me.ValidationsListView.FullRowSelect = True
        Me.ValidationsListView.HideSelection = False
        Me.ValidationsListView.Location = New System.Drawing.Point(3, 3)
        Me.ValidationsListView.Name = "ValidationsListView"
        Me.ValidationsListView.Size = New System.Drawing.Size(594, 365)
        Me.ValidationsListView.TabIndex = 0
        Me.ValidationsListView.UseCompatibleStateImageBehavior = False
        Me.ValidationsListView.View = System.Windows.Forms.View.Details
        '
        'CategoryColumn
        '
        Me.CategoryColumn.Text = "Category"
        Me.CategoryColumn.Width = 83
        '
        'FieldNameColumn
        '
        Me.FieldNameColumn.Text = "Field Name"
        Me.FieldNameColumn.Width = 169
        '
        'DescriptionColumn
        '
        Me.DescriptionColumn.Text = "Description"
        Me.DescriptionColumn.Width = 337
        '
        'EnableButton
        '
        Me.EnableButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EnableButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.EnableButton.Location = New System.Drawing.Point(441, 374)
        Me.EnableButton.Name = "EnableButton"
        Me.EnableButton.Size = New System.Drawing.Size(75, 23)
        Me.EnableButton.TabIndex = 1
        Me.EnableButton.Text = "&Enable"
        Me.EnableButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(522, 374)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "&Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'EnableValidationsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.EnableButton)
        Me.Controls.Add(Me.ValidationsListView)
        Me.Name = "EnableValidationsView"
        Me.Size = New System.Drawing.Size(600, 400)
        CType(Me.IValidationCollectionBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IValidationBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents IValidationCollectionBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents IValidationBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ValidationsListView As System.Windows.Forms.ListView
    Friend WithEvents CategoryColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents FieldNameColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents DescriptionColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents EnableButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button

End Class
