<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_LoadingUniverse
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
        Me.Panel_Buttons = New System.Windows.Forms.Panel
        Me.ProgBar = New System.Windows.Forms.ProgressBar
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Button_Cancel = New System.Windows.Forms.Button
        Me.LabelOperation = New System.Windows.Forms.Label
        Me.Panel_Buttons.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Buttons
        '
        Me.Panel_Buttons.Controls.Add(Me.ProgBar)
        Me.Panel_Buttons.Controls.Add(Me.Panel2)
        Me.Panel_Buttons.Controls.Add(Me.Button_Cancel)
        Me.Panel_Buttons.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Buttons.Location = New System.Drawing.Point(10, 23)
        Me.Panel_Buttons.Name = "Panel_Buttons"
        Me.Panel_Buttons.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Panel_Buttons.Size = New System.Drawing.Size(524, 36)
        Me.Panel_Buttons.TabIndex = 8
        '
        'ProgBar
        '
        Me.ProgBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgBar.Location = New System.Drawing.Point(0, 10)
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(394, 26)
        Me.ProgBar.TabIndex = 2
        Me.ProgBar.Value = 50
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(394, 10)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(10, 26)
        Me.Panel2.TabIndex = 3
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Cancel.Location = New System.Drawing.Point(404, 10)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(120, 26)
        Me.Button_Cancel.TabIndex = 1
        Me.Button_Cancel.Text = "Button_Cancel"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'LabelOperation
        '
        Me.LabelOperation.AutoSize = True
        Me.LabelOperation.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelOperation.Location = New System.Drawing.Point(10, 10)
        Me.LabelOperation.Name = "LabelOperation"
        Me.LabelOperation.Size = New System.Drawing.Size(79, 13)
        Me.LabelOperation.TabIndex = 7
        Me.LabelOperation.Text = "LabelOperation"
        '
        'Form_LoadingUniverse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(544, 72)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel_Buttons)
        Me.Controls.Add(Me.LabelOperation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form_LoadingUniverse"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form_LoadingUniverse"
        Me.Panel_Buttons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel_Buttons As System.Windows.Forms.Panel
    Friend WithEvents ProgBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents LabelOperation As System.Windows.Forms.Label
End Class
