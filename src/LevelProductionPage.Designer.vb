<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LevelProductionPage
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
        Me.TotalPrice = New XRB.PriceItem()
        Me.PrimaryPrice = New XRB.PriceItem()
        Me.Primary = New XRB.ResourceGroup()
        Me.ProductsPrice = New XRB.PriceItem()
        Me.Products = New XRB.ResourceGroup()
        Me.TimeSelector = New XRB.TimeSelector()
        Me.Storages = New XRB.StoragesGroup()
        Me.Secondary = New XRB.ResourceGroup()
        Me.SecondaryPrice = New XRB.PriceItem()
        Me.SuspendLayout()
        '
        'TotalPrice
        '
        Me.TotalPrice.BackColor = System.Drawing.SystemColors.Window
        Me.TotalPrice.CreditName = "Кр"
        Me.TotalPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.TotalPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TotalPrice.Location = New System.Drawing.Point(10, 196)
        Me.TotalPrice.Name = "TotalPrice"
        Me.TotalPrice.Price = CType(0, Long)
        Me.TotalPrice.Size = New System.Drawing.Size(599, 21)
        Me.TotalPrice.TabIndex = 7
        Me.TotalPrice.Type = XRB.PriceItem.PriceItemStyles.Final
        '
        'PrimaryPrice
        '
        Me.PrimaryPrice.BackColor = System.Drawing.SystemColors.Window
        Me.PrimaryPrice.CreditName = "Кр"
        Me.PrimaryPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.PrimaryPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.PrimaryPrice.Location = New System.Drawing.Point(10, 120)
        Me.PrimaryPrice.Name = "PrimaryPrice"
        Me.PrimaryPrice.Price = CType(0, Long)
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
        Me.Primary.Location = New System.Drawing.Point(10, 86)
        Me.Primary.Name = "Primary"
        Me.Primary.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Primary.ProductPrice = XRB.ResourceGroup.ProductPrices.Average
        Me.Primary.Resources = Nothing
        Me.Primary.ResourceType = XRB.ResourceGroup.WaresType.PrimaryResources
        Me.Primary.Size = New System.Drawing.Size(599, 34)
        Me.Primary.TabIndex = 5
        '
        'ProductsPrice
        '
        Me.ProductsPrice.BackColor = System.Drawing.SystemColors.Window
        Me.ProductsPrice.CreditName = "Кр"
        Me.ProductsPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProductsPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ProductsPrice.Location = New System.Drawing.Point(10, 65)
        Me.ProductsPrice.Name = "ProductsPrice"
        Me.ProductsPrice.Price = CType(0, Long)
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
        Me.Products.Location = New System.Drawing.Point(10, 31)
        Me.Products.Name = "Products"
        Me.Products.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Products.ProductPrice = XRB.ResourceGroup.ProductPrices.Average
        Me.Products.Resources = Nothing
        Me.Products.ResourceType = XRB.ResourceGroup.WaresType.Products
        Me.Products.Size = New System.Drawing.Size(599, 34)
        Me.Products.TabIndex = 3
        '
        'TimeSelector
        '
        Me.TimeSelector.BackColor = System.Drawing.SystemColors.Window
        Me.TimeSelector.Dock = System.Windows.Forms.DockStyle.Top
        Me.TimeSelector.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TimeSelector.Location = New System.Drawing.Point(10, 0)
        Me.TimeSelector.Name = "TimeSelector"
        Me.TimeSelector.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.TimeSelector.Size = New System.Drawing.Size(599, 31)
        Me.TimeSelector.TabIndex = 8
        '
        'Storages
        '
        Me.Storages.BackColor = System.Drawing.SystemColors.Window
        Me.Storages.Dock = System.Windows.Forms.DockStyle.Top
        Me.Storages.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Storages.IsCollapsed = False
        Me.Storages.Location = New System.Drawing.Point(10, 217)
        Me.Storages.Name = "Storages"
        Me.Storages.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Storages.Size = New System.Drawing.Size(599, 32)
        Me.Storages.TabIndex = 9
        '
        'Secondary
        '
        Me.Secondary.BackColor = System.Drawing.SystemColors.Window
        Me.Secondary.CreditName = "Кр"
        Me.Secondary.Dock = System.Windows.Forms.DockStyle.Top
        Me.Secondary.Factor = 0
        Me.Secondary.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Secondary.IsCollapsed = False
        Me.Secondary.Location = New System.Drawing.Point(10, 141)
        Me.Secondary.Name = "Secondary"
        Me.Secondary.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Secondary.ProductPrice = XRB.ResourceGroup.ProductPrices.Average
        Me.Secondary.Resources = Nothing
        Me.Secondary.ResourceType = XRB.ResourceGroup.WaresType.SecondaryResources
        Me.Secondary.Size = New System.Drawing.Size(599, 34)
        Me.Secondary.TabIndex = 10
        '
        'SecondaryPrice
        '
        Me.SecondaryPrice.BackColor = System.Drawing.SystemColors.Window
        Me.SecondaryPrice.CreditName = "Кр"
        Me.SecondaryPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.SecondaryPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.SecondaryPrice.Location = New System.Drawing.Point(10, 175)
        Me.SecondaryPrice.Name = "SecondaryPrice"
        Me.SecondaryPrice.Price = CType(0, Long)
        Me.SecondaryPrice.Size = New System.Drawing.Size(599, 21)
        Me.SecondaryPrice.TabIndex = 11
        Me.SecondaryPrice.Type = XRB.PriceItem.PriceItemStyles.Total
        '
        'LevelProductionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.Storages)
        Me.Controls.Add(Me.TotalPrice)
        Me.Controls.Add(Me.SecondaryPrice)
        Me.Controls.Add(Me.Secondary)
        Me.Controls.Add(Me.PrimaryPrice)
        Me.Controls.Add(Me.Primary)
        Me.Controls.Add(Me.ProductsPrice)
        Me.Controls.Add(Me.Products)
        Me.Controls.Add(Me.TimeSelector)
        Me.Name = "LevelProductionPage"
        Me.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Size = New System.Drawing.Size(619, 417)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Products As XRB.ResourceGroup
    Friend WithEvents ProductsPrice As XRB.PriceItem
    Friend WithEvents Primary As XRB.ResourceGroup
    Friend WithEvents PrimaryPrice As XRB.PriceItem
    Friend WithEvents TotalPrice As XRB.PriceItem
    Friend WithEvents TimeSelector As XRB.TimeSelector
    Friend WithEvents Storages As XRB.StoragesGroup
    Friend WithEvents Secondary As XRB.ResourceGroup
    Friend WithEvents SecondaryPrice As XRB.PriceItem

End Class
