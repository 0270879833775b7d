Imports Quarara.Core.UI.WinForms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MeasurementRecordView
    Inherits ViewBase

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PeriodValueScrollPanel = New System.Windows.Forms.Panel
        Me.PeriodValueContainerPanel = New System.Windows.Forms.Panel
        Me.PeriodSectionPanel = New System.Windows.Forms.Panel
        Me.PeriodLabelContainerPanel = New System.Windows.Forms.Panel
        Me.MeasurementItemContainerPanel = New System.Windows.Forms.Panel
        Me.MeasurementItemColumnLabel = New System.Windows.Forms.Label
        Me.MeasurementItemSectionPanel = New System.Windows.Forms.Panel
        Me.PeriodValueScrollPanel.SuspendLayout()
        Me.PeriodSectionPanel.SuspendLayout()
        Me.MeasurementItemSectionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PeriodValueScrollPanel
        '
        Me.PeriodValueScrollPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.PeriodValueScrollPanel.AutoScroll = True
        Me.PeriodValueScrollPanel.Controls.Add(Me.PeriodValueContainerPanel)
        Me.PeriodValueScrollPanel.Location = New System.Drawing.Point(0, 17)
        Me.PeriodValueScrollPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.PeriodValueScrollPanel.Name = "PeriodValueScrollPanel"
        Me.PeriodValueScrollPanel.Size = New System.Drawing.Size(296, 176)
        Me.PeriodValueScrollPanel.TabIndex = 2
        '
        'PeriodValueContainerPanel
        '
        Me.PeriodValueContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.PeriodValueContainerPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.PeriodValueContainerPanel.Name = "PeriodValueContainerPanel"
        Me.PeriodValueContainerPanel.Size = New System.Drawing.Size(88, 59)
        Me.PeriodValueContainerPanel.TabIndex = 0
        '
        'PeriodSectionPanel
        '
        Me.PeriodSectionPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.PeriodSectionPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PeriodSectionPanel.Controls.Add(Me.PeriodValueScrollPanel)
        Me.PeriodSectionPanel.Controls.Add(Me.PeriodLabelContainerPanel)
        Me.PeriodSectionPanel.Location = New System.Drawing.Point(162, 3)
        Me.PeriodSectionPanel.Name = "PeriodSectionPanel"
        Me.PeriodSectionPanel.Size = New System.Drawing.Size(300, 197)
        Me.PeriodSectionPanel.TabIndex = 43
        '
        'PeriodLabelContainerPanel
        '
        Me.PeriodLabelContainerPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PeriodLabelContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.PeriodLabelContainerPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.PeriodLabelContainerPanel.Name = "PeriodLabelContainerPanel"
        Me.PeriodLabelContainerPanel.Size = New System.Drawing.Size(296, 17)
        Me.PeriodLabelContainerPanel.TabIndex = 1
        '
        'MeasurementItemContainerPanel
        '
        Me.MeasurementItemContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.MeasurementItemContainerPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.MeasurementItemContainerPanel.Name = "MeasurementItemContainerPanel"
        Me.MeasurementItemContainerPanel.Size = New System.Drawing.Size(155, 50)
        Me.MeasurementItemContainerPanel.TabIndex = 0
        '
        'MeasurementItemColumnLabel
        '
        Me.MeasurementItemColumnLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.MeasurementItemColumnLabel.Location = New System.Drawing.Point(7, 6)
        Me.MeasurementItemColumnLabel.Name = "MeasurementItemColumnLabel"
        Me.MeasurementItemColumnLabel.Size = New System.Drawing.Size(145, 15)
        Me.MeasurementItemColumnLabel.TabIndex = 44
        Me.MeasurementItemColumnLabel.Text = "Item"
        Me.MeasurementItemColumnLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'MeasurementItemSectionPanel
        '
        Me.MeasurementItemSectionPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MeasurementItemSectionPanel.Controls.Add(Me.MeasurementItemContainerPanel)
        Me.MeasurementItemSectionPanel.Location = New System.Drawing.Point(2, 22)
        Me.MeasurementItemSectionPanel.Name = "MeasurementItemSectionPanel"
        Me.MeasurementItemSectionPanel.Size = New System.Drawing.Size(155, 178)
        Me.MeasurementItemSectionPanel.TabIndex = 45
        '
        'MeasurementRecordView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PeriodSectionPanel)
        Me.Controls.Add(Me.MeasurementItemColumnLabel)
        Me.Controls.Add(Me.MeasurementItemSectionPanel)
        Me.Name = "MeasurementRecordView"
        Me.Size = New System.Drawing.Size(465, 203)
        Me.PeriodValueScrollPanel.ResumeLayout(False)
        Me.PeriodSectionPanel.ResumeLayout(False)
        Me.MeasurementItemSectionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#Region "Control definitions"
    Friend WithEvents PeriodValueScrollPanel As System.Windows.Forms.Panel
    Friend WithEvents PeriodValueContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents PeriodSectionPanel As System.Windows.Forms.Panel
    Friend WithEvents PeriodLabelContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents MeasurementItemContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents MeasurementItemColumnLabel As System.Windows.Forms.Label
    Friend WithEvents MeasurementItemSectionPanel As System.Windows.Forms.Panel

#End Region

End Class
