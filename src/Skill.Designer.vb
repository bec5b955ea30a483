<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Skill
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
        Me.PictureStar_5 = New System.Windows.Forms.PictureBox()
        Me.PictureStar_4 = New System.Windows.Forms.PictureBox()
        Me.PictureStar_3 = New System.Windows.Forms.PictureBox()
        Me.PictureStar_2 = New System.Windows.Forms.PictureBox()
        Me.PictureStar_1 = New System.Windows.Forms.PictureBox()
        Me.LabelSkill = New System.Windows.Forms.Label()
        CType(Me.PictureStar_5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureStar_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureStar_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureStar_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureStar_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureStar_5
        '
        Me.PictureStar_5.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureStar_5.Image = My.Resources.Resources.stars_off
        Me.PictureStar_5.Location = New System.Drawing.Point(312, 0)
        Me.PictureStar_5.Name = "PictureStar_5"
        Me.PictureStar_5.Size = New System.Drawing.Size(17, 28)
        Me.PictureStar_5.TabIndex = 0
        Me.PictureStar_5.TabStop = False
        Me.PictureStar_5.Tag = "5"
        '
        'PictureStar_4
        '
        Me.PictureStar_4.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureStar_4.Image = My.Resources.Resources.stars_off
        Me.PictureStar_4.Location = New System.Drawing.Point(295, 0)
        Me.PictureStar_4.Name = "PictureStar_4"
        Me.PictureStar_4.Size = New System.Drawing.Size(17, 28)
        Me.PictureStar_4.TabIndex = 1
        Me.PictureStar_4.TabStop = False
        Me.PictureStar_4.Tag = "4"
        '
        'PictureStar_3
        '
        Me.PictureStar_3.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureStar_3.Image = My.Resources.Resources.stars_off
        Me.PictureStar_3.Location = New System.Drawing.Point(278, 0)
        Me.PictureStar_3.Name = "PictureStar_3"
        Me.PictureStar_3.Size = New System.Drawing.Size(17, 28)
        Me.PictureStar_3.TabIndex = 2
        Me.PictureStar_3.TabStop = False
        Me.PictureStar_3.Tag = "3"
        '
        'PictureStar_2
        '
        Me.PictureStar_2.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureStar_2.Image = My.Resources.Resources.stars_off
        Me.PictureStar_2.Location = New System.Drawing.Point(261, 0)
        Me.PictureStar_2.Name = "PictureStar_2"
        Me.PictureStar_2.Size = New System.Drawing.Size(17, 28)
        Me.PictureStar_2.TabIndex = 3
        Me.PictureStar_2.TabStop = False
        Me.PictureStar_2.Tag = "2"
        '
        'PictureStar_1
        '
        Me.PictureStar_1.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureStar_1.Image = My.Resources.Resources.stars_off
        Me.PictureStar_1.Location = New System.Drawing.Point(244, 0)
        Me.PictureStar_1.Name = "PictureStar_1"
        Me.PictureStar_1.Size = New System.Drawing.Size(17, 28)
        Me.PictureStar_1.TabIndex = 4
        Me.PictureStar_1.TabStop = False
        Me.PictureStar_1.Tag = "1"
        '
        'LabelSkill
        '
        Me.LabelSkill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelSkill.Location = New System.Drawing.Point(0, 0)
        Me.LabelSkill.Name = "LabelSkill"
        Me.LabelSkill.Size = New System.Drawing.Size(244, 28)
        Me.LabelSkill.TabIndex = 5
        Me.LabelSkill.Text = "LabelSkill"
        Me.LabelSkill.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Skill
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.LabelSkill)
        Me.Controls.Add(Me.PictureStar_1)
        Me.Controls.Add(Me.PictureStar_2)
        Me.Controls.Add(Me.PictureStar_3)
        Me.Controls.Add(Me.PictureStar_4)
        Me.Controls.Add(Me.PictureStar_5)
        Me.Name = "Skill"
        Me.Size = New System.Drawing.Size(329, 28)
        CType(Me.PictureStar_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureStar_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureStar_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureStar_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureStar_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureStar_5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureStar_4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureStar_3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureStar_2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureStar_1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelSkill As System.Windows.Forms.Label

End Class
