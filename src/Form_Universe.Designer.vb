<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Universe
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Group_Universe = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Text_Name = New System.Windows.Forms.TextBox()
        Me.Label_Name = New System.Windows.Forms.Label()
        Me.Button_Restore = New System.Windows.Forms.Button()
        Me.Panel_Separator = New System.Windows.Forms.Panel()
        Me.Group_NPC = New System.Windows.Forms.GroupBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Radio_Specialist_Off = New System.Windows.Forms.RadioButton()
        Me.Radio_Specialist_On = New System.Windows.Forms.RadioButton()
        Me.Check_Specialist = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Radio_Secondary_Off = New System.Windows.Forms.RadioButton()
        Me.Radio_Secondary_On = New System.Windows.Forms.RadioButton()
        Me.Check_Secondary = New System.Windows.Forms.CheckBox()
        Me.Check_Fabrics = New System.Windows.Forms.CheckBox()
        Me.Panel_Buttons = New System.Windows.Forms.Panel()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Button_Accept = New System.Windows.Forms.Button()
        Me.Group_Universe.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Group_NPC.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel_Buttons.SuspendLayout()
        Me.SuspendLayout()
        '
        'Group_Universe
        '
        Me.Group_Universe.Controls.Add(Me.Panel1)
        Me.Group_Universe.Dock = System.Windows.Forms.DockStyle.Top
        Me.Group_Universe.Location = New System.Drawing.Point(10, 10)
        Me.Group_Universe.Name = "Group_Universe"
        Me.Group_Universe.Padding = New System.Windows.Forms.Padding(10, 5, 10, 10)
        Me.Group_Universe.Size = New System.Drawing.Size(524, 53)
        Me.Group_Universe.TabIndex = 0
        Me.Group_Universe.TabStop = False
        Me.Group_Universe.Text = "[2,11]:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Text_Name)
        Me.Panel1.Controls.Add(Me.Label_Name)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(10, 18)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Panel1.Size = New System.Drawing.Size(504, 25)
        Me.Panel1.TabIndex = 1
        '
        'Text_Name
        '
        Me.Text_Name.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Text_Name.Location = New System.Drawing.Point(37, 1)
        Me.Text_Name.Name = "Text_Name"
        Me.Text_Name.Size = New System.Drawing.Size(467, 20)
        Me.Text_Name.TabIndex = 4
        '
        'Label_Name
        '
        Me.Label_Name.AutoSize = True
        Me.Label_Name.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label_Name.Location = New System.Drawing.Point(0, 1)
        Me.Label_Name.Name = "Label_Name"
        Me.Label_Name.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Label_Name.Size = New System.Drawing.Size(37, 16)
        Me.Label_Name.TabIndex = 0
        Me.Label_Name.Text = "[7,69]:"
        '
        'Button_Restore
        '
        Me.Button_Restore.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Restore.Location = New System.Drawing.Point(170, 10)
        Me.Button_Restore.Name = "Button_Restore"
        Me.Button_Restore.Size = New System.Drawing.Size(114, 26)
        Me.Button_Restore.TabIndex = 1
        Me.Button_Restore.Text = "[3,49]"
        Me.Button_Restore.UseVisualStyleBackColor = True
        '
        'Panel_Separator
        '
        Me.Panel_Separator.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Separator.Location = New System.Drawing.Point(10, 63)
        Me.Panel_Separator.Name = "Panel_Separator"
        Me.Panel_Separator.Size = New System.Drawing.Size(524, 10)
        Me.Panel_Separator.TabIndex = 4
        '
        'Group_NPC
        '
        Me.Group_NPC.Controls.Add(Me.Panel3)
        Me.Group_NPC.Controls.Add(Me.Panel2)
        Me.Group_NPC.Controls.Add(Me.Check_Fabrics)
        Me.Group_NPC.Dock = System.Windows.Forms.DockStyle.Top
        Me.Group_NPC.Location = New System.Drawing.Point(10, 73)
        Me.Group_NPC.Name = "Group_NPC"
        Me.Group_NPC.Padding = New System.Windows.Forms.Padding(10, 5, 10, 10)
        Me.Group_NPC.Size = New System.Drawing.Size(524, 108)
        Me.Group_NPC.TabIndex = 5
        Me.Group_NPC.TabStop = False
        Me.Group_NPC.Text = "[7,70]:"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Radio_Specialist_Off)
        Me.Panel3.Controls.Add(Me.Radio_Specialist_On)
        Me.Panel3.Controls.Add(Me.Check_Specialist)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(10, 71)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(504, 26)
        Me.Panel3.TabIndex = 4
        '
        'Radio_Specialist_Off
        '
        Me.Radio_Specialist_Off.AutoSize = True
        Me.Radio_Specialist_Off.Dock = System.Windows.Forms.DockStyle.Left
        Me.Radio_Specialist_Off.Location = New System.Drawing.Point(222, 0)
        Me.Radio_Specialist_Off.Name = "Radio_Specialist_Off"
        Me.Radio_Specialist_Off.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Radio_Specialist_Off.Size = New System.Drawing.Size(72, 26)
        Me.Radio_Specialist_Off.TabIndex = 2
        Me.Radio_Specialist_Off.TabStop = True
        Me.Radio_Specialist_Off.Text = "[7,74]"
        Me.Radio_Specialist_Off.UseVisualStyleBackColor = True
        '
        'Radio_Specialist_On
        '
        Me.Radio_Specialist_On.AutoSize = True
        Me.Radio_Specialist_On.Dock = System.Windows.Forms.DockStyle.Left
        Me.Radio_Specialist_On.Location = New System.Drawing.Point(150, 0)
        Me.Radio_Specialist_On.Name = "Radio_Specialist_On"
        Me.Radio_Specialist_On.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Radio_Specialist_On.Size = New System.Drawing.Size(72, 26)
        Me.Radio_Specialist_On.TabIndex = 0
        Me.Radio_Specialist_On.TabStop = True
        Me.Radio_Specialist_On.Text = "[7,73]"
        Me.Radio_Specialist_On.UseVisualStyleBackColor = True
        '
        'Check_Specialist
        '
        Me.Check_Specialist.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_Specialist.Location = New System.Drawing.Point(0, 0)
        Me.Check_Specialist.Name = "Check_Specialist"
        Me.Check_Specialist.Size = New System.Drawing.Size(150, 26)
        Me.Check_Specialist.TabIndex = 4
        Me.Check_Specialist.Text = "[7,72]:"
        Me.Check_Specialist.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Radio_Secondary_Off)
        Me.Panel2.Controls.Add(Me.Radio_Secondary_On)
        Me.Panel2.Controls.Add(Me.Check_Secondary)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(10, 45)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(504, 26)
        Me.Panel2.TabIndex = 3
        '
        'Radio_Secondary_Off
        '
        Me.Radio_Secondary_Off.AutoSize = True
        Me.Radio_Secondary_Off.Dock = System.Windows.Forms.DockStyle.Left
        Me.Radio_Secondary_Off.Location = New System.Drawing.Point(222, 0)
        Me.Radio_Secondary_Off.Name = "Radio_Secondary_Off"
        Me.Radio_Secondary_Off.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Radio_Secondary_Off.Size = New System.Drawing.Size(72, 26)
        Me.Radio_Secondary_Off.TabIndex = 2
        Me.Radio_Secondary_Off.TabStop = True
        Me.Radio_Secondary_Off.Text = "[7,74]"
        Me.Radio_Secondary_Off.UseVisualStyleBackColor = True
        '
        'Radio_Secondary_On
        '
        Me.Radio_Secondary_On.AutoSize = True
        Me.Radio_Secondary_On.Dock = System.Windows.Forms.DockStyle.Left
        Me.Radio_Secondary_On.Location = New System.Drawing.Point(150, 0)
        Me.Radio_Secondary_On.Name = "Radio_Secondary_On"
        Me.Radio_Secondary_On.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.Radio_Secondary_On.Size = New System.Drawing.Size(72, 26)
        Me.Radio_Secondary_On.TabIndex = 0
        Me.Radio_Secondary_On.TabStop = True
        Me.Radio_Secondary_On.Text = "[7,73]"
        Me.Radio_Secondary_On.UseVisualStyleBackColor = True
        '
        'Check_Secondary
        '
        Me.Check_Secondary.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_Secondary.Location = New System.Drawing.Point(0, 0)
        Me.Check_Secondary.Name = "Check_Secondary"
        Me.Check_Secondary.Size = New System.Drawing.Size(150, 26)
        Me.Check_Secondary.TabIndex = 3
        Me.Check_Secondary.Text = "[7,24]:"
        Me.Check_Secondary.UseVisualStyleBackColor = True
        '
        'Check_Fabrics
        '
        Me.Check_Fabrics.AutoSize = True
        Me.Check_Fabrics.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_Fabrics.Location = New System.Drawing.Point(10, 18)
        Me.Check_Fabrics.Name = "Check_Fabrics"
        Me.Check_Fabrics.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Check_Fabrics.Size = New System.Drawing.Size(504, 27)
        Me.Check_Fabrics.TabIndex = 5
        Me.Check_Fabrics.Text = "[7,71]"
        Me.Check_Fabrics.UseVisualStyleBackColor = True
        '
        'Panel_Buttons
        '
        Me.Panel_Buttons.Controls.Add(Me.Button_Restore)
        Me.Panel_Buttons.Controls.Add(Me.Button_Cancel)
        Me.Panel_Buttons.Controls.Add(Me.Button_Accept)
        Me.Panel_Buttons.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Buttons.Location = New System.Drawing.Point(10, 181)
        Me.Panel_Buttons.Name = "Panel_Buttons"
        Me.Panel_Buttons.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Panel_Buttons.Size = New System.Drawing.Size(524, 36)
        Me.Panel_Buttons.TabIndex = 6
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Cancel.Location = New System.Drawing.Point(284, 10)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(120, 26)
        Me.Button_Cancel.TabIndex = 1
        Me.Button_Cancel.Text = "[3,41]"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'Button_Accept
        '
        Me.Button_Accept.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Accept.Location = New System.Drawing.Point(404, 10)
        Me.Button_Accept.Name = "Button_Accept"
        Me.Button_Accept.Size = New System.Drawing.Size(120, 26)
        Me.Button_Accept.TabIndex = 0
        Me.Button_Accept.Text = "[3,40]"
        Me.Button_Accept.UseVisualStyleBackColor = True
        '
        'Form_Universe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(544, 248)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel_Buttons)
        Me.Controls.Add(Me.Group_NPC)
        Me.Controls.Add(Me.Panel_Separator)
        Me.Controls.Add(Me.Group_Universe)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form_Universe"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form_Universe"
        Me.Group_Universe.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Group_NPC.ResumeLayout(False)
        Me.Group_NPC.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel_Buttons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Group_Universe As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Text_Name As System.Windows.Forms.TextBox
    Friend WithEvents Button_Restore As System.Windows.Forms.Button
    Friend WithEvents Label_Name As System.Windows.Forms.Label
    Friend WithEvents Panel_Separator As System.Windows.Forms.Panel
    Friend WithEvents Group_NPC As System.Windows.Forms.GroupBox
    Friend WithEvents Radio_Secondary_On As System.Windows.Forms.RadioButton
    Friend WithEvents Radio_Specialist_Off As System.Windows.Forms.RadioButton
    Friend WithEvents Radio_Secondary_Off As System.Windows.Forms.RadioButton
    Friend WithEvents Radio_Specialist_On As System.Windows.Forms.RadioButton
    Friend WithEvents Panel_Buttons As System.Windows.Forms.Panel
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button_Accept As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Check_Secondary As System.Windows.Forms.CheckBox
    Friend WithEvents Check_Specialist As System.Windows.Forms.CheckBox
    Friend WithEvents Check_Fabrics As System.Windows.Forms.CheckBox
End Class
