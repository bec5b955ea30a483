<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Specialists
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
        Me.Text_Out = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Text_Out
        '
        Me.Text_Out.BackColor = System.Drawing.SystemColors.Window
        Me.Text_Out.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Text_Out.Location = New System.Drawing.Point(10, 10)
        Me.Text_Out.Multiline = True
        Me.Text_Out.Name = "Text_Out"
        Me.Text_Out.ReadOnly = True
        Me.Text_Out.Size = New System.Drawing.Size(484, 340)
        Me.Text_Out.TabIndex = 0
        '
        'Form_Specialists
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(504, 360)
        Me.Controls.Add(Me.Text_Out)
        Me.Name = "Form_Specialists"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form_Specialists"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Text_Out As System.Windows.Forms.TextBox
End Class
