<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationTree_Component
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
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.LabelParam1 = New System.Windows.Forms.Label()
        Me.LabelParam2 = New System.Windows.Forms.Label()
        Me.ComboProducts = New System.Windows.Forms.ComboBox()
        Me.PanelStorage = New System.Windows.Forms.Panel()
        Me.PanelCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.LabelStatus)
        Me.PanelCaption.Controls.Add(Me.LabelParam1)
        Me.PanelCaption.Controls.Add(Me.LabelParam2)
        Me.PanelCaption.Controls.Add(Me.ComboProducts)
        Me.PanelCaption.Controls.Add(Me.PanelStorage)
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
        Me.LabelCaption.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelCaption.Location = New System.Drawing.Point(18, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(156, 27)
        Me.LabelCaption.TabIndex = 13
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelStatus
        '
        Me.LabelStatus.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LabelStatus.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelStatus.Image = My.Resources.Resources.fabric_worked
        Me.LabelStatus.Location = New System.Drawing.Point(0, 0)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(18, 27)
        Me.LabelStatus.TabIndex = 15
        '
        'LabelParam1
        '
        Me.LabelParam1.AutoEllipsis = True
        Me.LabelParam1.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelParam1.Location = New System.Drawing.Point(174, 0)
        Me.LabelParam1.Name = "LabelParam1"
        Me.LabelParam1.Size = New System.Drawing.Size(93, 27)
        Me.LabelParam1.TabIndex = 9
        Me.LabelParam1.Text = "LabelParam1"
        Me.LabelParam1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelParam2
        '
        Me.LabelParam2.AutoEllipsis = True
        Me.LabelParam2.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelParam2.Location = New System.Drawing.Point(267, 0)
        Me.LabelParam2.Name = "LabelParam2"
        Me.LabelParam2.Size = New System.Drawing.Size(102, 27)
        Me.LabelParam2.TabIndex = 7
        Me.LabelParam2.Text = "LabelParam2"
        Me.LabelParam2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboProducts
        '
        Me.ComboProducts.Dock = System.Windows.Forms.DockStyle.Right
        Me.ComboProducts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboProducts.DropDownWidth = 132
        Me.ComboProducts.FormattingEnabled = True
        Me.ComboProducts.Location = New System.Drawing.Point(369, 0)
        Me.ComboProducts.Name = "ComboProducts"
        Me.ComboProducts.Size = New System.Drawing.Size(132, 21)
        Me.ComboProducts.TabIndex = 14
        '
        'PanelStorage
        '
        Me.PanelStorage.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelStorage.Location = New System.Drawing.Point(501, 0)
        Me.PanelStorage.Name = "PanelStorage"
        Me.PanelStorage.Size = New System.Drawing.Size(59, 27)
        Me.PanelStorage.TabIndex = 16
        '
        'StationTree_Component
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "StationTree_Component"
        Me.Size = New System.Drawing.Size(560, 60)
        Me.PanelCaption.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents LabelParam1 As System.Windows.Forms.Label
    Friend WithEvents LabelParam2 As System.Windows.Forms.Label
    Friend WithEvents ComboProducts As System.Windows.Forms.ComboBox
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents PanelStorage As System.Windows.Forms.Panel

End Class
