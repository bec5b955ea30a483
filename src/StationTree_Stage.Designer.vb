<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationTree_Stage
    Inherits System.Windows.Forms.UserControl

    'Estado de UserControl reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.PanelCaption = New System.Windows.Forms.Panel()
    Me.LabelCaption = New System.Windows.Forms.Label()
    Me.LabelStatus = New System.Windows.Forms.Label()
    Me.LabelState = New System.Windows.Forms.Label()
    Me.CheckStatus = New System.Windows.Forms.CheckBox()
    Me.PictureState = New System.Windows.Forms.PictureBox()
    Me.HSeparator1 = New XRB.HSeparator()
    Me.PanelCaption.SuspendLayout()
    CType(Me.PictureState, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'PanelCaption
    '
    Me.PanelCaption.Controls.Add(Me.LabelCaption)
    Me.PanelCaption.Controls.Add(Me.LabelStatus)
    Me.PanelCaption.Controls.Add(Me.LabelState)
    Me.PanelCaption.Controls.Add(Me.CheckStatus)
    Me.PanelCaption.Controls.Add(Me.PictureState)
    Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
    Me.PanelCaption.Location = New System.Drawing.Point(0, 0)
    Me.PanelCaption.Name = "PanelCaption"
    Me.PanelCaption.Size = New System.Drawing.Size(631, 26)
    Me.PanelCaption.TabIndex = 1
    '
    'LabelCaption
    '
    Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Fill
    Me.LabelCaption.Location = New System.Drawing.Point(58, 0)
    Me.LabelCaption.Name = "LabelCaption"
    Me.LabelCaption.Size = New System.Drawing.Size(461, 26)
    Me.LabelCaption.TabIndex = 13
    Me.LabelCaption.Text = "LabelCaption"
    Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'LabelStatus
    '
    Me.LabelStatus.Cursor = System.Windows.Forms.Cursors.Default
    Me.LabelStatus.Dock = System.Windows.Forms.DockStyle.Left
    Me.LabelStatus.Image = My.Resources.Resources.fabric_worked
    Me.LabelStatus.Location = New System.Drawing.Point(40, 0)
    Me.LabelStatus.Name = "LabelStatus"
    Me.LabelStatus.Size = New System.Drawing.Size(18, 26)
    Me.LabelStatus.TabIndex = 20
    '
    'LabelState
    '
    Me.LabelState.Dock = System.Windows.Forms.DockStyle.Right
    Me.LabelState.ForeColor = System.Drawing.SystemColors.GrayText
    Me.LabelState.Location = New System.Drawing.Point(519, 0)
    Me.LabelState.Name = "LabelState"
    Me.LabelState.Size = New System.Drawing.Size(112, 26)
    Me.LabelState.TabIndex = 7
    Me.LabelState.Text = "LabelState"
    Me.LabelState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'CheckStatus
    '
    Me.CheckStatus.AutoSize = True
    Me.CheckStatus.Dock = System.Windows.Forms.DockStyle.Left
    Me.CheckStatus.Location = New System.Drawing.Point(20, 0)
    Me.CheckStatus.Name = "CheckStatus"
    Me.CheckStatus.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
    Me.CheckStatus.Size = New System.Drawing.Size(20, 26)
    Me.CheckStatus.TabIndex = 15
    Me.CheckStatus.UseVisualStyleBackColor = True
    '
    'PictureState
    '
    Me.PictureState.Dock = System.Windows.Forms.DockStyle.Left
    Me.PictureState.Location = New System.Drawing.Point(0, 0)
    Me.PictureState.Name = "PictureState"
    Me.PictureState.Size = New System.Drawing.Size(20, 26)
    Me.PictureState.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.PictureState.TabIndex = 14
    Me.PictureState.TabStop = False
    '
    'HSeparator1
    '
    Me.HSeparator1.BackColor = System.Drawing.SystemColors.Window
    Me.HSeparator1.Dock = System.Windows.Forms.DockStyle.Top
    Me.HSeparator1.LeftPadding = 0
    Me.HSeparator1.Location = New System.Drawing.Point(0, 26)
    Me.HSeparator1.Name = "HSeparator1"
    Me.HSeparator1.RightPadding = 0
    Me.HSeparator1.Size = New System.Drawing.Size(631, 3)
    Me.HSeparator1.TabIndex = 2
    '
    'StationTree_Stage
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Window
    Me.Controls.Add(Me.HSeparator1)
    Me.Controls.Add(Me.PanelCaption)
    Me.Name = "StationTree_Stage"
    Me.Size = New System.Drawing.Size(631, 91)
    Me.PanelCaption.ResumeLayout(False)
    Me.PanelCaption.PerformLayout()
    CType(Me.PictureState, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents PanelCaption As System.Windows.Forms.Panel
  Friend WithEvents LabelCaption As System.Windows.Forms.Label
  Friend WithEvents LabelState As System.Windows.Forms.Label
  Friend WithEvents PictureState As System.Windows.Forms.PictureBox
  Friend WithEvents HSeparator1 As HSeparator
  Friend WithEvents CheckStatus As System.Windows.Forms.CheckBox
  Friend WithEvents LabelStatus As System.Windows.Forms.Label
End Class
