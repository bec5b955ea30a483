<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecondaryResourcesGroup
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
        Me.PictureState = New System.Windows.Forms.PictureBox()
        Me.LabelState = New System.Windows.Forms.Label()
        Me.Panel_Content = New System.Windows.Forms.Panel()
        Me.HSeparator2 = New XRB.HSeparator()
        Me.PanelCaption.SuspendLayout()
        CType(Me.PictureState, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Content.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.PictureState)
        Me.PanelCaption.Controls.Add(Me.LabelState)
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
        Me.LabelCaption.Size = New System.Drawing.Size(421, 26)
        Me.LabelCaption.TabIndex = 13
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        'LabelState
        '
        Me.LabelState.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelState.ForeColor = System.Drawing.Color.Gray
        Me.LabelState.Location = New System.Drawing.Point(441, 0)
        Me.LabelState.Name = "LabelState"
        Me.LabelState.Size = New System.Drawing.Size(109, 26)
        Me.LabelState.TabIndex = 15
        Me.LabelState.Text = "LabelState"
        Me.LabelState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel_Content
        '
        Me.Panel_Content.Controls.Add(Me.HSeparator2)
        Me.Panel_Content.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Content.Location = New System.Drawing.Point(0, 36)
        Me.Panel_Content.Name = "Panel_Content"
        Me.Panel_Content.Size = New System.Drawing.Size(550, 55)
        Me.Panel_Content.TabIndex = 4
        '
        'HSeparator2
        '
        Me.HSeparator2.BackColor = System.Drawing.SystemColors.Window
        Me.HSeparator2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HSeparator2.LeftPadding = CType(0, Object)
        Me.HSeparator2.Location = New System.Drawing.Point(0, 52)
        Me.HSeparator2.Name = "HSeparator2"
        Me.HSeparator2.RightPadding = CType(0, Object)
        Me.HSeparator2.Size = New System.Drawing.Size(550, 3)
        Me.HSeparator2.TabIndex = 0
        '
        'SecondaryResourcesGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.Panel_Content)
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "SecondaryResourcesGroup"
        Me.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Size = New System.Drawing.Size(550, 154)
        Me.PanelCaption.ResumeLayout(False)
        CType(Me.PictureState, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Content.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents PictureState As System.Windows.Forms.PictureBox
    Friend WithEvents Panel_Content As System.Windows.Forms.Panel
    Friend WithEvents LabelState As System.Windows.Forms.Label
    Friend WithEvents HSeparator2 As XRB.HSeparator

End Class
