<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Skills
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
        Me.Skill8 = New XRB.Skill()
        Me.Skill7 = New XRB.Skill()
        Me.Skill6 = New XRB.Skill()
        Me.Skill5 = New XRB.Skill()
        Me.Skill4 = New XRB.Skill()
        Me.Skill3 = New XRB.Skill()
        Me.Skill2 = New XRB.Skill()
        Me.Skill1 = New XRB.Skill()
        Me.SuspendLayout()
        '
        'Skill8
        '
        Me.Skill8.BackColor = System.Drawing.Color.White
        Me.Skill8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Skill8.Location = New System.Drawing.Point(10, 129)
        Me.Skill8.Name = "Skill8"
        Me.Skill8.Size = New System.Drawing.Size(246, 17)
        Me.Skill8.bo = "science"
        Me.Skill8.Specialist = Nothing
        Me.Skill8.TabIndex = 7
        '
        'Skill7
        '
        Me.Skill7.BackColor = System.Drawing.Color.White
        Me.Skill7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Skill7.Location = New System.Drawing.Point(10, 112)
        Me.Skill7.Name = "Skill7"
        Me.Skill7.Size = New System.Drawing.Size(246, 17)
        Me.Skill7.bo = "navigation"
        Me.Skill7.Specialist = Nothing
        Me.Skill7.TabIndex = 6
        '
        'Skill6
        '
        Me.Skill6.BackColor = System.Drawing.Color.White
        Me.Skill6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Skill6.Location = New System.Drawing.Point(10, 95)
        Me.Skill6.Name = "Skill6"
        Me.Skill6.Size = New System.Drawing.Size(246, 17)
        Me.Skill6.bo = "morale"
        Me.Skill6.Specialist = Nothing
        Me.Skill6.TabIndex = 5
        '
        'Skill5
        '
        Me.Skill5.BackColor = System.Drawing.Color.White
        Me.Skill5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Skill5.Location = New System.Drawing.Point(10, 78)
        Me.Skill5.Name = "Skill5"
        Me.Skill5.Size = New System.Drawing.Size(246, 17)
        Me.Skill5.bo = "management"
        Me.Skill5.Specialist = Nothing
        Me.Skill5.TabIndex = 4
        '
        'Skill4
        '
        Me.Skill4.BackColor = System.Drawing.Color.White
        Me.Skill4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Skill4.Location = New System.Drawing.Point(10, 61)
        Me.Skill4.Name = "Skill4"
        Me.Skill4.Size = New System.Drawing.Size(246, 17)
        Me.Skill4.bo = "leadership"
        Me.Skill4.Specialist = Nothing
        Me.Skill4.TabIndex = 3
        '
        'Skill3
        '
        Me.Skill3.BackColor = System.Drawing.Color.White
        Me.Skill3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Skill3.Location = New System.Drawing.Point(10, 44)
        Me.Skill3.Name = "Skill3"
        Me.Skill3.Size = New System.Drawing.Size(246, 17)
        Me.Skill3.bo = "engineering"
        Me.Skill3.Specialist = Nothing
        Me.Skill3.TabIndex = 2
        '
        'Skill2
        '
        Me.Skill2.BackColor = System.Drawing.Color.White
        Me.Skill2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Skill2.Location = New System.Drawing.Point(10, 27)
        Me.Skill2.Name = "Skill2"
        Me.Skill2.Size = New System.Drawing.Size(246, 17)
        Me.Skill2.bo = "combat"
        Me.Skill2.Specialist = Nothing
        Me.Skill2.TabIndex = 1
        '
        'Skill1
        '
        Me.Skill1.BackColor = System.Drawing.Color.White
        Me.Skill1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Skill1.Location = New System.Drawing.Point(10, 10)
        Me.Skill1.Name = "Skill1"
        Me.Skill1.Size = New System.Drawing.Size(246, 17)
        Me.Skill1.bo = "boarding"
        Me.Skill1.Specialist = Nothing
        Me.Skill1.TabIndex = 0
        '
        'Form_Skills
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(266, 154)
        Me.Controls.Add(Me.Skill8)
        Me.Controls.Add(Me.Skill7)
        Me.Controls.Add(Me.Skill6)
        Me.Controls.Add(Me.Skill5)
        Me.Controls.Add(Me.Skill4)
        Me.Controls.Add(Me.Skill3)
        Me.Controls.Add(Me.Skill2)
        Me.Controls.Add(Me.Skill1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Skills"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Form_Skills"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Skill1 As XRB.Skill
    Friend WithEvents Skill2 As XRB.Skill
    Friend WithEvents Skill3 As XRB.Skill
    Friend WithEvents Skill4 As XRB.Skill
    Friend WithEvents Skill5 As XRB.Skill
    Friend WithEvents Skill6 As XRB.Skill
    Friend WithEvents Skill7 As XRB.Skill
    Friend WithEvents Skill8 As XRB.Skill
End Class
