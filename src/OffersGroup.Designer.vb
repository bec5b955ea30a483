<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OffersGroup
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
        Me.VSeparator3 = New XRB.VSeparator
        Me.LabelAmount = New System.Windows.Forms.Label
        Me.VSeparator2 = New XRB.VSeparator
        Me.LabelAdjustment = New System.Windows.Forms.Label
        Me.VSeparator1 = New XRB.VSeparator
        Me.PictureState = New System.Windows.Forms.PictureBox
        Me.LabelPrice = New System.Windows.Forms.Label
        Me.HSeparator1 = New XRB.HSeparator
        Me.Panel_Content = New System.Windows.Forms.Panel
        Me.PanelCaption.SuspendLayout()
        CType(Me.PictureState, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.VSeparator3)
        Me.PanelCaption.Controls.Add(Me.LabelAmount)
        Me.PanelCaption.Controls.Add(Me.VSeparator2)
        Me.PanelCaption.Controls.Add(Me.LabelAdjustment)
        Me.PanelCaption.Controls.Add(Me.VSeparator1)
        Me.PanelCaption.Controls.Add(Me.PictureState)
        Me.PanelCaption.Controls.Add(Me.LabelPrice)
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 10)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(550, 26)
        Me.PanelCaption.TabIndex = 2
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoEllipsis = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCaption.Location = New System.Drawing.Point(20, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(147, 26)
        Me.LabelCaption.TabIndex = 13
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VSeparator3
        '
        Me.VSeparator3.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator3.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator3.Location = New System.Drawing.Point(167, 0)
        Me.VSeparator3.Name = "VSeparator3"
        Me.VSeparator3.Size = New System.Drawing.Size(3, 26)
        Me.VSeparator3.TabIndex = 12
        '
        'LabelAmount
        '
        Me.LabelAmount.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelAmount.ForeColor = System.Drawing.Color.Gray
        Me.LabelAmount.Location = New System.Drawing.Point(170, 0)
        Me.LabelAmount.Name = "LabelAmount"
        Me.LabelAmount.Size = New System.Drawing.Size(105, 26)
        Me.LabelAmount.TabIndex = 11
        Me.LabelAmount.Text = "LabelAmount"
        Me.LabelAmount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VSeparator2
        '
        Me.VSeparator2.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator2.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator2.Location = New System.Drawing.Point(275, 0)
        Me.VSeparator2.Name = "VSeparator2"
        Me.VSeparator2.Size = New System.Drawing.Size(3, 26)
        Me.VSeparator2.TabIndex = 10
        Me.VSeparator2.Visible = False
        '
        'LabelAdjustment
        '
        Me.LabelAdjustment.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelAdjustment.ForeColor = System.Drawing.Color.Gray
        Me.LabelAdjustment.Location = New System.Drawing.Point(278, 0)
        Me.LabelAdjustment.Name = "LabelAdjustment"
        Me.LabelAdjustment.Size = New System.Drawing.Size(108, 26)
        Me.LabelAdjustment.TabIndex = 9
        Me.LabelAdjustment.Text = "LabelAdjustment"
        Me.LabelAdjustment.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelAdjustment.Visible = False
        '
        'VSeparator1
        '
        Me.VSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator1.Location = New System.Drawing.Point(386, 0)
        Me.VSeparator1.Name = "VSeparator1"
        Me.VSeparator1.Size = New System.Drawing.Size(3, 26)
        Me.VSeparator1.TabIndex = 8
        Me.VSeparator1.Visible = False
        '
        'PictureState
        '
        Me.PictureState.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureState.Location = New System.Drawing.Point(0, 0)
        Me.PictureState.Name = "PictureState"
        Me.PictureState.Size = New System.Drawing.Size(20, 26)
        Me.PictureState.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureState.TabIndex = 14
        Me.PictureState.TabStop = False
        '
        'LabelPrice
        '
        Me.LabelPrice.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelPrice.ForeColor = System.Drawing.Color.Gray
        Me.LabelPrice.Location = New System.Drawing.Point(389, 0)
        Me.LabelPrice.Name = "LabelPrice"
        Me.LabelPrice.Size = New System.Drawing.Size(161, 26)
        Me.LabelPrice.TabIndex = 15
        Me.LabelPrice.Text = "LabelPrice"
        Me.LabelPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelPrice.Visible = False
        '
        'HSeparator1
        '
        Me.HSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.HSeparator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HSeparator1.LeftPadding = 0
        Me.HSeparator1.Location = New System.Drawing.Point(0, 36)
        Me.HSeparator1.Name = "HSeparator1"
        Me.HSeparator1.RightPadding = 0
        Me.HSeparator1.Size = New System.Drawing.Size(550, 3)
        Me.HSeparator1.TabIndex = 3
        '
        'Panel_Content
        '
        Me.Panel_Content.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Content.Location = New System.Drawing.Point(0, 39)
        Me.Panel_Content.Name = "Panel_Content"
        Me.Panel_Content.Size = New System.Drawing.Size(550, 55)
        Me.Panel_Content.TabIndex = 4
        '
        'OffersGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.Panel_Content)
        Me.Controls.Add(Me.HSeparator1)
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "OffersGroup"
        Me.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Size = New System.Drawing.Size(550, 154)
        Me.PanelCaption.ResumeLayout(False)
        CType(Me.PictureState, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HSeparator1 As XRB.HSeparator
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents VSeparator3 As XRB.VSeparator
    Friend WithEvents LabelAmount As System.Windows.Forms.Label
    Friend WithEvents VSeparator2 As XRB.VSeparator
    Friend WithEvents LabelAdjustment As System.Windows.Forms.Label
    Friend WithEvents VSeparator1 As XRB.VSeparator
    Friend WithEvents PictureState As System.Windows.Forms.PictureBox
    Friend WithEvents Panel_Content As System.Windows.Forms.Panel
    Friend WithEvents LabelPrice As System.Windows.Forms.Label
End Class
