<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Building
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
        Me.components = New System.ComponentModel.Container()
        Me.Panel_Station = New System.Windows.Forms.Panel()
        Me.PanelShips = New System.Windows.Forms.Panel()
        Me.ShipsTableCaption = New XRB.ShipsLoading_Caption()
        Me.PanelContent = New System.Windows.Forms.Panel()
        Me.PanelCaption = New System.Windows.Forms.Panel()
        Me.Panel_Separator = New System.Windows.Forms.Panel()
        Me.PanelToolBar = New System.Windows.Forms.Panel()
        Me.Button_ShipAdd = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ComboShips = New System.Windows.Forms.ComboBox()
        Me.Label_Ships = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel_Station.SuspendLayout()
        Me.PanelToolBar.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Station
        '
        Me.Panel_Station.AutoScroll = True
        Me.Panel_Station.Controls.Add(Me.PanelShips)
        Me.Panel_Station.Controls.Add(Me.ShipsTableCaption)
        Me.Panel_Station.Controls.Add(Me.PanelContent)
        Me.Panel_Station.Controls.Add(Me.PanelCaption)
        Me.Panel_Station.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Station.Location = New System.Drawing.Point(10, 44)
        Me.Panel_Station.Name = "Panel_Station"
        Me.Panel_Station.Size = New System.Drawing.Size(988, 676)
        Me.Panel_Station.TabIndex = 0
        '
        'PanelShips
        '
        Me.PanelShips.AutoScroll = True
        Me.PanelShips.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelShips.Location = New System.Drawing.Point(0, 293)
        Me.PanelShips.Name = "PanelShips"
        Me.PanelShips.Padding = New System.Windows.Forms.Padding(0, 0, 0, 10)
        Me.PanelShips.Size = New System.Drawing.Size(988, 383)
        Me.PanelShips.TabIndex = 3
        '
        'ShipsTableCaption
        '
        Me.ShipsTableCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.ShipsTableCaption.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ShipsTableCaption.Location = New System.Drawing.Point(0, 260)
        Me.ShipsTableCaption.Name = "ShipsTableCaption"
        Me.ShipsTableCaption.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.ShipsTableCaption.Size = New System.Drawing.Size(988, 33)
        Me.ShipsTableCaption.TabIndex = 2
        '
        'PanelContent
        '
        Me.PanelContent.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelContent.Location = New System.Drawing.Point(0, 88)
        Me.PanelContent.Name = "PanelContent"
        Me.PanelContent.Size = New System.Drawing.Size(988, 172)
        Me.PanelContent.TabIndex = 1
        '
        'PanelCaption
        '
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 0)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(988, 88)
        Me.PanelCaption.TabIndex = 0
        '
        'Panel_Separator
        '
        Me.Panel_Separator.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Separator.Location = New System.Drawing.Point(10, 34)
        Me.Panel_Separator.Name = "Panel_Separator"
        Me.Panel_Separator.Size = New System.Drawing.Size(988, 10)
        Me.Panel_Separator.TabIndex = 1
        '
        'PanelToolBar
        '
        Me.PanelToolBar.Controls.Add(Me.Button_ShipAdd)
        Me.PanelToolBar.Controls.Add(Me.Panel3)
        Me.PanelToolBar.Controls.Add(Me.Panel2)
        Me.PanelToolBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelToolBar.Location = New System.Drawing.Point(10, 10)
        Me.PanelToolBar.Name = "PanelToolBar"
        Me.PanelToolBar.Size = New System.Drawing.Size(988, 24)
        Me.PanelToolBar.TabIndex = 0
        '
        'Button_ShipAdd
        '
        Me.Button_ShipAdd.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_ShipAdd.Location = New System.Drawing.Point(416, 0)
        Me.Button_ShipAdd.Name = "Button_ShipAdd"
        Me.Button_ShipAdd.Size = New System.Drawing.Size(120, 24)
        Me.Button_ShipAdd.TabIndex = 1
        Me.Button_ShipAdd.Text = "[3,43]"
        Me.Button_ShipAdd.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(406, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(10, 24)
        Me.Panel3.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ComboShips)
        Me.Panel2.Controls.Add(Me.Label_Ships)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.Panel2.Size = New System.Drawing.Size(406, 24)
        Me.Panel2.TabIndex = 0
        '
        'ComboShips
        '
        Me.ComboShips.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboShips.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboShips.FormattingEnabled = True
        Me.ComboShips.Location = New System.Drawing.Point(37, 1)
        Me.ComboShips.Name = "ComboShips"
        Me.ComboShips.Size = New System.Drawing.Size(369, 21)
        Me.ComboShips.TabIndex = 1
        '
        'Label_Ships
        '
        Me.Label_Ships.AutoSize = True
        Me.Label_Ships.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label_Ships.Location = New System.Drawing.Point(0, 1)
        Me.Label_Ships.Name = "Label_Ships"
        Me.Label_Ships.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label_Ships.Size = New System.Drawing.Size(37, 17)
        Me.Label_Ships.TabIndex = 0
        Me.Label_Ships.Text = "[7,14]:"
        '
        'Form_Building
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 730)
        Me.Controls.Add(Me.Panel_Station)
        Me.Controls.Add(Me.Panel_Separator)
        Me.Controls.Add(Me.PanelToolBar)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(1024, 768)
        Me.Name = "Form_Building"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "[3,32]"
        Me.Panel_Station.ResumeLayout(False)
        Me.PanelToolBar.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel_Station As System.Windows.Forms.Panel
    Friend WithEvents Panel_Separator As System.Windows.Forms.Panel
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelContent As System.Windows.Forms.Panel
    Friend WithEvents PanelToolBar As System.Windows.Forms.Panel
    Friend WithEvents Button_ShipAdd As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ComboShips As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Ships As System.Windows.Forms.Label
    Friend WithEvents ShipsTableCaption As ShipsLoading_Caption
    Friend WithEvents PanelShips As System.Windows.Forms.Panel
End Class
