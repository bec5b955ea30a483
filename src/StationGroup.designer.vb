<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationGroup
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelCaption = New System.Windows.Forms.Panel()
        Me.LabelStation = New System.Windows.Forms.Label()
        Me.LabelView = New System.Windows.Forms.Label()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.CheckStatus = New System.Windows.Forms.CheckBox()
        Me.PictureState = New System.Windows.Forms.PictureBox()
        Me.HSeparator1 = New XRB.HSeparator()
        Me.Panel_Content = New System.Windows.Forms.Panel()
        Me.LabelState = New System.Windows.Forms.Label()
        Me.PanelCaption.SuspendLayout()
        CType(Me.PictureState, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.BackColor = System.Drawing.SystemColors.Window
        Me.PanelCaption.Controls.Add(Me.LabelStation)
        Me.PanelCaption.Controls.Add(Me.LabelState)
        Me.PanelCaption.Controls.Add(Me.LabelView)
        Me.PanelCaption.Controls.Add(Me.LabelStatus)
        Me.PanelCaption.Controls.Add(Me.CheckStatus)
        Me.PanelCaption.Controls.Add(Me.PictureState)
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 3)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(487, 28)
        Me.PanelCaption.TabIndex = 0
        '
        'LabelStation
        '
        Me.LabelStation.AutoEllipsis = True
        Me.LabelStation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelStation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelStation.Location = New System.Drawing.Point(61, 0)
        Me.LabelStation.Name = "LabelStation"
        Me.LabelStation.Size = New System.Drawing.Size(303, 28)
        Me.LabelStation.TabIndex = 3
        Me.LabelStation.Text = "LabelStation"
        Me.LabelStation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelView
        '
        Me.LabelView.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelView.Image = My.Resources.Resources.show_fabrics_over
        Me.LabelView.Location = New System.Drawing.Point(364, 0)
        Me.LabelView.Name = "LabelView"
        Me.LabelView.Size = New System.Drawing.Size(21, 28)
        Me.LabelView.TabIndex = 5
        '
        'LabelStatus
        '
        Me.LabelStatus.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelStatus.Location = New System.Drawing.Point(385, 0)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(102, 28)
        Me.LabelStatus.TabIndex = 2
        Me.LabelStatus.Text = "LabelStatus"
        Me.LabelStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckStatus
        '
        Me.CheckStatus.AutoSize = True
        Me.CheckStatus.Dock = System.Windows.Forms.DockStyle.Left
        Me.CheckStatus.Location = New System.Drawing.Point(20, 0)
        Me.CheckStatus.Name = "CheckStatus"
        Me.CheckStatus.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.CheckStatus.Size = New System.Drawing.Size(20, 28)
        Me.CheckStatus.TabIndex = 1
        Me.CheckStatus.UseVisualStyleBackColor = True
        '
        'PictureState
        '
        Me.PictureState.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureState.Location = New System.Drawing.Point(0, 0)
        Me.PictureState.Name = "PictureState"
        Me.PictureState.Size = New System.Drawing.Size(20, 28)
        Me.PictureState.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureState.TabIndex = 4
        Me.PictureState.TabStop = False
        '
        'HSeparator1
        '
        Me.HSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.HSeparator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HSeparator1.LeftPadding = CType(0, Object)
        Me.HSeparator1.Location = New System.Drawing.Point(0, 31)
        Me.HSeparator1.Name = "HSeparator1"
        Me.HSeparator1.RightPadding = CType(0, Object)
        Me.HSeparator1.Size = New System.Drawing.Size(487, 3)
        Me.HSeparator1.TabIndex = 1
        '
        'Panel_Content
        '
        Me.Panel_Content.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Content.Location = New System.Drawing.Point(0, 34)
        Me.Panel_Content.Name = "Panel_Content"
        Me.Panel_Content.Size = New System.Drawing.Size(487, 53)
        Me.Panel_Content.TabIndex = 2
        '
        'LabelState
        '
        Me.LabelState.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelState.Image = My.Resources.Resources.fabric_worked
        Me.LabelState.Location = New System.Drawing.Point(40, 0)
        Me.LabelState.Name = "LabelState"
        Me.LabelState.Size = New System.Drawing.Size(21, 28)
        Me.LabelState.TabIndex = 6
        '
        'StationGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.Panel_Content)
        Me.Controls.Add(Me.HSeparator1)
        Me.Controls.Add(Me.PanelCaption)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Name = "StationGroup"
        Me.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Size = New System.Drawing.Size(487, 123)
        Me.PanelCaption.ResumeLayout(False)
        Me.PanelCaption.PerformLayout()
        CType(Me.PictureState, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents CheckStatus As System.Windows.Forms.CheckBox
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents LabelStation As System.Windows.Forms.Label
    Friend WithEvents PictureState As System.Windows.Forms.PictureBox
    Friend WithEvents HSeparator1 As XRB.HSeparator
    Friend WithEvents Panel_Content As System.Windows.Forms.Panel
    Friend WithEvents LabelView As System.Windows.Forms.Label
    Friend WithEvents LabelState As System.Windows.Forms.Label

End Class
