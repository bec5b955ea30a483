<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationProductionPage
    Inherits System.Windows.Forms.UserControl

    'Пользовательский элемент управления (UserControl) переопределяет метод Dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TotalPrice = New XRB.PriceItem
        Me.SecondaryPrice = New XRB.PriceItem
        Me.Secondary = New XRB.ResourceGroup
        Me.PrimaryPrice = New XRB.PriceItem
        Me.Primary = New XRB.ResourceGroup
        Me.ProductsPrice = New XRB.PriceItem
        Me.Products = New XRB.ResourceGroup
        Me.Balance = New XRB.BalanceGroup
        Me.TimeSelector = New XRB.TimeSelector
        Me.StoragesGroup = New XRB.ReserveGroup
        Me.OffersGroup_Buy = New XRB.OffersGroup
        Me.OffersGroup_Sell = New XRB.OffersGroup
        Me.TradesControl = New XRB.TradesGroup
        Me.SuspendLayout()
        '
        'TotalPrice
        '
        Me.TotalPrice.BackColor = System.Drawing.SystemColors.Window
        Me.TotalPrice.CreditName = "Кр"
        Me.TotalPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.TotalPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TotalPrice.Location = New System.Drawing.Point(10, 282)
        Me.TotalPrice.Name = "TotalPrice"
        Me.TotalPrice.Price = 0
        Me.TotalPrice.Size = New System.Drawing.Size(599, 21)
        Me.TotalPrice.TabIndex = 7
        Me.TotalPrice.Type = XRB.PriceItem.PriceItemStyles.Final
        '
        'SecondaryPrice
        '
        Me.SecondaryPrice.BackColor = System.Drawing.SystemColors.Window
        Me.SecondaryPrice.CreditName = "Кр"
        Me.SecondaryPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.SecondaryPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.SecondaryPrice.Location = New System.Drawing.Point(10, 261)
        Me.SecondaryPrice.Name = "SecondaryPrice"
        Me.SecondaryPrice.Price = 0
        Me.SecondaryPrice.Size = New System.Drawing.Size(599, 21)
        Me.SecondaryPrice.TabIndex = 11
        Me.SecondaryPrice.Type = XRB.PriceItem.PriceItemStyles.Total
        '
        'Secondary
        '
        Me.Secondary.BackColor = System.Drawing.SystemColors.Window
        Me.Secondary.CreditName = "Кр"
        Me.Secondary.Dock = System.Windows.Forms.DockStyle.Top
        Me.Secondary.Factor = 0
        Me.Secondary.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Secondary.IsCollapsed = False
        Me.Secondary.Location = New System.Drawing.Point(10, 227)
        Me.Secondary.Name = "Secondary"
        Me.Secondary.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Secondary.ProductPrice = XRB.ResourceGroup.ProductPrices.Average
        Me.Secondary.Resources = Nothing
        Me.Secondary.ResourceType = XRB.ResourceGroup.WaresType.SecondaryResources
        Me.Secondary.Size = New System.Drawing.Size(599, 34)
        Me.Secondary.Station = Nothing
        Me.Secondary.TabIndex = 10
        '
        'PrimaryPrice
        '
        Me.PrimaryPrice.BackColor = System.Drawing.SystemColors.Window
        Me.PrimaryPrice.CreditName = "Кр"
        Me.PrimaryPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.PrimaryPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.PrimaryPrice.Location = New System.Drawing.Point(10, 206)
        Me.PrimaryPrice.Name = "PrimaryPrice"
        Me.PrimaryPrice.Price = 0
        Me.PrimaryPrice.Size = New System.Drawing.Size(599, 21)
        Me.PrimaryPrice.TabIndex = 6
        Me.PrimaryPrice.Type = XRB.PriceItem.PriceItemStyles.Total
        '
        'Primary
        '
        Me.Primary.BackColor = System.Drawing.SystemColors.Window
        Me.Primary.CreditName = "Кр"
        Me.Primary.Dock = System.Windows.Forms.DockStyle.Top
        Me.Primary.Factor = 0
        Me.Primary.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Primary.IsCollapsed = False
        Me.Primary.Location = New System.Drawing.Point(10, 172)
        Me.Primary.Name = "Primary"
        Me.Primary.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Primary.ProductPrice = XRB.ResourceGroup.ProductPrices.Average
        Me.Primary.Resources = Nothing
        Me.Primary.ResourceType = XRB.ResourceGroup.WaresType.PrimaryResources
        Me.Primary.Size = New System.Drawing.Size(599, 34)
        Me.Primary.Station = Nothing
        Me.Primary.TabIndex = 5
        '
        'ProductsPrice
        '
        Me.ProductsPrice.BackColor = System.Drawing.SystemColors.Window
        Me.ProductsPrice.CreditName = "Кр"
        Me.ProductsPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProductsPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ProductsPrice.Location = New System.Drawing.Point(10, 151)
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
        Me.Products.Location = New System.Drawing.Point(10, 117)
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
        Me.Balance.Location = New System.Drawing.Point(10, 64)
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
        Me.TimeSelector.Location = New System.Drawing.Point(10, 32)
        Me.TimeSelector.Name = "TimeSelector"
        Me.TimeSelector.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.TimeSelector.Size = New System.Drawing.Size(599, 32)
        Me.TimeSelector.TabIndex = 8
        '
        'StoragesGroup
        '
        Me.StoragesGroup.BackColor = System.Drawing.SystemColors.Window
        Me.StoragesGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.StoragesGroup.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.StoragesGroup.IsCollapsed = False
        Me.StoragesGroup.Location = New System.Drawing.Point(10, 303)
        Me.StoragesGroup.Name = "StoragesGroup"
        Me.StoragesGroup.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.StoragesGroup.Size = New System.Drawing.Size(599, 32)
        Me.StoragesGroup.Storages = Nothing
        Me.StoragesGroup.TabIndex = 12
        '
        'OffersGroup_Buy
        '
        Me.OffersGroup_Buy.BackColor = System.Drawing.SystemColors.Window
        Me.OffersGroup_Buy.Dock = System.Windows.Forms.DockStyle.Top
        Me.OffersGroup_Buy.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.OffersGroup_Buy.IsCollapsed = False
        Me.OffersGroup_Buy.Location = New System.Drawing.Point(10, 335)
        Me.OffersGroup_Buy.Name = "OffersGroup_Buy"
        Me.OffersGroup_Buy.Offers = Nothing
        Me.OffersGroup_Buy.OffersType = 0
        Me.OffersGroup_Buy.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.OffersGroup_Buy.Size = New System.Drawing.Size(599, 55)
        Me.OffersGroup_Buy.TabIndex = 13
        '
        'OffersGroup_Sell
        '
        Me.OffersGroup_Sell.BackColor = System.Drawing.SystemColors.Window
        Me.OffersGroup_Sell.Dock = System.Windows.Forms.DockStyle.Top
        Me.OffersGroup_Sell.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.OffersGroup_Sell.IsCollapsed = False
        Me.OffersGroup_Sell.Location = New System.Drawing.Point(10, 390)
        Me.OffersGroup_Sell.Name = "OffersGroup_Sell"
        Me.OffersGroup_Sell.Offers = Nothing
        Me.OffersGroup_Sell.OffersType = 0
        Me.OffersGroup_Sell.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.OffersGroup_Sell.Size = New System.Drawing.Size(599, 55)
        Me.OffersGroup_Sell.TabIndex = 14
        '
        'TradesControl
        '
        Me.TradesControl.BackColor = System.Drawing.SystemColors.Window
        Me.TradesControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.TradesControl.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TradesControl.IsCollapsed = False
        Me.TradesControl.Location = New System.Drawing.Point(10, 0)
        Me.TradesControl.Name = "TradesControl"
        Me.TradesControl.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.TradesControl.Size = New System.Drawing.Size(599, 32)
        Me.TradesControl.Station = Nothing
        Me.TradesControl.TabIndex = 15
        Me.TradesControl.Trades = Nothing
        '
        'StationProductionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.OffersGroup_Sell)
        Me.Controls.Add(Me.OffersGroup_Buy)
        Me.Controls.Add(Me.StoragesGroup)
        Me.Controls.Add(Me.TotalPrice)
        Me.Controls.Add(Me.SecondaryPrice)
        Me.Controls.Add(Me.Secondary)
        Me.Controls.Add(Me.PrimaryPrice)
        Me.Controls.Add(Me.Primary)
        Me.Controls.Add(Me.ProductsPrice)
        Me.Controls.Add(Me.Products)
        Me.Controls.Add(Me.Balance)
        Me.Controls.Add(Me.TimeSelector)
        Me.Controls.Add(Me.TradesControl)
        Me.Name = "StationProductionPage"
        Me.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Size = New System.Drawing.Size(619, 528)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Balance As XRB.BalanceGroup
    Friend WithEvents Products As XRB.ResourceGroup
    Friend WithEvents ProductsPrice As XRB.PriceItem
    Friend WithEvents Primary As XRB.ResourceGroup
    Friend WithEvents PrimaryPrice As XRB.PriceItem
    Friend WithEvents TotalPrice As XRB.PriceItem
    Friend WithEvents TimeSelector As XRB.TimeSelector
    Friend WithEvents Secondary As XRB.ResourceGroup
    Friend WithEvents SecondaryPrice As XRB.PriceItem
    Friend WithEvents StoragesGroup As XRB.ReserveGroup
    Friend WithEvents OffersGroup_Buy As XRB.OffersGroup
    Friend WithEvents OffersGroup_Sell As XRB.OffersGroup
    Friend WithEvents TradesControl As XRB.TradesGroup

End Class
