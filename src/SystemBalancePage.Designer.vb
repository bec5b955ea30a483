<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemBalancePage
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
        Me.Economies = New XRB.BalanceGroup
        Me.TimeSelector = New XRB.TimeSelector
        Me.Drones = New XRB.BalanceGroup
        Me.Ships = New XRB.BalanceGroup
        Me.Weapons = New XRB.BalanceGroup
        Me.SuspendLayout()
        '
        'Economies
        '
        Me.Economies.BackColor = System.Drawing.SystemColors.Window
        Me.Economies.Balance = Nothing
        Me.Economies.Dock = System.Windows.Forms.DockStyle.Top
        Me.Economies.Factor = 0
        Me.Economies.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Economies.IsCollapsed = False
        Me.Economies.Location = New System.Drawing.Point(10, 32)
        Me.Economies.Name = "Economies"
        Me.Economies.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Economies.Size = New System.Drawing.Size(538, 41)
        Me.Economies.TabIndex = 2
        '
        'TimeSelector
        '
        Me.TimeSelector.BackColor = System.Drawing.SystemColors.Window
        Me.TimeSelector.Dock = System.Windows.Forms.DockStyle.Top
        Me.TimeSelector.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TimeSelector.Location = New System.Drawing.Point(10, 0)
        Me.TimeSelector.Name = "TimeSelector"
        Me.TimeSelector.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.TimeSelector.Size = New System.Drawing.Size(538, 32)
        Me.TimeSelector.TabIndex = 1
        '
        'Drones
        '
        Me.Drones.BackColor = System.Drawing.SystemColors.Window
        Me.Drones.Balance = Nothing
        Me.Drones.Dock = System.Windows.Forms.DockStyle.Top
        Me.Drones.Factor = 0
        Me.Drones.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Drones.IsCollapsed = True
        Me.Drones.Location = New System.Drawing.Point(10, 105)
        Me.Drones.Name = "Drones"
        Me.Drones.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Drones.Size = New System.Drawing.Size(538, 32)
        Me.Drones.TabIndex = 9
        '
        'Ships
        '
        Me.Ships.BackColor = System.Drawing.SystemColors.Window
        Me.Ships.Balance = Nothing
        Me.Ships.Dock = System.Windows.Forms.DockStyle.Top
        Me.Ships.Factor = 0
        Me.Ships.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Ships.IsCollapsed = True
        Me.Ships.Location = New System.Drawing.Point(10, 137)
        Me.Ships.Name = "Ships"
        Me.Ships.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Ships.Size = New System.Drawing.Size(538, 32)
        Me.Ships.TabIndex = 10
        '
        'Weapons
        '
        Me.Weapons.BackColor = System.Drawing.SystemColors.Window
        Me.Weapons.Balance = Nothing
        Me.Weapons.Dock = System.Windows.Forms.DockStyle.Top
        Me.Weapons.Factor = 0
        Me.Weapons.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Weapons.IsCollapsed = True
        Me.Weapons.Location = New System.Drawing.Point(10, 73)
        Me.Weapons.Name = "Weapons"
        Me.Weapons.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Weapons.Size = New System.Drawing.Size(538, 32)
        Me.Weapons.TabIndex = 8
        '
        'SystemBalancePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.Ships)
        Me.Controls.Add(Me.Drones)
        Me.Controls.Add(Me.Weapons)
        Me.Controls.Add(Me.Economies)
        Me.Controls.Add(Me.TimeSelector)
        Me.Name = "SystemBalancePage"
        Me.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Size = New System.Drawing.Size(558, 383)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TimeSelector As XRB.TimeSelector
    Friend WithEvents Economies As XRB.BalanceGroup

    Friend WithEvents Drones As XRB.BalanceGroup

    Friend WithEvents Ships As XRB.BalanceGroup

    Friend WithEvents Weapons As XRB.BalanceGroup

End Class
