<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResourceGroup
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
        Me.VSeparator3 = New XRB.VSeparator()
        Me.LabelAmount = New System.Windows.Forms.Label()
        Me.VSeparator2 = New XRB.VSeparator()
        Me.LabelVolume = New System.Windows.Forms.Label()
        Me.VSeparator1 = New XRB.VSeparator()
        Me.PictureState = New System.Windows.Forms.PictureBox()
        Me.ComboPrice = New System.Windows.Forms.ComboBox()
        Me.HSeparator1 = New XRB.HSeparator()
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
        Me.PanelCaption.Controls.Add(Me.LabelVolume)
        Me.PanelCaption.Controls.Add(Me.VSeparator1)
        Me.PanelCaption.Controls.Add(Me.PictureState)
        Me.PanelCaption.Controls.Add(Me.ComboPrice)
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
        Me.LabelCaption.Size = New System.Drawing.Size(249, 26)
        Me.LabelCaption.TabIndex = 13
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VSeparator3
        '
        Me.VSeparator3.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator3.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator3.Location = New System.Drawing.Point(269, 0)
        Me.VSeparator3.Name = "VSeparator3"
        Me.VSeparator3.Size = New System.Drawing.Size(3, 26)
        Me.VSeparator3.TabIndex = 12
        '
        'LabelAmount
        '
        Me.LabelAmount.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelAmount.ForeColor = System.Drawing.Color.Gray
        Me.LabelAmount.Location = New System.Drawing.Point(272, 0)
        Me.LabelAmount.Name = "LabelAmount"
        Me.LabelAmount.Size = New System.Drawing.Size(80, 26)
        Me.LabelAmount.TabIndex = 11
        Me.LabelAmount.Text = "LabelAmount"
        Me.LabelAmount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VSeparator2
        '
        Me.VSeparator2.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator2.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator2.Location = New System.Drawing.Point(352, 0)
        Me.VSeparator2.Name = "VSeparator2"
        Me.VSeparator2.Size = New System.Drawing.Size(3, 26)
        Me.VSeparator2.TabIndex = 10
        '
        'LabelVolume
        '
        Me.LabelVolume.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelVolume.ForeColor = System.Drawing.Color.Gray
        Me.LabelVolume.Location = New System.Drawing.Point(355, 0)
        Me.LabelVolume.Name = "LabelVolume"
        Me.LabelVolume.Size = New System.Drawing.Size(80, 26)
        Me.LabelVolume.TabIndex = 9
        Me.LabelVolume.Text = "LabelVolume"
        Me.LabelVolume.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VSeparator1
        '
        Me.VSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator1.Location = New System.Drawing.Point(435, 0)
        Me.VSeparator1.Name = "VSeparator1"
        Me.VSeparator1.Size = New System.Drawing.Size(3, 26)
        Me.VSeparator1.TabIndex = 8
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
        'ComboPrice
        '
        Me.ComboPrice.Dock = System.Windows.Forms.DockStyle.Right
        Me.ComboPrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPrice.FormattingEnabled = True
        Me.ComboPrice.Location = New System.Drawing.Point(438, 0)
        Me.ComboPrice.Name = "ComboPrice"
        Me.ComboPrice.Size = New System.Drawing.Size(112, 21)
        Me.ComboPrice.TabIndex = 15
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
        'ResourceGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.HSeparator1)
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "ResourceGroup"
        Me.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Size = New System.Drawing.Size(550, 79)
        Me.PanelCaption.ResumeLayout(False)
        CType(Me.PictureState, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents HSeparator1 As HSeparator
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents VSeparator3 As VSeparator
    Friend WithEvents LabelAmount As System.Windows.Forms.Label
    Friend WithEvents VSeparator2 As VSeparator
    Friend WithEvents LabelVolume As System.Windows.Forms.Label
    Friend WithEvents VSeparator1 As VSeparator
    Friend WithEvents PictureState As System.Windows.Forms.PictureBox
    Friend WithEvents ComboPrice As System.Windows.Forms.ComboBox

End Class
