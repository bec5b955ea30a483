<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComplexBalancePage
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
        Me.ResourcesPrice = New XRB.PriceItem()
        Me.Resources = New XRB.ResourceGroup()
        Me.ProductsPrice = New XRB.PriceItem()
        Me.Products = New XRB.ResourceGroup()
        Me.Economies = New XRB.BalanceGroup()
        Me.TimeSelector = New XRB.TimeSelector()
        Me.ComplexName = New XRB.ItemName()
        Me.Weapons = New XRB.BalanceGroup()
        Me.Drones = New XRB.BalanceGroup()
        Me.Ships = New XRB.BalanceGroup()
        Me.SuspendLayout()
        '
        'TotalPrice
        '
        Me.TotalPrice.BackColor = System.Drawing.SystemColors.Window
        Me.TotalPrice.CreditName = "Кр"
        Me.TotalPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.TotalPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TotalPrice.Location = New System.Drawing.Point(10, 309)
        Me.TotalPrice.Name = "TotalPrice"
        Me.TotalPrice.Price = CType(0, Long)
        Me.TotalPrice.Size = New System.Drawing.Size(538, 21)
        Me.TotalPrice.TabIndex = 7
        Me.TotalPrice.Type = XRB.PriceItem.PriceItemStyles.Final
        '
        'ResourcesPrice
        '
        Me.ResourcesPrice.BackColor = System.Drawing.SystemColors.Window
        Me.ResourcesPrice.CreditName = "Кр"
        Me.ResourcesPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResourcesPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ResourcesPrice.Location = New System.Drawing.Point(10, 288)
        Me.ResourcesPrice.Name = "ResourcesPrice"
        Me.ResourcesPrice.Price = CType(0, Long)
        Me.ResourcesPrice.Size = New System.Drawing.Size(538, 21)
        Me.ResourcesPrice.TabIndex = 6
        Me.ResourcesPrice.Type = XRB.PriceItem.PriceItemStyles.Total
        '
        'Resources
        '
        Me.Resources.BackColor = System.Drawing.SystemColors.Window
        Me.Resources.CreditName = "Кр"
        Me.Resources.Dock = System.Windows.Forms.DockStyle.Top
        Me.Resources.Factor = 0
        Me.Resources.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Resources.IsCollapsed = False
        Me.Resources.Location = New System.Drawing.Point(10, 254)
        Me.Resources.Name = "Resources"
        Me.Resources.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Resources.ProductPrice = XRB.ResourceGroup.ProductPrices.Average
        Me.Resources.Resources = Nothing
        Me.Resources.ResourceType = XRB.ResourceGroup.WaresType.AllResources
        Me.Resources.Size = New System.Drawing.Size(538, 34)
        Me.Resources.TabIndex = 5
        '
        'ProductsPrice
        '
        Me.ProductsPrice.BackColor = System.Drawing.SystemColors.Window
        Me.ProductsPrice.CreditName = "Кр"
        Me.ProductsPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProductsPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ProductsPrice.Location = New System.Drawing.Point(10, 233)
        Me.ProductsPrice.Name = "ProductsPrice"
        Me.ProductsPrice.Price = CType(0, Long)
        Me.ProductsPrice.Size = New System.Drawing.Size(538, 21)
        Me.ProductsPrice.TabIndex = 4
        Me.ProductsPrice.Type = XRB.PriceItem.PriceItemStyles.Total
        '
        'Products
        '
        Me.Products.BackColor = System.Drawing.SystemColors.Window
        Me.Products.CreditName = "Кр"
        Me.Products.Dock = System.Windows.Forms.DockStyle.Top
        Me.Products.Factor = 0
        Me.Products.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Products.IsCollapsed = False
        Me.Products.Location = New System.Drawing.Point(10, 199)
        Me.Products.Name = "Products"
        Me.Products.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Products.ProductPrice = XRB.ResourceGroup.ProductPrices.Average
        Me.Products.Resources = Nothing
        Me.Products.ResourceType = XRB.ResourceGroup.WaresType.Products
        Me.Products.Size = New System.Drawing.Size(538, 34)
        Me.Products.TabIndex = 3
        '
        'Economies
        '
        Me.Economies.BackColor = System.Drawing.SystemColors.Window
        Me.Economies.Balance = Nothing
        Me.Economies.Dock = System.Windows.Forms.DockStyle.Top
        Me.Economies.Factor = 0
        Me.Economies.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Economies.IsCollapsed = False
        Me.Economies.Location = New System.Drawing.Point(10, 62)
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
        Me.TimeSelector.Location = New System.Drawing.Point(10, 30)
        Me.TimeSelector.Name = "TimeSelector"
        Me.TimeSelector.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.TimeSelector.Size = New System.Drawing.Size(538, 32)
        Me.TimeSelector.TabIndex = 1
        '
        'ComplexName
        '
        Me.ComplexName.BackColor = System.Drawing.SystemColors.Window
        Me.ComplexName.Dock = System.Windows.Forms.DockStyle.Top
        Me.ComplexName.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ComplexName.ItemText = "ItemName"
        Me.ComplexName.Location = New System.Drawing.Point(10, 0)
        Me.ComplexName.Name = "ComplexName"
        Me.ComplexName.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.ComplexName.Size = New System.Drawing.Size(538, 30)
        Me.ComplexName.TabIndex = 0
        '
        'Weapons
        '
        Me.Weapons.BackColor = System.Drawing.SystemColors.Window
        Me.Weapons.Balance = Nothing
        Me.Weapons.Dock = System.Windows.Forms.DockStyle.Top
        Me.Weapons.Factor = 0
        Me.Weapons.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Weapons.IsCollapsed = True
        Me.Weapons.Location = New System.Drawing.Point(10, 103)
        Me.Weapons.Name = "Weapons"
        Me.Weapons.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Weapons.Size = New System.Drawing.Size(538, 32)
        Me.Weapons.TabIndex = 8
        '
        'Drones
        '
        Me.Drones.BackColor = System.Drawing.SystemColors.Window
        Me.Drones.Balance = Nothing
        Me.Drones.Dock = System.Windows.Forms.DockStyle.Top
        Me.Drones.Factor = 0
        Me.Drones.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Drones.IsCollapsed = True
        Me.Drones.Location = New System.Drawing.Point(10, 135)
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
        Me.Ships.Location = New System.Drawing.Point(10, 167)
        Me.Ships.Name = "Ships"
        Me.Ships.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Ships.Size = New System.Drawing.Size(538, 32)
        Me.Ships.TabIndex = 10
        '
        'ComplexBalancePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.TotalPrice)
        Me.Controls.Add(Me.ResourcesPrice)
        Me.Controls.Add(Me.Resources)
        Me.Controls.Add(Me.ProductsPrice)
        Me.Controls.Add(Me.Products)
        Me.Controls.Add(Me.Ships)
        Me.Controls.Add(Me.Drones)
        Me.Controls.Add(Me.Weapons)
        Me.Controls.Add(Me.Economies)
        Me.Controls.Add(Me.TimeSelector)
        Me.Controls.Add(Me.ComplexName)
        Me.Name = "ComplexBalancePage"
        Me.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Size = New System.Drawing.Size(558, 383)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComplexName As XRB.ItemName
    Friend WithEvents TimeSelector As XRB.TimeSelector
    Friend WithEvents Economies As XRB.BalanceGroup
    Friend WithEvents Products As XRB.ResourceGroup
    Friend WithEvents ProductsPrice As XRB.PriceItem
    Friend WithEvents Resources As XRB.ResourceGroup
    Friend WithEvents ResourcesPrice As XRB.PriceItem
    Friend WithEvents TotalPrice As XRB.PriceItem
    Friend WithEvents Weapons As BalanceGroup
    Friend WithEvents Drones As BalanceGroup
    Friend WithEvents Ships As BalanceGroup
End Class
