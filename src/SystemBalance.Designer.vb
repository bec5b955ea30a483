<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemBalance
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelCaption = New System.Windows.Forms.Panel()
        Me.ComboSystem = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.HSeparator1 = New XRB.HSeparator()
        Me.PanelCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.ComboSystem)
        Me.PanelCaption.Controls.Add(Me.Panel1)
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 3)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(608, 23)
        Me.PanelCaption.TabIndex = 0
        '
        'ComboSystem
        '
        Me.ComboSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboSystem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSystem.FormattingEnabled = True
        Me.ComboSystem.Items.AddRange(New Object() {"Selector"})
        Me.ComboSystem.Location = New System.Drawing.Point(74, 0)
        Me.ComboSystem.Name = "ComboSystem"
        Me.ComboSystem.Size = New System.Drawing.Size(534, 21)
        Me.ComboSystem.TabIndex = 3
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(69, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(5, 23)
        Me.Panel1.TabIndex = 4
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoSize = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelCaption.Location = New System.Drawing.Point(0, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.LabelCaption.Size = New System.Drawing.Size(69, 21)
        Me.LabelCaption.TabIndex = 2
        Me.LabelCaption.Text = "LabelCaption"
        '
        'HSeparator1
        '
        Me.HSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.HSeparator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HSeparator1.LeftPadding = CType(0, Object)
        Me.HSeparator1.Location = New System.Drawing.Point(0, 26)
        Me.HSeparator1.Name = "HSeparator1"
        Me.HSeparator1.RightPadding = CType(0, Object)
        Me.HSeparator1.Size = New System.Drawing.Size(608, 3)
        Me.HSeparator1.TabIndex = 1
        '
        'SystemBalance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.HSeparator1)
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "SystemBalance"
        Me.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Size = New System.Drawing.Size(608, 46)
        Me.PanelCaption.ResumeLayout(False)
        Me.PanelCaption.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents ComboSystem As System.Windows.Forms.ComboBox
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents HSeparator1 As XRB.HSeparator
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
