<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemName
    Inherits System.Windows.Forms.UserControl

    'Для переопределения dispose для очистки списка компонентов.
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
        Me.TextName = New System.Windows.Forms.TextBox()
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TextName
        '
        Me.TextName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextName.Location = New System.Drawing.Point(72, 10)
        Me.TextName.Name = "TextName"
        Me.TextName.Size = New System.Drawing.Size(502, 20)
        Me.TextName.TabIndex = 0
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoSize = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelCaption.Location = New System.Drawing.Point(0, 10)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.LabelCaption.Size = New System.Drawing.Size(72, 16)
        Me.LabelCaption.TabIndex = 1
        Me.LabelCaption.Text = "LabelCaption:"
        '
        'ItemName
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.TextName)
        Me.Controls.Add(Me.LabelCaption)
        Me.Name = "ItemName"
        Me.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Size = New System.Drawing.Size(574, 33)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextName As System.Windows.Forms.TextBox
    Friend WithEvents LabelCaption As System.Windows.Forms.Label

End Class
