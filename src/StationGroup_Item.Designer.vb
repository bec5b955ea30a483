<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationGroup_Item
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
        Me.CheckStatus = New System.Windows.Forms.CheckBox()
        Me.LabelState = New System.Windows.Forms.Label()
        Me.LabelItem = New System.Windows.Forms.Label()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CheckStatus
        '
        Me.CheckStatus.AutoSize = True
        Me.CheckStatus.Dock = System.Windows.Forms.DockStyle.Left
        Me.CheckStatus.Location = New System.Drawing.Point(0, 0)
        Me.CheckStatus.Name = "CheckStatus"
        Me.CheckStatus.Size = New System.Drawing.Size(15, 22)
        Me.CheckStatus.TabIndex = 0
        Me.CheckStatus.UseVisualStyleBackColor = True
        '
        'LabelState
        '
        Me.LabelState.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelState.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LabelState.Location = New System.Drawing.Point(343, 0)
        Me.LabelState.Name = "LabelState"
        Me.LabelState.Size = New System.Drawing.Size(140, 22)
        Me.LabelState.TabIndex = 1
        Me.LabelState.Text = "LabelState"
        Me.LabelState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelItem
        '
        Me.LabelItem.AutoEllipsis = True
        Me.LabelItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelItem.Location = New System.Drawing.Point(33, 0)
        Me.LabelItem.Name = "LabelItem"
        Me.LabelItem.Size = New System.Drawing.Size(310, 22)
        Me.LabelItem.TabIndex = 2
        Me.LabelItem.Text = "LabelItem"
        Me.LabelItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelStatus
        '
        Me.LabelStatus.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LabelStatus.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelStatus.Image = My.Resources.Resources.fabric_worked
        Me.LabelStatus.Location = New System.Drawing.Point(15, 0)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(18, 22)
        Me.LabelStatus.TabIndex = 21
        '
        'StationGroup_Item
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.LabelItem)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.LabelState)
        Me.Controls.Add(Me.CheckStatus)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Name = "StationGroup_Item"
        Me.Size = New System.Drawing.Size(483, 22)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckStatus As CheckBox
    Friend WithEvents LabelState As Label
    Friend WithEvents LabelItem As Label
    Friend WithEvents LabelStatus As Label

End Class
