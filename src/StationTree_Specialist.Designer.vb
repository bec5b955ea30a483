<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationTree_Specialist
    Inherits System.Windows.Forms.UserControl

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
        Me.PanelCaption = New System.Windows.Forms.Panel()
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.CheckStatus = New System.Windows.Forms.CheckBox()
        Me.PanelCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.LabelStatus)
        Me.PanelCaption.Controls.Add(Me.CheckStatus)
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 0)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(631, 26)
        Me.PanelCaption.TabIndex = 1
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoEllipsis = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCaption.Location = New System.Drawing.Point(20, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(499, 26)
        Me.LabelCaption.TabIndex = 13
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelStatus
        '
        Me.LabelStatus.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelStatus.ForeColor = System.Drawing.SystemColors.GrayText
        Me.LabelStatus.Location = New System.Drawing.Point(519, 0)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(112, 26)
        Me.LabelStatus.TabIndex = 7
        Me.LabelStatus.Text = "LabelStatus"
        Me.LabelStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckStatus
        '
        Me.CheckStatus.AutoSize = True
        Me.CheckStatus.Dock = System.Windows.Forms.DockStyle.Left
        Me.CheckStatus.Location = New System.Drawing.Point(0, 0)
        Me.CheckStatus.Name = "CheckStatus"
        Me.CheckStatus.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.CheckStatus.Size = New System.Drawing.Size(20, 26)
        Me.CheckStatus.TabIndex = 15
        Me.CheckStatus.UseVisualStyleBackColor = True
        '
        'StationTree_Specialist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "StationTree_Specialist"
        Me.Size = New System.Drawing.Size(631, 91)
        Me.PanelCaption.ResumeLayout(False)
        Me.PanelCaption.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents CheckStatus As System.Windows.Forms.CheckBox

End Class
