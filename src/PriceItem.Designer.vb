<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriceItem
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
        Me.HSeparator1 = New XRB.HSeparator()
        Me.PanelCaption = New System.Windows.Forms.Panel()
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.VSeparator1 = New XRB.VSeparator()
        Me.LabelPrice = New System.Windows.Forms.Label()
        Me.PanelCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'HSeparator1
        '
        Me.HSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.HSeparator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HSeparator1.LeftPadding = 0
        Me.HSeparator1.Location = New System.Drawing.Point(0, 27)
        Me.HSeparator1.Name = "HSeparator1"
        Me.HSeparator1.RightPadding = 0
        Me.HSeparator1.Size = New System.Drawing.Size(518, 3)
        Me.HSeparator1.TabIndex = 12
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.VSeparator1)
        Me.PanelCaption.Controls.Add(Me.LabelPrice)
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 0)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(518, 27)
        Me.PanelCaption.TabIndex = 11
        '
        'LabelCaption
        '
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCaption.Location = New System.Drawing.Point(0, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(426, 27)
        Me.LabelCaption.TabIndex = 9
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VSeparator1
        '
        Me.VSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator1.Location = New System.Drawing.Point(426, 0)
        Me.VSeparator1.Name = "VSeparator1"
        Me.VSeparator1.Size = New System.Drawing.Size(3, 27)
        Me.VSeparator1.TabIndex = 8
        '
        'LabelPrice
        '
        Me.LabelPrice.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelPrice.Location = New System.Drawing.Point(429, 0)
        Me.LabelPrice.Name = "LabelPrice"
        Me.LabelPrice.Size = New System.Drawing.Size(89, 27)
        Me.LabelPrice.TabIndex = 7
        Me.LabelPrice.Text = "LabelPrice"
        Me.LabelPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PriceItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.HSeparator1)
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "PriceItem"
        Me.Size = New System.Drawing.Size(518, 73)
        Me.PanelCaption.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HSeparator1 As XRB.HSeparator
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents VSeparator1 As VSeparator
    Friend WithEvents LabelPrice As System.Windows.Forms.Label
End Class
