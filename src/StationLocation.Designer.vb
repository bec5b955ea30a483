<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationLocation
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
        Me.PanelLocation = New System.Windows.Forms.Panel()
        Me.LabelLocation = New System.Windows.Forms.Label()
        Me.LabelDelete = New System.Windows.Forms.Label()
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.PanelLocation.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelLocation
        '
        Me.PanelLocation.Controls.Add(Me.LabelLocation)
        Me.PanelLocation.Controls.Add(Me.LabelDelete)
        Me.PanelLocation.Controls.Add(Me.LabelCaption)
        Me.PanelLocation.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelLocation.Location = New System.Drawing.Point(0, 10)
        Me.PanelLocation.Name = "PanelLocation"
        Me.PanelLocation.Size = New System.Drawing.Size(580, 24)
        Me.PanelLocation.TabIndex = 0
        '
        'LabelLocation
        '
        Me.LabelLocation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelLocation.Location = New System.Drawing.Point(72, 0)
        Me.LabelLocation.Name = "LabelLocation"
        Me.LabelLocation.Size = New System.Drawing.Size(485, 24)
        Me.LabelLocation.TabIndex = 1
        Me.LabelLocation.Text = "LabelLocation"
        '
        'LabelDelete
        '
        Me.LabelDelete.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelDelete.Image = My.Resources.Resources.delete_disable
        Me.LabelDelete.Location = New System.Drawing.Point(557, 0)
        Me.LabelDelete.Name = "LabelDelete"
        Me.LabelDelete.Size = New System.Drawing.Size(23, 24)
        Me.LabelDelete.TabIndex = 2
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoSize = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelCaption.Location = New System.Drawing.Point(0, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(72, 13)
        Me.LabelCaption.TabIndex = 0
        Me.LabelCaption.Text = "LabelCaption:"
        '
        'StationLocation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.PanelLocation)
        Me.Name = "StationLocation"
        Me.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Size = New System.Drawing.Size(580, 80)
        Me.PanelLocation.ResumeLayout(False)
        Me.PanelLocation.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelLocation As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents LabelLocation As System.Windows.Forms.Label
    Friend WithEvents LabelDelete As System.Windows.Forms.Label
End Class
