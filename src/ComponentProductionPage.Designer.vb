<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComponentProductionPage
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
        Me.LabelDescription = New System.Windows.Forms.Label()
        Me.TotalPrice = New XRB.PriceItem()
        Me.SecondaryPrice = New XRB.PriceItem()
        Me.Secondary = New XRB.ResourceGroup()
        Me.PrimaryPrice = New XRB.PriceItem()
        Me.Primary = New XRB.ResourceGroup()
        Me.ProductsPrice = New XRB.PriceItem()
        Me.Products = New XRB.ResourceGroup()
        Me.TimeSelector = New XRB.TimeSelector()
        Me.LabelEffeciency = New XRB.LabelItem()
        Me.LabelOther = New XRB.LabelItem()
        Me.LabelHull = New XRB.LabelItem()
        Me.LabelName = New XRB.LabelItem()
        Me.StorageWares = New XRB.StorageWaresGroup()
        Me.LabelSecondaryEffect = New XRB.LabelItem()
        Me.SuspendLayout()
        '
        'LabelDescription
        '
        Me.LabelDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelDescription.Location = New System.Drawing.Point(10, 23)
        Me.LabelDescription.Name = "LabelDescription"
        Me.LabelDescription.Padding = New System.Windows.Forms.Padding(10, 3, 0, 0)
        Me.LabelDescription.Size = New System.Drawing.Size(599, 16)
        Me.LabelDescription.TabIndex = 13
        Me.LabelDescription.Text = "LabelDescription"
        '
        'TotalPrice
        '
        Me.TotalPrice.BackColor = System.Drawing.SystemColors.Window
        Me.TotalPrice.CreditName = "Кр"
        Me.TotalPrice.Dock = System.Windows.Forms.DockStyle.Top
        Me.TotalPrice.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TotalPrice.Location = New System.Drawing.Point(10, 328)
        Me.TotalPrice.Name = "TotalPrice"
        Me.TotalPrice.Price = CType(0, Long)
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
        Me.SecondaryPrice.Location = New System.Drawing.Point(10, 307)
        Me.SecondaryPrice.Name = "SecondaryPrice"
        Me.SecondaryPrice.Price = CType(0, Long)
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
        Me.Secondary.Location = New System.Drawing.Point(10, 273)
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
        Me.PrimaryPrice.Location = New System.Drawing.Point(10, 252)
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
        Me.Primary.Location = New System.Drawing.Point(10, 218)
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
        Me.ProductsPrice.Location = New System.Drawing.Point(10, 197)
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
        Me.Products.Location = New System.Drawing.Point(10, 163)
        Me.Products.Name = "Products"
        Me.Products.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Products.ProductPrice = XRB.ResourceGroup.ProductPrices.Average
        Me.Products.Resources = Nothing
        Me.Products.ResourceType = XRB.ResourceGroup.WaresType.Products
        Me.Products.Size = New System.Drawing.Size(599, 34)
        Me.Products.Station = Nothing
        Me.Products.TabIndex = 3
        '
        'TimeSelector
        '
        Me.TimeSelector.BackColor = System.Drawing.SystemColors.Window
        Me.TimeSelector.Dock = System.Windows.Forms.DockStyle.Top
        Me.TimeSelector.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TimeSelector.Location = New System.Drawing.Point(10, 131)
        Me.TimeSelector.Name = "TimeSelector"
        Me.TimeSelector.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.TimeSelector.Size = New System.Drawing.Size(599, 32)
        Me.TimeSelector.TabIndex = 8
        '
        'LabelEffeciency
        '
        Me.LabelEffeciency.BackColor = System.Drawing.SystemColors.Window
        Me.LabelEffeciency.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelEffeciency.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LabelEffeciency.Location = New System.Drawing.Point(10, 85)
        Me.LabelEffeciency.Name = "LabelEffeciency"
        Me.LabelEffeciency.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.LabelEffeciency.Size = New System.Drawing.Size(599, 23)
        Me.LabelEffeciency.TabIndex = 16
        '
        'LabelOther
        '
        Me.LabelOther.BackColor = System.Drawing.SystemColors.Window
        Me.LabelOther.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelOther.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LabelOther.Location = New System.Drawing.Point(10, 62)
        Me.LabelOther.Name = "LabelOther"
        Me.LabelOther.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.LabelOther.Size = New System.Drawing.Size(599, 23)
        Me.LabelOther.TabIndex = 15
        '
        'LabelHull
        '
        Me.LabelHull.BackColor = System.Drawing.SystemColors.Window
        Me.LabelHull.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelHull.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LabelHull.Location = New System.Drawing.Point(10, 39)
        Me.LabelHull.Name = "LabelHull"
        Me.LabelHull.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.LabelHull.Size = New System.Drawing.Size(599, 23)
        Me.LabelHull.TabIndex = 14
        '
        'LabelName
        '
        Me.LabelName.BackColor = System.Drawing.SystemColors.Window
        Me.LabelName.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelName.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LabelName.Location = New System.Drawing.Point(10, 0)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.LabelName.Size = New System.Drawing.Size(599, 23)
        Me.LabelName.TabIndex = 12
        '
        'StorageWares
        '
        Me.StorageWares.BackColor = System.Drawing.SystemColors.Window
        Me.StorageWares.Dock = System.Windows.Forms.DockStyle.Top
        Me.StorageWares.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.StorageWares.IsCollapsed = False
        Me.StorageWares.Location = New System.Drawing.Point(10, 349)
        Me.StorageWares.Name = "StorageWares"
        Me.StorageWares.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.StorageWares.Size = New System.Drawing.Size(599, 32)
        Me.StorageWares.Storage = Nothing
        Me.StorageWares.TabIndex = 17
        '
        'LabelSecondaryEffect
        '
        Me.LabelSecondaryEffect.BackColor = System.Drawing.SystemColors.Window
        Me.LabelSecondaryEffect.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelSecondaryEffect.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LabelSecondaryEffect.Location = New System.Drawing.Point(10, 108)
        Me.LabelSecondaryEffect.Name = "LabelSecondaryEffect"
        Me.LabelSecondaryEffect.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.LabelSecondaryEffect.Size = New System.Drawing.Size(599, 23)
        Me.LabelSecondaryEffect.TabIndex = 18
        '
        'ComponentProductionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.StorageWares)
        Me.Controls.Add(Me.TotalPrice)
        Me.Controls.Add(Me.SecondaryPrice)
        Me.Controls.Add(Me.Secondary)
        Me.Controls.Add(Me.PrimaryPrice)
        Me.Controls.Add(Me.Primary)
        Me.Controls.Add(Me.ProductsPrice)
        Me.Controls.Add(Me.Products)
        Me.Controls.Add(Me.TimeSelector)
        Me.Controls.Add(Me.LabelSecondaryEffect)
        Me.Controls.Add(Me.LabelEffeciency)
        Me.Controls.Add(Me.LabelOther)
        Me.Controls.Add(Me.LabelHull)
        Me.Controls.Add(Me.LabelDescription)
        Me.Controls.Add(Me.LabelName)
        Me.Name = "ComponentProductionPage"
        Me.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Size = New System.Drawing.Size(619, 417)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Products As ResourceGroup
    Friend WithEvents ProductsPrice As PriceItem
    Friend WithEvents Primary As ResourceGroup
    Friend WithEvents PrimaryPrice As PriceItem
    Friend WithEvents TotalPrice As PriceItem
    Friend WithEvents TimeSelector As TimeSelector
    Friend WithEvents Secondary As ResourceGroup
    Friend WithEvents SecondaryPrice As PriceItem
    Friend WithEvents LabelName As LabelItem
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents LabelHull As LabelItem
    Friend WithEvents LabelOther As LabelItem
    Friend WithEvents LabelEffeciency As LabelItem
    Friend WithEvents StorageWares As StorageWaresGroup
    Friend WithEvents LabelSecondaryEffect As LabelItem

End Class
