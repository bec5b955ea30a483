<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TradesItem
    Inherits System.Windows.Forms.UserControl

    'Form overrides dispose to clean up the component list.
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
        Me.LabelBuy = New System.Windows.Forms.Label
        Me.VSeparator1 = New XRB.VSeparator
        Me.LabelSell = New System.Windows.Forms.Label
        Me.HSeparator1 = New XRB.HSeparator
        Me.PanelCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.VSeparator3)
        Me.PanelCaption.Controls.Add(Me.LabelAmount)
        Me.PanelCaption.Controls.Add(Me.VSeparator2)
        Me.PanelCaption.Controls.Add(Me.LabelBuy)
        Me.PanelCaption.Controls.Add(Me.VSeparator1)
        Me.PanelCaption.Controls.Add(Me.LabelSell)
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 0)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(700, 27)
        Me.PanelCaption.TabIndex = 8
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoEllipsis = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCaption.Location = New System.Drawing.Point(0, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(398, 27)
        Me.LabelCaption.TabIndex = 13
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VSeparator3
        '
        Me.VSeparator3.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator3.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator3.Location = New System.Drawing.Point(398, 0)
        Me.VSeparator3.Name = "VSeparator3"
        Me.VSeparator3.Size = New System.Drawing.Size(3, 27)
        Me.VSeparator3.TabIndex = 12
        '
        'LabelAmount
        '
        Me.LabelAmount.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelAmount.Location = New System.Drawing.Point(401, 0)
        Me.LabelAmount.Name = "LabelAmount"
        Me.LabelAmount.Size = New System.Drawing.Size(98, 27)
        Me.LabelAmount.TabIndex = 11
        Me.LabelAmount.Text = "LabelAmount"
        Me.LabelAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VSeparator2
        '
        Me.VSeparator2.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator2.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator2.Location = New System.Drawing.Point(499, 0)
        Me.VSeparator2.Name = "VSeparator2"
        Me.VSeparator2.Size = New System.Drawing.Size(3, 27)
        Me.VSeparator2.TabIndex = 10
        '
        'LabelBuy
        '
        Me.LabelBuy.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelBuy.Location = New System.Drawing.Point(502, 0)
        Me.LabelBuy.Name = "LabelBuy"
        Me.LabelBuy.Size = New System.Drawing.Size(93, 27)
        Me.LabelBuy.TabIndex = 9
        Me.LabelBuy.Text = "LabelBuy"
        Me.LabelBuy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VSeparator1
        '
        Me.VSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator1.Location = New System.Drawing.Point(595, 0)
        Me.VSeparator1.Name = "VSeparator1"
        Me.VSeparator1.Size = New System.Drawing.Size(3, 27)
        Me.VSeparator1.TabIndex = 8
        '
        'LabelSell
        '
        Me.LabelSell.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelSell.Location = New System.Drawing.Point(598, 0)
        Me.LabelSell.Name = "LabelSell"
        Me.LabelSell.Size = New System.Drawing.Size(102, 27)
        Me.LabelSell.TabIndex = 7
        Me.LabelSell.Text = "LabelSell"
        Me.LabelSell.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HSeparator1
        '
        Me.HSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.HSeparator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HSeparator1.LeftPadding = 0
        Me.HSeparator1.Location = New System.Drawing.Point(0, 27)
        Me.HSeparator1.Name = "HSeparator1"
        Me.HSeparator1.RightPadding = 0
        Me.HSeparator1.Size = New System.Drawing.Size(700, 3)
        Me.HSeparator1.TabIndex = 9
        '
        'TradesItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.HSeparator1)
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "TradesItem"
        Me.Size = New System.Drawing.Size(700, 45)
        Me.PanelCaption.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents VSeparator3 As XRB.VSeparator
    Friend WithEvents LabelAmount As System.Windows.Forms.Label
    Friend WithEvents VSeparator2 As XRB.VSeparator
    Friend WithEvents LabelBuy As System.Windows.Forms.Label
    Friend WithEvents VSeparator1 As XRB.VSeparator
    Friend WithEvents LabelSell As System.Windows.Forms.Label
    Friend WithEvents HSeparator1 As XRB.HSeparator

End Class
