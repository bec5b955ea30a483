<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_BuildTable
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
        Me.Panel_Table = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'Panel_Table
        '
        Me.Panel_Table.BackColor = System.Drawing.Color.White
        Me.Panel_Table.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Table.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Table.Name = "Panel_Table"
        Me.Panel_Table.Size = New System.Drawing.Size(902, 528)
        Me.Panel_Table.TabIndex = 1
        '
        'Form_BuildTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(902, 528)
        Me.Controls.Add(Me.Panel_Table)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_BuildTable"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "[3,31]"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel_Table As System.Windows.Forms.Panel
End Class
