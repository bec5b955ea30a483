<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WarePage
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

    'Требуется конструктором форм Windows.Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows.Forms
    'Для ее изменения используйте конструктор форм.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.SuspendLayout()
		'
		'WarePage
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoScroll = True
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.Name = "WarePage"
		Me.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
		Me.Size = New System.Drawing.Size(535, 387)
		Me.ResumeLayout(False)

	End Sub

End Class
