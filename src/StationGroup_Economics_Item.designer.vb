<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationGroup_Economics_Item
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.ComboProducts = New System.Windows.Forms.ComboBox()
        Me.PanelStorage = New System.Windows.Forms.Panel()
        Me.LabelParam = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoEllipsis = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCaption.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelCaption.Location = New System.Drawing.Point(18, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(223, 29)
        Me.LabelCaption.TabIndex = 17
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
        Me.LabelStatus.Size = New System.Drawing.Size(18, 29)
        Me.LabelStatus.TabIndex = 19
        '
        'ComboProducts
        '
        Me.ComboProducts.Dock = System.Windows.Forms.DockStyle.Right
        Me.ComboProducts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboProducts.DropDownWidth = 132
        Me.ComboProducts.FormattingEnabled = True
        Me.ComboProducts.Location = New System.Drawing.Point(324, 0)
        Me.ComboProducts.Name = "ComboProducts"
        Me.ComboProducts.Size = New System.Drawing.Size(132, 21)
        Me.ComboProducts.TabIndex = 18
        '
        'PanelStorage
        '
        Me.PanelStorage.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelStorage.Location = New System.Drawing.Point(456, 0)
        Me.PanelStorage.Name = "PanelStorage"
        Me.PanelStorage.Size = New System.Drawing.Size(59, 29)
        Me.PanelStorage.TabIndex = 20
        '
        'LabelParam
        '
        Me.LabelParam.AutoEllipsis = True
        Me.LabelParam.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelParam.Location = New System.Drawing.Point(241, 0)
        Me.LabelParam.Name = "LabelParam"
        Me.LabelParam.Size = New System.Drawing.Size(83, 29)
        Me.LabelParam.TabIndex = 21
        Me.LabelParam.Text = "LabelParam"
        Me.LabelParam.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StationGroup_Economics_Item
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.LabelCaption)
        Me.Controls.Add(Me.LabelParam)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.ComboProducts)
        Me.Controls.Add(Me.PanelStorage)
        Me.Name = "StationGroup_Economics_Item"
        Me.Size = New System.Drawing.Size(515, 29)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents ComboProducts As System.Windows.Forms.ComboBox
    Friend WithEvents PanelStorage As System.Windows.Forms.Panel
    Friend WithEvents LabelParam As System.Windows.Forms.Label

End Class
