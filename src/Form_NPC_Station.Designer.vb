<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_NPC_Station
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
        Me.Group_Parameters = New System.Windows.Forms.GroupBox()
        Me.Label_Production = New System.Windows.Forms.Label()
        Me.Panel_Production = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'Group_Parameters
        '
        Me.Group_Parameters.Dock = System.Windows.Forms.DockStyle.Top
        Me.Group_Parameters.Location = New System.Drawing.Point(10, 10)
        Me.Group_Parameters.Name = "Group_Parameters"
        Me.Group_Parameters.Padding = New System.Windows.Forms.Padding(10, 5, 10, 10)
        Me.Group_Parameters.Size = New System.Drawing.Size(504, 122)
        Me.Group_Parameters.TabIndex = 0
        Me.Group_Parameters.TabStop = False
        Me.Group_Parameters.Text = "Параметры"
        '
        'Label_Production
        '
        Me.Label_Production.AutoSize = True
        Me.Label_Production.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_Production.Location = New System.Drawing.Point(10, 132)
        Me.Label_Production.Name = "Label_Production"
        Me.Label_Production.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Label_Production.Size = New System.Drawing.Size(83, 23)
        Me.Label_Production.TabIndex = 1
        Me.Label_Production.Text = "Производство:"
        '
        'Panel_Production
        '
        Me.Panel_Production.AutoScroll = True
        Me.Panel_Production.BackColor = System.Drawing.Color.White
        Me.Panel_Production.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Production.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Production.Location = New System.Drawing.Point(10, 155)
        Me.Panel_Production.Name = "Panel_Production"
        Me.Panel_Production.Size = New System.Drawing.Size(504, 297)
        Me.Panel_Production.TabIndex = 2
        '
        'Form_NPC_Station
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(524, 462)
        Me.Controls.Add(Me.Panel_Production)
        Me.Controls.Add(Me.Label_Production)
        Me.Controls.Add(Me.Group_Parameters)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(540, 500)
        Me.Name = "Form_NPC_Station"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form_NPC_Station"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Group_Parameters As System.Windows.Forms.GroupBox
    Friend WithEvents Label_Production As System.Windows.Forms.Label
    Friend WithEvents Panel_Production As System.Windows.Forms.Panel
End Class
