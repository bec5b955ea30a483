<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComplexTree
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
        Me.PictureSort = New System.Windows.Forms.PictureBox()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.UBalance = New XRB.SystemBalance()
        Me.PanelCaption.SuspendLayout()
        CType(Me.PictureSort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.PictureSort)
        Me.PanelCaption.Controls.Add(Me.LabelStatus)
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
        Me.LabelCaption.Location = New System.Drawing.Point(0, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(449, 26)
        Me.LabelCaption.TabIndex = 15
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureSort
        '
        Me.PictureSort.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureSort.Location = New System.Drawing.Point(449, 0)
        Me.PictureSort.Name = "PictureSort"
        Me.PictureSort.Size = New System.Drawing.Size(20, 26)
        Me.PictureSort.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureSort.TabIndex = 16
        Me.PictureSort.TabStop = False
        '
        'LabelStatus
        '
        Me.LabelStatus.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelStatus.ForeColor = System.Drawing.SystemColors.GrayText
        Me.LabelStatus.Location = New System.Drawing.Point(469, 0)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(112, 26)
        Me.LabelStatus.TabIndex = 14
        Me.LabelStatus.Text = "LabelStatus"
        Me.LabelStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UBalance
        '
        Me.UBalance.BackColor = System.Drawing.SystemColors.Window
        Me.UBalance.Dock = System.Windows.Forms.DockStyle.Top
        Me.UBalance.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.UBalance.Location = New System.Drawing.Point(0, 26)
        Me.UBalance.Name = "UBalance"
        Me.UBalance.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.UBalance.Selected = False
        Me.UBalance.Size = New System.Drawing.Size(581, 29)
        Me.UBalance.TabIndex = 1
        '
        'ComplexTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.UBalance)
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "ComplexTree"
        Me.Size = New System.Drawing.Size(581, 257)
        Me.PanelCaption.ResumeLayout(False)
        CType(Me.PictureSort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents UBalance As XRB.SystemBalance
    Friend WithEvents PictureSort As System.Windows.Forms.PictureBox
End Class
