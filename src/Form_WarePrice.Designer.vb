<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_WarePrice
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
        Me.Label_Price = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button_Reset = New System.Windows.Forms.Button()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Button_Apply = New System.Windows.Forms.Button()
        Me.TrackBar_Price = New System.Windows.Forms.TrackBar()
        Me.Panel2.SuspendLayout()
        CType(Me.TrackBar_Price, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label_Price
        '
        Me.Label_Price.AutoSize = True
        Me.Label_Price.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_Price.Location = New System.Drawing.Point(10, 10)
        Me.Label_Price.Name = "Label_Price"
        Me.Label_Price.Padding = New System.Windows.Forms.Padding(0, 0, 0, 10)
        Me.Label_Price.Size = New System.Drawing.Size(63, 23)
        Me.Label_Price.TabIndex = 0
        Me.Label_Price.Text = "Label_Price"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Button_Reset)
        Me.Panel2.Controls.Add(Me.Button_Cancel)
        Me.Panel2.Controls.Add(Me.Button_Apply)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(10, 82)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(556, 26)
        Me.Panel2.TabIndex = 1
        '
        'Button_Reset
        '
        Me.Button_Reset.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Reset.Location = New System.Drawing.Point(220, 0)
        Me.Button_Reset.Name = "Button_Reset"
        Me.Button_Reset.Size = New System.Drawing.Size(112, 26)
        Me.Button_Reset.TabIndex = 2
        Me.Button_Reset.Text = "[3,42]"
        Me.Button_Reset.UseVisualStyleBackColor = True
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Cancel.Location = New System.Drawing.Point(332, 0)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(112, 26)
        Me.Button_Cancel.TabIndex = 1
        Me.Button_Cancel.Text = "[3,41]"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'Button_Apply
        '
        Me.Button_Apply.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Apply.Location = New System.Drawing.Point(444, 0)
        Me.Button_Apply.Name = "Button_Apply"
        Me.Button_Apply.Size = New System.Drawing.Size(112, 26)
        Me.Button_Apply.TabIndex = 0
        Me.Button_Apply.Text = "[3,40]"
        Me.Button_Apply.UseVisualStyleBackColor = True
        '
        'TrackBar_Price
        '
        Me.TrackBar_Price.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrackBar_Price.Location = New System.Drawing.Point(10, 33)
        Me.TrackBar_Price.Maximum = 600
        Me.TrackBar_Price.Minimum = 400
        Me.TrackBar_Price.Name = "TrackBar_Price"
        Me.TrackBar_Price.Size = New System.Drawing.Size(556, 49)
        Me.TrackBar_Price.TabIndex = 0
        Me.TrackBar_Price.TickFrequency = 5
        Me.TrackBar_Price.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.TrackBar_Price.Value = 500
        '
        'Form_WarePrice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(576, 118)
        Me.ControlBox = False
        Me.Controls.Add(Me.TrackBar_Price)
        Me.Controls.Add(Me.Label_Price)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form_WarePrice"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form_WarePrice"
        Me.Panel2.ResumeLayout(False)
        CType(Me.TrackBar_Price, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label_Price As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button_Reset As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button_Apply As System.Windows.Forms.Button
    Friend WithEvents TrackBar_Price As System.Windows.Forms.TrackBar
End Class
