<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Balance
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
                If memoryImage IsNot Nothing Then
                    memoryImage.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox_Parameters = New System.Windows.Forms.GroupBox()
        Me.Check_WithNPCStations = New System.Windows.Forms.CheckBox()
        Me.Check_WithUserStations = New System.Windows.Forms.CheckBox()
        Me.SystemTime = New XRB.TimeSelector()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Check_Reputation = New System.Windows.Forms.CheckBox()
        Me.Check_AllFabrics = New System.Windows.Forms.CheckBox()
        Me.Combo_OfferFilter = New System.Windows.Forms.ComboBox()
        Me.Check_Offers = New System.Windows.Forms.CheckBox()
        Me.Panel_Balance = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Economies = New XRB.BalanceGroup()
        Me.Weapons = New XRB.BalanceGroup()
        Me.Drones = New XRB.BalanceGroup()
        Me.Ships = New XRB.BalanceGroup()
        Me.GroupBox_Parameters.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel_Balance.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox_Parameters
        '
        Me.GroupBox_Parameters.AutoSize = True
        Me.GroupBox_Parameters.Controls.Add(Me.Check_WithNPCStations)
        Me.GroupBox_Parameters.Controls.Add(Me.Check_WithUserStations)
        Me.GroupBox_Parameters.Controls.Add(Me.SystemTime)
        Me.GroupBox_Parameters.Controls.Add(Me.Panel2)
        Me.GroupBox_Parameters.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox_Parameters.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox_Parameters.Name = "GroupBox_Parameters"
        Me.GroupBox_Parameters.Padding = New System.Windows.Forms.Padding(10, 5, 10, 10)
        Me.GroupBox_Parameters.Size = New System.Drawing.Size(699, 142)
        Me.GroupBox_Parameters.TabIndex = 0
        Me.GroupBox_Parameters.TabStop = False
        Me.GroupBox_Parameters.Text = "[2,27]:"
        '
        'Check_WithNPCStations
        '
        Me.Check_WithNPCStations.AutoSize = True
        Me.Check_WithNPCStations.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_WithNPCStations.Location = New System.Drawing.Point(10, 115)
        Me.Check_WithNPCStations.Name = "Check_WithNPCStations"
        Me.Check_WithNPCStations.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Check_WithNPCStations.Size = New System.Drawing.Size(679, 17)
        Me.Check_WithNPCStations.TabIndex = 2
        Me.Check_WithNPCStations.Text = "[2,28]: "
        Me.Check_WithNPCStations.UseVisualStyleBackColor = True
        '
        'Check_WithUserStations
        '
        Me.Check_WithUserStations.AutoSize = True
        Me.Check_WithUserStations.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_WithUserStations.Location = New System.Drawing.Point(10, 88)
        Me.Check_WithUserStations.Name = "Check_WithUserStations"
        Me.Check_WithUserStations.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Check_WithUserStations.Size = New System.Drawing.Size(679, 27)
        Me.Check_WithUserStations.TabIndex = 1
        Me.Check_WithUserStations.Text = "[2,29]: "
        Me.Check_WithUserStations.UseVisualStyleBackColor = True
        '
        'SystemTime
        '
        Me.SystemTime.Dock = System.Windows.Forms.DockStyle.Top
        Me.SystemTime.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.SystemTime.Location = New System.Drawing.Point(10, 56)
        Me.SystemTime.Name = "SystemTime"
        Me.SystemTime.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.SystemTime.Size = New System.Drawing.Size(679, 32)
        Me.SystemTime.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Check_Reputation)
        Me.Panel2.Controls.Add(Me.Check_AllFabrics)
        Me.Panel2.Controls.Add(Me.Combo_OfferFilter)
        Me.Panel2.Controls.Add(Me.Check_Offers)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(10, 18)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(10, 10, 0, 5)
        Me.Panel2.Size = New System.Drawing.Size(679, 38)
        Me.Panel2.TabIndex = 5
        '
        'Check_Reputation
        '
        Me.Check_Reputation.AutoSize = True
        Me.Check_Reputation.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_Reputation.Location = New System.Drawing.Point(182, 10)
        Me.Check_Reputation.Name = "Check_Reputation"
        Me.Check_Reputation.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Check_Reputation.Size = New System.Drawing.Size(63, 23)
        Me.Check_Reputation.TabIndex = 7
        Me.Check_Reputation.Text = "[7,89]"
        Me.Check_Reputation.UseVisualStyleBackColor = True
        '
        'Check_AllFabrics
        '
        Me.Check_AllFabrics.AutoSize = True
        Me.Check_AllFabrics.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_AllFabrics.Location = New System.Drawing.Point(119, 10)
        Me.Check_AllFabrics.Name = "Check_AllFabrics"
        Me.Check_AllFabrics.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Check_AllFabrics.Size = New System.Drawing.Size(63, 23)
        Me.Check_AllFabrics.TabIndex = 6
        Me.Check_AllFabrics.Text = "[7,80]"
        Me.Check_AllFabrics.UseVisualStyleBackColor = True
        '
        'Combo_OfferFilter
        '
        Me.Combo_OfferFilter.Dock = System.Windows.Forms.DockStyle.Left
        Me.Combo_OfferFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_OfferFilter.Enabled = False
        Me.Combo_OfferFilter.FormattingEnabled = True
        Me.Combo_OfferFilter.Items.AddRange(New Object() {"<=>", "<", "<=", "=", "=>", ">", "<>"})
        Me.Combo_OfferFilter.Location = New System.Drawing.Point(63, 10)
        Me.Combo_OfferFilter.Name = "Combo_OfferFilter"
        Me.Combo_OfferFilter.Size = New System.Drawing.Size(56, 21)
        Me.Combo_OfferFilter.TabIndex = 5
        Me.Combo_OfferFilter.Tag = "[7,81]"
        '
        'Check_Offers
        '
        Me.Check_Offers.AutoSize = True
        Me.Check_Offers.Dock = System.Windows.Forms.DockStyle.Left
        Me.Check_Offers.Location = New System.Drawing.Point(10, 10)
        Me.Check_Offers.Name = "Check_Offers"
        Me.Check_Offers.Size = New System.Drawing.Size(53, 23)
        Me.Check_Offers.TabIndex = 4
        Me.Check_Offers.Text = "[7,79]"
        Me.Check_Offers.UseVisualStyleBackColor = True
        '
        'Panel_Balance
        '
        Me.Panel_Balance.AutoScroll = True
        Me.Panel_Balance.BackColor = System.Drawing.SystemColors.Window
        Me.Panel_Balance.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Balance.Controls.Add(Me.Ships)
        Me.Panel_Balance.Controls.Add(Me.Drones)
        Me.Panel_Balance.Controls.Add(Me.Weapons)
        Me.Panel_Balance.Controls.Add(Me.Economies)
        Me.Panel_Balance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Balance.Location = New System.Drawing.Point(10, 162)
        Me.Panel_Balance.Name = "Panel_Balance"
        Me.Panel_Balance.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
        Me.Panel_Balance.Size = New System.Drawing.Size(699, 427)
        Me.Panel_Balance.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(10, 152)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(699, 10)
        Me.Panel1.TabIndex = 3
        '
        'Economies
        '
        Me.Economies.BackColor = System.Drawing.SystemColors.Window
        Me.Economies.Balance = Nothing
        Me.Economies.Dock = System.Windows.Forms.DockStyle.Top
        Me.Economies.Factor = 0
        Me.Economies.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Economies.IsCollapsed = True
        Me.Economies.Location = New System.Drawing.Point(10, 0)
        Me.Economies.Name = "Economies"
        Me.Economies.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Economies.ShowZeroValue = False
        Me.Economies.Size = New System.Drawing.Size(675, 32)
        Me.Economies.TabIndex = 0
        '
        'Weapons
        '
        Me.Weapons.BackColor = System.Drawing.SystemColors.Window
        Me.Weapons.Balance = Nothing
        Me.Weapons.Dock = System.Windows.Forms.DockStyle.Top
        Me.Weapons.Factor = 0
        Me.Weapons.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Weapons.IsCollapsed = True
        Me.Weapons.Location = New System.Drawing.Point(10, 32)
        Me.Weapons.Name = "Weapons"
        Me.Weapons.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Weapons.ShowZeroValue = False
        Me.Weapons.Size = New System.Drawing.Size(675, 32)
        Me.Weapons.TabIndex = 1
        '
        'Drones
        '
        Me.Drones.BackColor = System.Drawing.SystemColors.Window
        Me.Drones.Balance = Nothing
        Me.Drones.Dock = System.Windows.Forms.DockStyle.Top
        Me.Drones.Factor = 0
        Me.Drones.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Drones.IsCollapsed = True
        Me.Drones.Location = New System.Drawing.Point(10, 64)
        Me.Drones.Name = "Drones"
        Me.Drones.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Drones.ShowZeroValue = False
        Me.Drones.Size = New System.Drawing.Size(675, 32)
        Me.Drones.TabIndex = 2
        '
        'Ships
        '
        Me.Ships.BackColor = System.Drawing.SystemColors.Window
        Me.Ships.Balance = Nothing
        Me.Ships.Dock = System.Windows.Forms.DockStyle.Top
        Me.Ships.Factor = 0
        Me.Ships.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Ships.IsCollapsed = True
        Me.Ships.Location = New System.Drawing.Point(10, 96)
        Me.Ships.Name = "Ships"
        Me.Ships.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Ships.ShowZeroValue = False
        Me.Ships.Size = New System.Drawing.Size(675, 32)
        Me.Ships.TabIndex = 3
        '
        'Form_Balance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(719, 599)
        Me.Controls.Add(Me.Panel_Balance)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox_Parameters)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "Form_Balance"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form_Balance"
        Me.GroupBox_Parameters.ResumeLayout(False)
        Me.GroupBox_Parameters.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel_Balance.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox_Parameters As System.Windows.Forms.GroupBox
    Friend WithEvents Check_WithUserStations As System.Windows.Forms.CheckBox
    Friend WithEvents Panel_Balance As System.Windows.Forms.Panel
    Friend WithEvents Check_WithNPCStations As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Check_Offers As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Combo_OfferFilter As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Check_AllFabrics As System.Windows.Forms.CheckBox
    Friend WithEvents Check_Reputation As System.Windows.Forms.CheckBox
    Friend WithEvents SystemTime As XRB.TimeSelector
    Friend WithEvents Economies As XRB.BalanceGroup
    Friend WithEvents Ships As XRB.BalanceGroup
    Friend WithEvents Drones As XRB.BalanceGroup
    Friend WithEvents Weapons As XRB.BalanceGroup
End Class
