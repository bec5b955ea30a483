<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationTree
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
        Me.PanelCaption = New System.Windows.Forms.Panel
        Me.LabelCaption = New System.Windows.Forms.Label
        Me.LabelStatus = New System.Windows.Forms.Label
        Me.LabelState = New System.Windows.Forms.Label
        Me.PanelCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.LabelStatus)
        Me.PanelCaption.Controls.Add(Me.LabelState)
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 0)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(581, 26)
        Me.PanelCaption.TabIndex = 0
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoEllipsis = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCaption.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelCaption.Location = New System.Drawing.Point(18, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(451, 26)
        Me.LabelCaption.TabIndex = 15
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelStatus
        '
        Me.LabelStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelStatus.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelStatus.Image = My.Resources.Resources.fabric_worked
        Me.LabelStatus.Location = New System.Drawing.Point(0, 0)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(18, 26)
        Me.LabelStatus.TabIndex = 21
        '
        'LabelState
        '
        Me.LabelState.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelState.ForeColor = System.Drawing.SystemColors.GrayText
        Me.LabelState.Location = New System.Drawing.Point(469, 0)
        Me.LabelState.Name = "LabelState"
        Me.LabelState.Size = New System.Drawing.Size(112, 26)
        Me.LabelState.TabIndex = 14
        Me.LabelState.Text = "LabelState"
        Me.LabelState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StationTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "StationTree"
        Me.Size = New System.Drawing.Size(581, 257)
        Me.PanelCaption.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents LabelState As System.Windows.Forms.Label
    Friend WithEvents LabelStatus As System.Windows.Forms.Label

End Class
