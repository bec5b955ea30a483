<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Settings
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label_Soft = New System.Windows.Forms.Label
        Me.Combo_Soft = New System.Windows.Forms.ComboBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label_Game = New System.Windows.Forms.Label
        Me.Combo_Game = New System.Windows.Forms.ComboBox
        Me.Panel_Buttons = New System.Windows.Forms.Panel
        Me.Button_Cancel = New System.Windows.Forms.Button
        Me.Button_Apply = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel_Buttons.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label_Soft)
        Me.Panel1.Controls.Add(Me.Combo_Soft)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(10, 10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(484, 33)
        Me.Panel1.TabIndex = 0
        '
        'Label_Soft
        '
        Me.Label_Soft.AutoSize = True
        Me.Label_Soft.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label_Soft.Location = New System.Drawing.Point(110, 0)
        Me.Label_Soft.Name = "Label_Soft"
        Me.Label_Soft.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Label_Soft.Size = New System.Drawing.Size(37, 18)
        Me.Label_Soft.TabIndex = 1
        Me.Label_Soft.Text = "[3,51]:"
        '
        'Combo_Soft
        '
        Me.Combo_Soft.Dock = System.Windows.Forms.DockStyle.Right
        Me.Combo_Soft.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Soft.FormattingEnabled = True
        Me.Combo_Soft.Location = New System.Drawing.Point(147, 0)
        Me.Combo_Soft.Name = "Combo_Soft"
        Me.Combo_Soft.Size = New System.Drawing.Size(337, 21)
        Me.Combo_Soft.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label_Game)
        Me.Panel2.Controls.Add(Me.Combo_Game)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(10, 43)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(484, 33)
        Me.Panel2.TabIndex = 1
        '
        'Label_Game
        '
        Me.Label_Game.AutoSize = True
        Me.Label_Game.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label_Game.Location = New System.Drawing.Point(110, 0)
        Me.Label_Game.Name = "Label_Game"
        Me.Label_Game.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Label_Game.Size = New System.Drawing.Size(37, 18)
        Me.Label_Game.TabIndex = 1
        Me.Label_Game.Text = "[3,52]:"
        '
        'Combo_Game
        '
        Me.Combo_Game.Dock = System.Windows.Forms.DockStyle.Right
        Me.Combo_Game.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Game.FormattingEnabled = True
        Me.Combo_Game.Location = New System.Drawing.Point(147, 0)
        Me.Combo_Game.Name = "Combo_Game"
        Me.Combo_Game.Size = New System.Drawing.Size(337, 21)
        Me.Combo_Game.TabIndex = 0
        '
        'Panel_Buttons
        '
        Me.Panel_Buttons.Controls.Add(Me.Button_Cancel)
        Me.Panel_Buttons.Controls.Add(Me.Button_Apply)
        Me.Panel_Buttons.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Buttons.Location = New System.Drawing.Point(10, 76)
        Me.Panel_Buttons.Name = "Panel_Buttons"
        Me.Panel_Buttons.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Panel_Buttons.Size = New System.Drawing.Size(484, 36)
        Me.Panel_Buttons.TabIndex = 7
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Cancel.Location = New System.Drawing.Point(244, 10)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(120, 26)
        Me.Button_Cancel.TabIndex = 1
        Me.Button_Cancel.Text = "[3,41]"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'Button_Apply
        '
        Me.Button_Apply.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Apply.Location = New System.Drawing.Point(364, 10)
        Me.Button_Apply.Name = "Button_Apply"
        Me.Button_Apply.Size = New System.Drawing.Size(120, 26)
        Me.Button_Apply.TabIndex = 0
        Me.Button_Apply.Text = "[3,40]"
        Me.Button_Apply.UseVisualStyleBackColor = True
        '
        'Form_Settings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(504, 122)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel_Buttons)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Settings"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "[3,50]"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel_Buttons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label_Soft As System.Windows.Forms.Label
    Friend WithEvents Combo_Soft As System.Windows.Forms.ComboBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Combo_Game As System.Windows.Forms.ComboBox
    Friend WithEvents Panel_Buttons As System.Windows.Forms.Panel
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button_Apply As System.Windows.Forms.Button
    Friend WithEvents Label_Game As System.Windows.Forms.Label
End Class
