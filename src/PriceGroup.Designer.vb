<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriceGroup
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
        Me.PanelCaption = New System.Windows.Forms.Panel()
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.VSeparator1 = New XRB.VSeparator()
        Me.LabelPrice = New System.Windows.Forms.Label()
        Me.PictureState = New System.Windows.Forms.PictureBox()
        Me.HSeparator1 = New XRB.HSeparator()
        Me.PriceMin = New XRB.PriceItem()
        Me.PriceAverage = New XRB.PriceItem()
        Me.PriceMax = New XRB.PriceItem()
        Me.PanelCaption.SuspendLayout()
        CType(Me.PictureState, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.VSeparator1)
        Me.PanelCaption.Controls.Add(Me.LabelPrice)
        Me.PanelCaption.Controls.Add(Me.PictureState)
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 10)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(631, 20)
        Me.PanelCaption.TabIndex = 1
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoEllipsis = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCaption.Location = New System.Drawing.Point(20, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(496, 20)
        Me.LabelCaption.TabIndex = 13
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VSeparator1
        '
        Me.VSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator1.Location = New System.Drawing.Point(516, 0)
        Me.VSeparator1.Name = "VSeparator1"
        Me.VSeparator1.Size = New System.Drawing.Size(3, 20)
        Me.VSeparator1.TabIndex = 8
        '
        'LabelPrice
        '
        Me.LabelPrice.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelPrice.ForeColor = System.Drawing.SystemColors.GrayText
        Me.LabelPrice.Location = New System.Drawing.Point(519, 0)
        Me.LabelPrice.Name = "LabelPrice"
        Me.LabelPrice.Size = New System.Drawing.Size(112, 20)
        Me.LabelPrice.TabIndex = 7
        Me.LabelPrice.Text = "LabelPrice"
        Me.LabelPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureState
        '
        Me.PictureState.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureState.Location = New System.Drawing.Point(0, 0)
        Me.PictureState.Name = "PictureState"
        Me.PictureState.Size = New System.Drawing.Size(20, 20)
        Me.PictureState.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureState.TabIndex = 14
        Me.PictureState.TabStop = False
        '
        'HSeparator1
        '
        Me.HSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.HSeparator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HSeparator1.LeftPadding = CType(0, Object)
        Me.HSeparator1.Location = New System.Drawing.Point(0, 30)
        Me.HSeparator1.Name = "HSeparator1"
        Me.HSeparator1.RightPadding = CType(0, Object)
        Me.HSeparator1.Size = New System.Drawing.Size(631, 3)
        Me.HSeparator1.TabIndex = 2
        '
        'PriceMin
        '
        Me.PriceMin.BackColor = System.Drawing.SystemColors.Window
        Me.PriceMin.CreditName = "Cr"
        Me.PriceMin.Dock = System.Windows.Forms.DockStyle.Top
        Me.PriceMin.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.PriceMin.Location = New System.Drawing.Point(0, 33)
        Me.PriceMin.Name = "PriceMin"
        Me.PriceMin.Price = CType(0, Long)
        Me.PriceMin.Size = New System.Drawing.Size(631, 21)
        Me.PriceMin.TabIndex = 3
        Me.PriceMin.Type = XRB.PriceItem.PriceItemStyles.Total
        '
        'PriceAverage
        '
        Me.PriceAverage.BackColor = System.Drawing.SystemColors.Window
        Me.PriceAverage.CreditName = "Cr"
        Me.PriceAverage.Dock = System.Windows.Forms.DockStyle.Top
        Me.PriceAverage.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.PriceAverage.Location = New System.Drawing.Point(0, 54)
        Me.PriceAverage.Name = "PriceAverage"
        Me.PriceAverage.Price = CType(0, Long)
        Me.PriceAverage.Size = New System.Drawing.Size(631, 21)
        Me.PriceAverage.TabIndex = 4
        Me.PriceAverage.Type = XRB.PriceItem.PriceItemStyles.Total
        '
        'PriceMax
        '
        Me.PriceMax.BackColor = System.Drawing.SystemColors.Window
        Me.PriceMax.CreditName = "Cr"
        Me.PriceMax.Dock = System.Windows.Forms.DockStyle.Top
        Me.PriceMax.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.PriceMax.Location = New System.Drawing.Point(0, 75)
        Me.PriceMax.Name = "PriceMax"
        Me.PriceMax.Price = CType(0, Long)
        Me.PriceMax.Size = New System.Drawing.Size(631, 21)
        Me.PriceMax.TabIndex = 5
        Me.PriceMax.Type = XRB.PriceItem.PriceItemStyles.Total
        '
        'PriceGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.PriceMax)
        Me.Controls.Add(Me.PriceAverage)
        Me.Controls.Add(Me.PriceMin)
        Me.Controls.Add(Me.HSeparator1)
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "PriceGroup"
        Me.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Size = New System.Drawing.Size(631, 180)
        Me.PanelCaption.ResumeLayout(False)
        CType(Me.PictureState, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents VSeparator1 As XRB.VSeparator
    Friend WithEvents LabelPrice As System.Windows.Forms.Label
    Friend WithEvents PictureState As System.Windows.Forms.PictureBox
    Friend WithEvents HSeparator1 As XRB.HSeparator
    Friend WithEvents PriceMin As XRB.PriceItem
    Friend WithEvents PriceAverage As XRB.PriceItem
    Friend WithEvents PriceMax As XRB.PriceItem

End Class
