<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationBuildPage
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
        Me.TotalPrice = New XRB.PriceItem()
        Me.UpgradesPrice = New XRB.PriceItem()
        Me.Upgrades = New XRB.ResourceGroup()
        Me.BuildResPrice = New XRB.PriceItem()
        Me.BuildResources = New XRB.ResourceGroup()
        Me.BuildResPriceArch = New XRB.PriceItem()
        Me.UpgradesPriceArch = New XRB.PriceItem()
        Me.TotalPriceArch = New XRB.PriceItem()
        Me.Cargos = New XRB.CargoGroup()
        Me.SuspendLayout()
        '
        'TotalPrice
        '
        Me.TotalPrice.BackColor = System.Drawing.SystemColors.Window
        Me.TotalPrice.CreditName = "Кр"
        Me.TotalPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.TotalPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TotalPrice.Location = New System.Drawing.Point(10, 152)
        Me.TotalPrice.Name = "TotalPrice"
        Me.TotalPrice.Price = CType(0, Long)
        Me.TotalPrice.Size = New System.Drawing.Size(599, 21)
        Me.TotalPrice.TabIndex = 7
        Me.TotalPrice.Type = XRB.PriceItem.PriceItemStyles.Final
        '
        'UpgradesPrice
        '
        Me.UpgradesPrice.BackColor = System.Drawing.SystemColors.Window
        Me.UpgradesPrice.CreditName = "Кр"
        Me.UpgradesPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.UpgradesPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.UpgradesPrice.Location = New System.Drawing.Point(10, 110)
        Me.UpgradesPrice.Name = "UpgradesPrice"
        Me.UpgradesPrice.Price = CType(0, Long)
        Me.UpgradesPrice.Size = New System.Drawing.Size(599, 21)
        Me.UpgradesPrice.TabIndex = 6
        Me.UpgradesPrice.Type = XRB.PriceItem.PriceItemStyles.Total
        '
        'Upgrades
        '
        Me.Upgrades.BackColor = System.Drawing.SystemColors.Window
        Me.Upgrades.CreditName = "Кр"
        Me.Upgrades.Dock = System.Windows.Forms.DockStyle.Top
        Me.Upgrades.Factor = 0
        Me.Upgrades.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Upgrades.IsCollapsed = False
        Me.Upgrades.Location = New System.Drawing.Point(10, 76)
        Me.Upgrades.Name = "Upgrades"
        Me.Upgrades.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Upgrades.ProductPrice = XRB.ResourceGroup.ProductPrices.Average
        Me.Upgrades.Resources = Nothing
        Me.Upgrades.ResourceType = XRB.ResourceGroup.WaresType.Upgrades
        Me.Upgrades.Size = New System.Drawing.Size(599, 34)
        Me.Upgrades.TabIndex = 5
        '
        'BuildResPrice
        '
        Me.BuildResPrice.BackColor = System.Drawing.SystemColors.Window
        Me.BuildResPrice.CreditName = "Кр"
        Me.BuildResPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.BuildResPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.BuildResPrice.Location = New System.Drawing.Point(10, 34)
        Me.BuildResPrice.Name = "BuildResPrice"
        Me.BuildResPrice.Price = CType(0, Long)
        Me.BuildResPrice.Size = New System.Drawing.Size(599, 21)
        Me.BuildResPrice.TabIndex = 4
        Me.BuildResPrice.Type = XRB.PriceItem.PriceItemStyles.Total
        '
        'BuildResources
        '
        Me.BuildResources.BackColor = System.Drawing.SystemColors.Window
        Me.BuildResources.CreditName = "Кр"
        Me.BuildResources.Dock = System.Windows.Forms.DockStyle.Top
        Me.BuildResources.Factor = 0
        Me.BuildResources.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.BuildResources.IsCollapsed = False
        Me.BuildResources.Location = New System.Drawing.Point(10, 0)
        Me.BuildResources.Name = "BuildResources"
        Me.BuildResources.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.BuildResources.ProductPrice = XRB.ResourceGroup.ProductPrices.Average
        Me.BuildResources.Resources = Nothing
        Me.BuildResources.ResourceType = XRB.ResourceGroup.WaresType.BuildResources
        Me.BuildResources.Size = New System.Drawing.Size(599, 34)
        Me.BuildResources.TabIndex = 3
        '
        'BuildResPriceArch
        '
        Me.BuildResPriceArch.BackColor = System.Drawing.SystemColors.Window
        Me.BuildResPriceArch.CreditName = "Кр"
        Me.BuildResPriceArch.Dock = System.Windows.Forms.DockStyle.Top
        Me.BuildResPriceArch.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.BuildResPriceArch.Location = New System.Drawing.Point(10, 55)
        Me.BuildResPriceArch.Name = "BuildResPriceArch"
        Me.BuildResPriceArch.Price = CType(0, Long)
        Me.BuildResPriceArch.Size = New System.Drawing.Size(599, 21)
        Me.BuildResPriceArch.TabIndex = 8
        Me.BuildResPriceArch.Type = XRB.PriceItem.PriceItemStyles.Total
        '
        'UpgradesPriceArch
        '
        Me.UpgradesPriceArch.BackColor = System.Drawing.SystemColors.Window
        Me.UpgradesPriceArch.CreditName = "Кр"
        Me.UpgradesPriceArch.Dock = System.Windows.Forms.DockStyle.Top
        Me.UpgradesPriceArch.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.UpgradesPriceArch.Location = New System.Drawing.Point(10, 131)
        Me.UpgradesPriceArch.Name = "UpgradesPriceArch"
        Me.UpgradesPriceArch.Price = CType(0, Long)
        Me.UpgradesPriceArch.Size = New System.Drawing.Size(599, 21)
        Me.UpgradesPriceArch.TabIndex = 9
        Me.UpgradesPriceArch.Type = XRB.PriceItem.PriceItemStyles.Total
        '
        'TotalPriceArch
        '
        Me.TotalPriceArch.BackColor = System.Drawing.SystemColors.Window
        Me.TotalPriceArch.CreditName = "Кр"
        Me.TotalPriceArch.Dock = System.Windows.Forms.DockStyle.Top
        Me.TotalPriceArch.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TotalPriceArch.Location = New System.Drawing.Point(10, 173)
        Me.TotalPriceArch.Name = "TotalPriceArch"
        Me.TotalPriceArch.Price = CType(0, Long)
        Me.TotalPriceArch.Size = New System.Drawing.Size(599, 21)
        Me.TotalPriceArch.TabIndex = 10
        Me.TotalPriceArch.Type = XRB.PriceItem.PriceItemStyles.Final
        '
        'Cargos
        '
        Me.Cargos.BackColor = System.Drawing.SystemColors.Window
        Me.Cargos.Dock = System.Windows.Forms.DockStyle.Top
        Me.Cargos.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Cargos.IsCollapsed = False
        Me.Cargos.Location = New System.Drawing.Point(10, 194)
        Me.Cargos.Name = "Cargos"
        Me.Cargos.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Cargos.Size = New System.Drawing.Size(599, 53)
        Me.Cargos.TabIndex = 11
        '
        'StationBuildPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.Cargos)
        Me.Controls.Add(Me.TotalPriceArch)
        Me.Controls.Add(Me.TotalPrice)
        Me.Controls.Add(Me.UpgradesPriceArch)
        Me.Controls.Add(Me.UpgradesPrice)
        Me.Controls.Add(Me.Upgrades)
        Me.Controls.Add(Me.BuildResPriceArch)
        Me.Controls.Add(Me.BuildResPrice)
        Me.Controls.Add(Me.BuildResources)
        Me.Name = "StationBuildPage"
        Me.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Size = New System.Drawing.Size(619, 417)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BuildResources As XRB.ResourceGroup
    Friend WithEvents BuildResPrice As XRB.PriceItem
    Friend WithEvents Upgrades As XRB.ResourceGroup
    Friend WithEvents UpgradesPrice As XRB.PriceItem
    Friend WithEvents TotalPrice As XRB.PriceItem
    Friend WithEvents BuildResPriceArch As XRB.PriceItem
    Friend WithEvents UpgradesPriceArch As XRB.PriceItem
    Friend WithEvents TotalPriceArch As XRB.PriceItem
    Friend WithEvents Cargos As XRB.CargoGroup

End Class
