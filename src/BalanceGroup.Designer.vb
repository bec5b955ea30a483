<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> 
Partial Class BalanceGroup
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
        Me.VSeparator3 = New XRB.VSeparator()
        Me.LabelDebit = New System.Windows.Forms.Label()
        Me.VSeparator2 = New XRB.VSeparator()
        Me.LabelCredit = New System.Windows.Forms.Label()
        Me.VSeparator1 = New XRB.VSeparator()
        Me.LabelBalance = New System.Windows.Forms.Label()
        Me.PictureState = New System.Windows.Forms.PictureBox()
        Me.HSeparator1 = New XRB.HSeparator()
        Me.Panel_Content = New System.Windows.Forms.Panel()
        Me.PanelCaption.SuspendLayout()
        CType(Me.PictureSort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureState, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.PictureSort)
        Me.PanelCaption.Controls.Add(Me.VSeparator3)
        Me.PanelCaption.Controls.Add(Me.LabelDebit)
        Me.PanelCaption.Controls.Add(Me.VSeparator2)
        Me.PanelCaption.Controls.Add(Me.LabelCredit)
        Me.PanelCaption.Controls.Add(Me.VSeparator1)
        Me.PanelCaption.Controls.Add(Me.LabelBalance)
        Me.PanelCaption.Controls.Add(Me.PictureState)
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 10)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(600, 26)
        Me.PanelCaption.TabIndex = 0
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoEllipsis = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCaption.Location = New System.Drawing.Point(20, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(279, 26)
        Me.LabelCaption.TabIndex = 13
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureSort
        '
        Me.PictureSort.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureSort.Location = New System.Drawing.Point(299, 0)
        Me.PictureSort.Name = "PictureSort"
        Me.PictureSort.Size = New System.Drawing.Size(20, 26)
        Me.PictureSort.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureSort.TabIndex = 15
        Me.PictureSort.TabStop = False
        '
        'VSeparator3
        '
        Me.VSeparator3.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator3.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator3.Location = New System.Drawing.Point(319, 0)
        Me.VSeparator3.Name = "VSeparator3"
        Me.VSeparator3.Size = New System.Drawing.Size(3, 26)
        Me.VSeparator3.TabIndex = 12
        '
        'LabelDebit
        '
        Me.LabelDebit.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelDebit.ForeColor = System.Drawing.SystemColors.GrayText
        Me.LabelDebit.Location = New System.Drawing.Point(322, 0)
        Me.LabelDebit.Name = "LabelDebit"
        Me.LabelDebit.Size = New System.Drawing.Size(80, 26)
        Me.LabelDebit.TabIndex = 11
        Me.LabelDebit.Text = "LabelDebit"
        Me.LabelDebit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VSeparator2
        '
        Me.VSeparator2.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator2.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator2.Location = New System.Drawing.Point(402, 0)
        Me.VSeparator2.Name = "VSeparator2"
        Me.VSeparator2.Size = New System.Drawing.Size(3, 26)
        Me.VSeparator2.TabIndex = 10
        '
        'LabelCredit
        '
        Me.LabelCredit.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelCredit.ForeColor = System.Drawing.SystemColors.GrayText
        Me.LabelCredit.Location = New System.Drawing.Point(405, 0)
        Me.LabelCredit.Name = "LabelCredit"
        Me.LabelCredit.Size = New System.Drawing.Size(80, 26)
        Me.LabelCredit.TabIndex = 9
        Me.LabelCredit.Text = "LabelCredit"
        Me.LabelCredit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VSeparator1
        '
        Me.VSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator1.Location = New System.Drawing.Point(485, 0)
        Me.VSeparator1.Name = "VSeparator1"
        Me.VSeparator1.Size = New System.Drawing.Size(3, 26)
        Me.VSeparator1.TabIndex = 8
        '
        'LabelBalance
        '
        Me.LabelBalance.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelBalance.ForeColor = System.Drawing.SystemColors.GrayText
        Me.LabelBalance.Location = New System.Drawing.Point(488, 0)
        Me.LabelBalance.Name = "LabelBalance"
        Me.LabelBalance.Size = New System.Drawing.Size(112, 26)
        Me.LabelBalance.TabIndex = 7
        Me.LabelBalance.Text = "LabelBalance"
        Me.LabelBalance.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        'HSeparator1
        '
        Me.HSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.HSeparator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HSeparator1.LeftPadding = CType(0, Object)
        Me.HSeparator1.Location = New System.Drawing.Point(0, 36)
        Me.HSeparator1.Name = "HSeparator1"
        Me.HSeparator1.RightPadding = CType(0, Object)
        Me.HSeparator1.Size = New System.Drawing.Size(600, 3)
        Me.HSeparator1.TabIndex = 1
        '
        'Panel_Content
        '
        Me.Panel_Content.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Content.Location = New System.Drawing.Point(0, 39)
        Me.Panel_Content.Name = "Panel_Content"
        Me.Panel_Content.Size = New System.Drawing.Size(600, 53)
        Me.Panel_Content.TabIndex = 3
        '
        'BalanceGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.Panel_Content)
        Me.Controls.Add(Me.HSeparator1)
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "BalanceGroup"
        Me.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Size = New System.Drawing.Size(600, 207)
        Me.PanelCaption.ResumeLayout(False)
        CType(Me.PictureSort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureState, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents VSeparator3 As XRB.VSeparator
    Friend WithEvents LabelDebit As System.Windows.Forms.Label
    Friend WithEvents VSeparator2 As XRB.VSeparator
    Friend WithEvents LabelCredit As System.Windows.Forms.Label
    Friend WithEvents VSeparator1 As XRB.VSeparator
    Friend WithEvents LabelBalance As System.Windows.Forms.Label
    Friend WithEvents HSeparator1 As XRB.HSeparator
    Friend WithEvents PictureState As System.Windows.Forms.PictureBox
    Friend WithEvents Panel_Content As System.Windows.Forms.Panel
    Friend WithEvents PictureSort As System.Windows.Forms.PictureBox

End Class
