<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationBalancePage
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
        Me.StoragesGroup = New XRB.ReserveGroup
        Me.TotalPrice = New XRB.PriceItem
        Me.ResourcesPrice = New XRB.PriceItem
        Me.Resources = New XRB.ResourceGroup
        Me.ProductsPrice = New XRB.PriceItem
        Me.Products = New XRB.ResourceGroup
        Me.Balance = New XRB.BalanceGroup
        Me.TimeSelector = New XRB.TimeSelector
        Me.TradesControl = New XRB.TradesGroup
        Me.StationLocation = New XRB.StationLocation
        Me.StationName = New XRB.ItemName
        Me.SuspendLayout()
        '
        'StoragesGroup
        '
        Me.StoragesGroup.BackColor = System.Drawing.SystemColors.Window
        Me.StoragesGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.StoragesGroup.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.StoragesGroup.IsCollapsed = False
        Me.StoragesGroup.Location = New System.Drawing.Point(10, 301)
        Me.StoragesGroup.Name = "StoragesGroup"
        Me.StoragesGroup.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.StoragesGroup.Size = New System.Drawing.Size(599, 32)
        Me.StoragesGroup.Storages = Nothing
        Me.StoragesGroup.TabIndex = 10
        '
        'TotalPrice
        '
        Me.TotalPrice.BackColor = System.Drawing.SystemColors.Window
        Me.TotalPrice.CreditName = "Кр"
        Me.TotalPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.TotalPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TotalPrice.Location = New System.Drawing.Point(10, 280)
        Me.TotalPrice.Name = "TotalPrice"
        Me.TotalPrice.Price = 0
        Me.TotalPrice.Size = New System.Drawing.Size(599, 21)
        Me.TotalPrice.TabIndex = 7
        Me.TotalPrice.Type = XRB.PriceItem.PriceItemStyles.Final
        '
        'ResourcesPrice
        '
        Me.ResourcesPrice.BackColor = System.Drawing.SystemColors.Window
        Me.ResourcesPrice.CreditName = "Кр"
        Me.ResourcesPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResourcesPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ResourcesPrice.Location = New System.Drawing.Point(10, 259)
        Me.ResourcesPrice.Name = "ResourcesPrice"
        Me.ResourcesPrice.Price = 0
        Me.ResourcesPrice.Size = New System.Drawing.Size(599, 21)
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
        Me.Resources.Location = New System.Drawing.Point(10, 225)
        Me.Resources.Name = "Resources"
        Me.Resources.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Resources.ProductPrice = XRB.ResourceGroup.ProductPrices.Average
        Me.Resources.Resources = Nothing
        Me.Resources.ResourceType = XRB.ResourceGroup.WaresType.AllResources
        Me.Resources.Size = New System.Drawing.Size(599, 34)
        Me.Resources.Station = Nothing
        Me.Resources.TabIndex = 5
        '
        'ProductsPrice
        '
        Me.ProductsPrice.BackColor = System.Drawing.SystemColors.Window
        Me.ProductsPrice.CreditName = "Кр"
        Me.ProductsPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProductsPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ProductsPrice.Location = New System.Drawing.Point(10, 204)
        Me.ProductsPrice.Name = "ProductsPrice"
        Me.ProductsPrice.Price = 0
        Me.ProductsPrice.Size = New System.Drawing.Size(599, 21)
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
        Me.Products.Location = New System.Drawing.Point(10, 170)
        Me.Products.Name = "Products"
        Me.Products.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Products.ProductPrice = XRB.ResourceGroup.ProductPrices.Average
        Me.Products.Resources = Nothing
        Me.Products.ResourceType = XRB.ResourceGroup.WaresType.Products
        Me.Products.Size = New System.Drawing.Size(599, 34)
        Me.Products.Station = Nothing
        Me.Products.TabIndex = 3
        '
        'Balance
        '
        Me.Balance.BackColor = System.Drawing.SystemColors.Window
        Me.Balance.Balance = Nothing
        Me.Balance.Dock = System.Windows.Forms.DockStyle.Top
        Me.Balance.Factor = 0
        Me.Balance.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Balance.IsCollapsed = False
        Me.Balance.Location = New System.Drawing.Point(10, 117)
        Me.Balance.Name = "Balance"
        Me.Balance.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Balance.ShowZeroValue = False
        Me.Balance.Size = New System.Drawing.Size(599, 53)
        Me.Balance.TabIndex = 2
        '
        'TimeSelector
        '
        Me.TimeSelector.BackColor = System.Drawing.SystemColors.Window
        Me.TimeSelector.Dock = System.Windows.Forms.DockStyle.Top
        Me.TimeSelector.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TimeSelector.Location = New System.Drawing.Point(10, 85)
        Me.TimeSelector.Name = "TimeSelector"
        Me.TimeSelector.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.TimeSelector.Size = New System.Drawing.Size(599, 32)
        Me.TimeSelector.TabIndex = 8
        '
        'TradesControl
        '
        Me.TradesControl.BackColor = System.Drawing.SystemColors.Window
        Me.TradesControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.TradesControl.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TradesControl.IsCollapsed = False
        Me.TradesControl.Location = New System.Drawing.Point(10, 53)
        Me.TradesControl.Name = "TradesControl"
        Me.TradesControl.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.TradesControl.Size = New System.Drawing.Size(599, 32)
        Me.TradesControl.Station = Nothing
        Me.TradesControl.TabIndex = 11
        Me.TradesControl.Trades = Nothing
        '
        'StationLocation
        '
        Me.StationLocation.BackColor = System.Drawing.SystemColors.Window
        Me.StationLocation.Dock = System.Windows.Forms.DockStyle.Top
        Me.StationLocation.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.StationLocation.Location = New System.Drawing.Point(10, 30)
        Me.StationLocation.Name = "StationLocation"
        Me.StationLocation.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.StationLocation.Size = New System.Drawing.Size(599, 23)
        Me.StationLocation.TabIndex = 1
        '
        'StationName
        '
        Me.StationName.BackColor = System.Drawing.SystemColors.Window
        Me.StationName.Dock = System.Windows.Forms.DockStyle.Top
        Me.StationName.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.StationName.ItemText = "ItemName"
        Me.StationName.Location = New System.Drawing.Point(10, 0)
        Me.StationName.Name = "StationName"
        Me.StationName.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.StationName.Size = New System.Drawing.Size(599, 30)
        Me.StationName.TabIndex = 0
        '
        'StationBalancePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.StoragesGroup)
        Me.Controls.Add(Me.TotalPrice)
        Me.Controls.Add(Me.ResourcesPrice)
        Me.Controls.Add(Me.Resources)
        Me.Controls.Add(Me.ProductsPrice)
        Me.Controls.Add(Me.Products)
        Me.Controls.Add(Me.Balance)
        Me.Controls.Add(Me.TimeSelector)
        Me.Controls.Add(Me.TradesControl)
        Me.Controls.Add(Me.StationLocation)
        Me.Controls.Add(Me.StationName)
        Me.Name = "StationBalancePage"
        Me.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Size = New System.Drawing.Size(619, 439)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StationName As ItemName
    Friend WithEvents StationLocation As XRB.StationLocation
    Friend WithEvents Balance As XRB.BalanceGroup
    Friend WithEvents Products As XRB.ResourceGroup
    Friend WithEvents ProductsPrice As XRB.PriceItem
    Friend WithEvents Resources As XRB.ResourceGroup
    Friend WithEvents ResourcesPrice As XRB.PriceItem
    Friend WithEvents TotalPrice As XRB.PriceItem
    Friend WithEvents TimeSelector As XRB.TimeSelector
    Friend WithEvents StoragesGroup As XRB.ReserveGroup
    Friend WithEvents TradesControl As XRB.TradesGroup
End Class
