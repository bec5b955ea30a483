<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StoragesItem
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
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.VSeparator2 = New XRB.VSeparator()
        Me.LabelBalance = New System.Windows.Forms.Label()
        Me.VSeparator1 = New XRB.VSeparator()
        Me.LabelVolume = New System.Windows.Forms.Label()
        Me.HSeparator1 = New XRB.HSeparator()
        Me.PanelCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.VSeparator2)
        Me.PanelCaption.Controls.Add(Me.LabelBalance)
        Me.PanelCaption.Controls.Add(Me.VSeparator1)
        Me.PanelCaption.Controls.Add(Me.LabelVolume)
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 0)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(560, 27)
        Me.PanelCaption.TabIndex = 8
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoEllipsis = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCaption.Location = New System.Drawing.Point(0, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(359, 27)
        Me.LabelCaption.TabIndex = 13
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VSeparator2
        '
        Me.VSeparator2.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator2.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator2.Location = New System.Drawing.Point(359, 0)
        Me.VSeparator2.Name = "VSeparator2"
        Me.VSeparator2.Size = New System.Drawing.Size(3, 27)
        Me.VSeparator2.TabIndex = 10
        '
        'LabelBalance
        '
        Me.LabelBalance.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelBalance.Location = New System.Drawing.Point(362, 0)
        Me.LabelBalance.Name = "LabelBalance"
        Me.LabelBalance.Size = New System.Drawing.Size(93, 27)
        Me.LabelBalance.TabIndex = 9
        Me.LabelBalance.Text = "LabelBalance"
        Me.LabelBalance.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VSeparator1
        '
        Me.VSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator1.Location = New System.Drawing.Point(455, 0)
        Me.VSeparator1.Name = "VSeparator1"
        Me.VSeparator1.Size = New System.Drawing.Size(3, 27)
        Me.VSeparator1.TabIndex = 8
        '
        'LabelVolume
        '
        Me.LabelVolume.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelVolume.Location = New System.Drawing.Point(458, 0)
        Me.LabelVolume.Name = "LabelVolume"
        Me.LabelVolume.Size = New System.Drawing.Size(102, 27)
        Me.LabelVolume.TabIndex = 7
        Me.LabelVolume.Text = "LabelVolume"
        Me.LabelVolume.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HSeparator1
        '
        Me.HSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.HSeparator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HSeparator1.LeftPadding = 0
        Me.HSeparator1.Location = New System.Drawing.Point(0, 27)
        Me.HSeparator1.Name = "HSeparator1"
        Me.HSeparator1.RightPadding = 0
        Me.HSeparator1.Size = New System.Drawing.Size(560, 3)
        Me.HSeparator1.TabIndex = 9
        '
        'StoragesItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.HSeparator1)
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "StoragesItem"
        Me.Size = New System.Drawing.Size(560, 70)
        Me.PanelCaption.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents VSeparator2 As XRB.VSeparator
    Friend WithEvents LabelBalance As System.Windows.Forms.Label
    Friend WithEvents VSeparator1 As XRB.VSeparator
    Friend WithEvents LabelVolume As System.Windows.Forms.Label
    Friend WithEvents HSeparator1 As XRB.HSeparator

End Class
