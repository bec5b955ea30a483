<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_PrintPreview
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_PrintPreview))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.tbButton_Print = New System.Windows.Forms.ToolStripButton()
        Me.tbSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbButton_PreviuosPage = New System.Windows.Forms.ToolStripButton()
        Me.tbCombo_Pages = New System.Windows.Forms.ToolStripComboBox()
        Me.tbButton_NextPage = New System.Windows.Forms.ToolStripButton()
        Me.Panel_Preview = New System.Windows.Forms.Panel()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbButton_Print, Me.tbSeparator1, Me.tbButton_PreviuosPage, Me.tbCombo_Pages, Me.tbButton_NextPage})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(684, 25)
        Me.ToolBar.TabIndex = 0
        Me.ToolBar.Text = "ToolStrip1"
        '
        'tbButton_Print
        '
        Me.tbButton_Print.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbButton_Print.Image = CType(resources.GetObject("tbButton_Print.Image"), System.Drawing.Image)
        Me.tbButton_Print.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbButton_Print.Name = "tbButton_Print"
        Me.tbButton_Print.Size = New System.Drawing.Size(40, 22)
        Me.tbButton_Print.Text = "[3,16]"
        '
        'tbSeparator1
        '
        Me.tbSeparator1.Name = "tbSeparator1"
        Me.tbSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tbButton_PreviuosPage
        '
        Me.tbButton_PreviuosPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbButton_PreviuosPage.Image = CType(resources.GetObject("tbButton_PreviuosPage.Image"), System.Drawing.Image)
        Me.tbButton_PreviuosPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbButton_PreviuosPage.Name = "tbButton_PreviuosPage"
        Me.tbButton_PreviuosPage.Size = New System.Drawing.Size(23, 22)
        Me.tbButton_PreviuosPage.Text = "<"
        Me.tbButton_PreviuosPage.ToolTipText = "Предыдущая страница"
        '
        'tbCombo_Pages
        '
        Me.tbCombo_Pages.Name = "tbCombo_Pages"
        Me.tbCombo_Pages.Size = New System.Drawing.Size(121, 25)
        Me.tbCombo_Pages.ToolTipText = "Список страниц"
        '
        'tbButton_NextPage
        '
        Me.tbButton_NextPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbButton_NextPage.Image = CType(resources.GetObject("tbButton_NextPage.Image"), System.Drawing.Image)
        Me.tbButton_NextPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbButton_NextPage.Name = "tbButton_NextPage"
        Me.tbButton_NextPage.Size = New System.Drawing.Size(23, 22)
        Me.tbButton_NextPage.Text = ">"
        Me.tbButton_NextPage.ToolTipText = "Следующая страница"
        '
        'Panel_Preview
        '
        Me.Panel_Preview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Preview.Location = New System.Drawing.Point(0, 25)
        Me.Panel_Preview.Name = "Panel_Preview"
        Me.Panel_Preview.Size = New System.Drawing.Size(684, 637)
        Me.Panel_Preview.TabIndex = 1
        '
        'Form_PrintPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(684, 662)
        Me.Controls.Add(Me.Panel_Preview)
        Me.Controls.Add(Me.ToolBar)
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = "Form_PrintPreview"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "[3,48]"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Panel_Preview As System.Windows.Forms.Panel
    Friend WithEvents tbButton_Print As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbButton_PreviuosPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbButton_NextPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbCombo_Pages As System.Windows.Forms.ToolStripComboBox
End Class
