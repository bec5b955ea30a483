<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Reputation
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
        Me.Panel_Faction = New System.Windows.Forms.Panel()
        Me.Label_Faction = New System.Windows.Forms.Label()
        Me.Label_Relation = New System.Windows.Forms.Label()
        Me.Panel_Reputation = New System.Windows.Forms.Panel()
        Me.Track_Reputation = New System.Windows.Forms.TrackBar()
        Me.Panel_Faction.SuspendLayout()
        CType(Me.Track_Reputation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel_Faction
        '
        Me.Panel_Faction.Controls.Add(Me.Label_Faction)
        Me.Panel_Faction.Controls.Add(Me.Label_Relation)
        Me.Panel_Faction.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Faction.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Faction.Name = "Panel_Faction"
        Me.Panel_Faction.Size = New System.Drawing.Size(445, 24)
        Me.Panel_Faction.TabIndex = 0
        '
        'Label_Faction
        '
        Me.Label_Faction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label_Faction.Location = New System.Drawing.Point(0, 0)
        Me.Label_Faction.Name = "Label_Faction"
        Me.Label_Faction.Size = New System.Drawing.Size(406, 24)
        Me.Label_Faction.TabIndex = 1
        Me.Label_Faction.Text = "Label_Faction"
        Me.Label_Faction.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_Relation
        '
        Me.Label_Relation.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label_Relation.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label_Relation.Location = New System.Drawing.Point(406, 0)
        Me.Label_Relation.Name = "Label_Relation"
        Me.Label_Relation.Size = New System.Drawing.Size(39, 24)
        Me.Label_Relation.TabIndex = 0
        Me.Label_Relation.Text = "-30"
        Me.Label_Relation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel_Reputation
        '
        Me.Panel_Reputation.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Reputation.Location = New System.Drawing.Point(0, 24)
        Me.Panel_Reputation.Name = "Panel_Reputation"
        Me.Panel_Reputation.Size = New System.Drawing.Size(445, 12)
        Me.Panel_Reputation.TabIndex = 1
        '
        'Track_Reputation
        '
        Me.Track_Reputation.Dock = System.Windows.Forms.DockStyle.Top
        Me.Track_Reputation.Enabled = False
        Me.Track_Reputation.LargeChange = 1
        Me.Track_Reputation.Location = New System.Drawing.Point(0, 36)
        Me.Track_Reputation.Maximum = 30
        Me.Track_Reputation.Minimum = -30
        Me.Track_Reputation.Name = "Track_Reputation"
        Me.Track_Reputation.Size = New System.Drawing.Size(445, 45)
        Me.Track_Reputation.TabIndex = 2
        Me.Track_Reputation.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.Track_Reputation.Visible = False
        '
        'Reputation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.Track_Reputation)
        Me.Controls.Add(Me.Panel_Reputation)
        Me.Controls.Add(Me.Panel_Faction)
        Me.Name = "Reputation"
        Me.Size = New System.Drawing.Size(445, 101)
        Me.Panel_Faction.ResumeLayout(False)
        CType(Me.Track_Reputation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel_Faction As System.Windows.Forms.Panel
    Friend WithEvents Label_Faction As System.Windows.Forms.Label
    Friend WithEvents Label_Relation As System.Windows.Forms.Label
    Friend WithEvents Panel_Reputation As System.Windows.Forms.Panel
    Friend WithEvents Track_Reputation As System.Windows.Forms.TrackBar
End Class
