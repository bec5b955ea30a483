<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Reputation
    Inherits System.Windows.Forms.Form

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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Combo_Factions = New System.Windows.Forms.ComboBox()
        Me.Label_Faction = New System.Windows.Forms.Label()
        Me.Panel_Reputation = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Combo_Factions)
        Me.Panel1.Controls.Add(Me.Label_Faction)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(10, 10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 10)
        Me.Panel1.Size = New System.Drawing.Size(421, 30)
        Me.Panel1.TabIndex = 0
        '
        'Combo_Factions
        '
        Me.Combo_Factions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Combo_Factions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Factions.FormattingEnabled = True
        Me.Combo_Factions.Location = New System.Drawing.Point(72, 0)
        Me.Combo_Factions.Name = "Combo_Factions"
        Me.Combo_Factions.Size = New System.Drawing.Size(349, 21)
        Me.Combo_Factions.TabIndex = 0
        '
        'Label_Faction
        '
        Me.Label_Faction.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label_Faction.Location = New System.Drawing.Point(0, 0)
        Me.Label_Faction.Name = "Label_Faction"
        Me.Label_Faction.Size = New System.Drawing.Size(72, 20)
        Me.Label_Faction.TabIndex = 1
        Me.Label_Faction.Text = "{1001,43}:"
        Me.Label_Faction.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel_Reputation
        '
        Me.Panel_Reputation.AutoScroll = True
        Me.Panel_Reputation.BackColor = System.Drawing.Color.White
        Me.Panel_Reputation.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Reputation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Reputation.Location = New System.Drawing.Point(10, 40)
        Me.Panel_Reputation.Name = "Panel_Reputation"
        Me.Panel_Reputation.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel_Reputation.Size = New System.Drawing.Size(421, 511)
        Me.Panel_Reputation.TabIndex = 1
        '
        'Form_Reputation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(441, 561)
        Me.Controls.Add(Me.Panel_Reputation)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Reputation"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form_Reputation"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Combo_Factions As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Faction As System.Windows.Forms.Label
    Friend WithEvents Panel_Reputation As System.Windows.Forms.Panel
End Class
