<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Time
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
        Me.Panel_Buttons = New System.Windows.Forms.Panel()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Button_Apply = New System.Windows.Forms.Button()
        Me.Track_Time = New System.Windows.Forms.TrackBar()
        Me.Label_Time = New System.Windows.Forms.Label()
        Me.Panel_Buttons.SuspendLayout()
        CType(Me.Track_Time, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel_Buttons
        '
        Me.Panel_Buttons.Controls.Add(Me.Button_Cancel)
        Me.Panel_Buttons.Controls.Add(Me.Button_Apply)
        Me.Panel_Buttons.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Buttons.Location = New System.Drawing.Point(10, 78)
        Me.Panel_Buttons.Name = "Panel_Buttons"
        Me.Panel_Buttons.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Panel_Buttons.Size = New System.Drawing.Size(414, 36)
        Me.Panel_Buttons.TabIndex = 6
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Cancel.Location = New System.Drawing.Point(174, 10)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(120, 26)
        Me.Button_Cancel.TabIndex = 1
        Me.Button_Cancel.Text = "[3,41]"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'Button_Apply
        '
        Me.Button_Apply.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Apply.Location = New System.Drawing.Point(294, 10)
        Me.Button_Apply.Name = "Button_Apply"
        Me.Button_Apply.Size = New System.Drawing.Size(120, 26)
        Me.Button_Apply.TabIndex = 0
        Me.Button_Apply.Text = "[3,40]"
        Me.Button_Apply.UseVisualStyleBackColor = True
        '
        'Track_Time
        '
        Me.Track_Time.Dock = System.Windows.Forms.DockStyle.Top
        Me.Track_Time.Location = New System.Drawing.Point(10, 33)
        Me.Track_Time.Maximum = 24
        Me.Track_Time.Minimum = 1
        Me.Track_Time.Name = "Track_Time"
        Me.Track_Time.Size = New System.Drawing.Size(414, 45)
        Me.Track_Time.TabIndex = 7
        Me.Track_Time.Value = 1
        '
        'Label_Time
        '
        Me.Label_Time.AutoSize = True
        Me.Label_Time.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_Time.Location = New System.Drawing.Point(10, 10)
        Me.Label_Time.Name = "Label_Time"
        Me.Label_Time.Padding = New System.Windows.Forms.Padding(5, 0, 0, 10)
        Me.Label_Time.Size = New System.Drawing.Size(45, 23)
        Me.Label_Time.TabIndex = 8
        Me.Label_Time.Text = "[2,30]: "
        '
        'Form_Time
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 124)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel_Buttons)
        Me.Controls.Add(Me.Track_Time)
        Me.Controls.Add(Me.Label_Time)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form_Time"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "[6,13]"
        Me.Panel_Buttons.ResumeLayout(False)
        CType(Me.Track_Time, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel_Buttons As System.Windows.Forms.Panel
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button_Apply As System.Windows.Forms.Button
    Friend WithEvents Track_Time As System.Windows.Forms.TrackBar
    Friend WithEvents Label_Time As System.Windows.Forms.Label
End Class
