' Shows the balances of one user_complex over a chosen time span. Setting Complex loads the time
' options and calls Refresh, which asks the complex for economy, weapon, drone and ship balances
' and for product and resource lists, all scaled by the selected time. Only groups that get a
' collection are shown, and their prices are summed into a total. A price-kind change in the
' product or resource group is stored in the shared price setting, and the three price boxes are
' recomputed without reloading the complex. Name edits are written back to the complex, and ware
' selections from both groups are passed on through WareSelected.
Imports XRB.ResourceGroup.WaresType


Public Class ComplexBalancePage

    ''' <summary>
    ''' Declared WithEvents so that mComplex_Changed gets the complex's Changed event. While it is
    ''' Nothing, Refresh does nothing.
    ''' </summary>
    Private WithEvents mComplex As user_complex = Nothing

    ''' <summary>
    ''' Filled by SetLocalization and read by SetComplexTimes, so localization should run before a
    ''' complex is assigned, or the selector captions are built from old text.
    ''' </summary>
    Private mCycleText As String = ""
    Private mHourText As String = ""

    ''' <summary>
    ''' Passed to Balances, Productions and Resources, so the same filter applies to every group on
    ''' the page.
    ''' </summary>
    Private mOnlyProducingFabrics As Boolean = True

    Sub New()

        ' Этот вызов является обязательным.
        Me.InitializeComponent()
        Font = SystemFonts.DialogFont

    End Sub

    ''' <summary>
    ''' Assigning Nothing only clears the field; the controls keep showing the previous complex
    ''' until another one is set.
    ''' </summary>
    Public Property Complex() As user_complex
        Get
            Return mComplex
        End Get
        Set(ByVal Value As user_complex)

            mComplex = Value
            If Not IsNothing(mComplex) Then
                SetComplexTimes()

                Refresh()
            End If

        End Set
    End Property

    Private Sub SetComplexTimes()
        If IsNothing(mComplex) Then Exit Sub

        ' Builds two time choices: an hourly one captioned with mHourText, and the full production
        ' cycle captioned with the cycle text plus the formatted cycle length in brackets.
        TimeSelector.SetTimes(-1, "", mHourText, mComplex.ProductionTime, mCycleText & " (" & FormatTime(mComplex.ProductionTime) & ")", -1)

    End Sub

    Public Property OnlyProducingFabrics() As Boolean
        Get
            Return mOnlyProducingFabrics
        End Get
        Set(ByVal value As Boolean)

            mOnlyProducingFabrics = value

            ' A hidden page is not rebuilt here; it picks up the new filter on its next Refresh.
            If Visible Then Refresh()

        End Set
    End Property

    ''' <summary>
    ''' Replaces the control's Refresh with a full reload from the complex, and is called on time,
    ''' complex, filter and complex-change events.
    ''' </summary>
    Public Overrides Sub Refresh()

        If Not mComplex Is Nothing Then

            ' This one value becomes the Factor of every group below, so all amounts and prices
            ' follow the selected time.
            Dim mTime As Integer = TimeSelector.CurrentTime

            Dim mComplexEcnonomie As Collection = Nothing
            Dim mComplexWeapons As Collection = Nothing
            Dim mComplexDrones As Collection = Nothing
            Dim mComplexShips As Collection = Nothing

            ' Balances returns its four collections through ByRef arguments. A collection left as
            ' Nothing means that group has no data, and the matching box is hidden below.
            mComplex.Balances(mTime, mComplexEcnonomie, mComplexWeapons, mComplexDrones, mComplexShips, mOnlyProducingFabrics)

            ComplexName.ItemText = mComplex.Name

            ' The time selector and the total price are shown only when an economy balance exists,
            ' even if products or resources are present.
            Dim mHasEconomy As Boolean = Not mComplexEcnonomie Is Nothing

            TimeSelector.Visible = mHasEconomy

            If Not mComplexEcnonomie Is Nothing Then
                With Economies
                    .Factor = mTime
                    .Balance = mComplexEcnonomie
                    .Visible = True
                End With
            Else
                Economies.Visible = False
            End If

            If Not mComplexWeapons Is Nothing Then
                With Weapons
                    .Factor = mTime
                    .Balance = mComplexWeapons
                    .Visible = True
                End With
            Else
                Weapons.Visible = False
            End If

            If Not mComplexDrones Is Nothing Then
                With Drones
                    .Factor = mTime
                    .Balance = mComplexDrones
                    .Visible = True
                End With
            Else
                Drones.Visible = False
            End If

            If Not mComplexShips Is Nothing Then
                With Ships
                    .Factor = mTime
                    .Balance = mComplexShips
                    .Visible = True
                End With
            Else
                Ships.Visible = False
            End If

            ' Stays 0 when there is no product list, so the total then holds only the resource
            ' price.
            Dim mProductsPrice As Long = 0
            Dim mProductsList As Collection = mComplex.Productions(mOnlyProducingFabrics)

            If Not mProductsList Is Nothing Then
                With Products
                    .ProductPrice = UsedProductPrice
                    .Factor = mTime
                    .Resources = mProductsList
                    ' SummaryPrice is read after ProductPrice, Factor and Resources are set, so it
                    ' reflects the chosen price kind and time.
                    mProductsPrice = .SummaryPrice

                    .Refresh()
                    .Visible = True
                End With
                With ProductsPrice
                    .Price = mProductsPrice
                    .Refresh()
                    .Visible = True
                End With
            Else
                Products.Visible = False
                ProductsPrice.Visible = False
            End If

            ' Stays 0 when there is no resource list, just as the product price does above.
            Dim mResourcesPrice As Long = 0
            Dim mResourcesList As Collection = mComplex.Resources(mOnlyProducingFabrics)

            If Not mResourcesList Is Nothing Then
                With Resources
                    .ProductPrice = UsedPrimaryResourcesPrice
                    .Factor = mTime
                    .Resources = mResourcesList
                    mResourcesPrice = .SummaryPrice

                    .Refresh()
                    .Visible = True
                End With
                With ResourcesPrice
                    .Price = mResourcesPrice
                    .Refresh()
                    .Visible = True
                End With
            Else
                Resources.Visible = False
                ResourcesPrice.Visible = False
            End If

            With TotalPrice
                .Visible = mHasEconomy
                ' Sums the two group totals as Long; for example, 1200 for products and 300 for
                ' resources gives 1500.
                .Price = mProductsPrice + mResourcesPrice
                .Refresh()
            End With

            ' Drops the references to the returned collections; the groups keep their own
            ' references set above.
            mComplexEcnonomie = Nothing
            mComplexWeapons = Nothing
            mComplexDrones = Nothing
            mComplexShips = Nothing

            mProductsList = Nothing
            mResourcesList = Nothing

        End If

    End Sub

    Private Sub ComplexTime_SelectedTimeChanged() Handles TimeSelector.SelectedTimeChanged
        Refresh()
    End Sub

    Private Sub Products_PriceChanged() Handles Products.PriceChanged
        ' Saves the price kind chosen in the product group to the shared UsedProductPrice, so
        ' later Refresh and SetLocalization calls reuse it.
        UsedProductPrice = CType(Products.ProductPrice, ProductPrices)
        PriceChanged()
    End Sub

    Private Sub Resources_PriceChanged() Handles Resources.PriceChanged
        ' Same as for products, but stored in UsedPrimaryResourcesPrice.
        UsedPrimaryResourcesPrice = CType(Resources.ProductPrice, ProductPrices)
        PriceChanged()
    End Sub

    ''' <summary>
    ''' Recomputes only the three price boxes from the groups' current SummaryPrice, without calling
    ''' the complex again. A hidden group counts as 0, matching Refresh, which hides a group when
    ''' its list is missing.
    ''' </summary>
    Private Sub PriceChanged()

        Dim mProductsPrice As Long = 0
        If Products.Visible Then mProductsPrice = Products.SummaryPrice
        Dim mResourcesPrice As Long = 0
        If Resources.Visible Then mResourcesPrice = Resources.SummaryPrice

        With ProductsPrice
            .Price = mProductsPrice
            .Refresh()
        End With
        With ResourcesPrice
            .Price = mResourcesPrice
            .Refresh()
        End With
        With TotalPrice
            .Price = mProductsPrice + mResourcesPrice
            .Refresh()
        End With

    End Sub

    Public Sub SetLocalization()

        mCycleText = xr.Localize.Text("[6,15]")
        ' The hourly caption is the FormatTime text for 3600 seconds, in the same format as the
        ' cycle length shown in SetComplexTimes.
        mHourText = FormatTime(3600)

        ' Every caption is fetched from xr.Localize by key, so this method must run again after
        ' the language changes.
        ComplexName.LabelCaption.Text = xr.Localize.Text("[7,10]:")

        TimeSelector.LabelCaption.Text = xr.Localize.Text("[2,30]:")

        With Economies
            .LabelCaption.Text = xr.Localize.Text("[7,11]")
            .LabelDebit.Text = xr.Localize.Text("[7,15]")
            .LabelCredit.Text = xr.Localize.Text("[7,16]")
            .LabelBalance.Text = xr.Localize.Text("[7,17]")
            ' The economy box starts expanded, and every other group starts collapsed.
            .IsCollapsed = False
        End With

        With Weapons
            .LabelCaption.Text = xr.Localize.Text("[7,12]")
            .LabelDebit.Text = xr.Localize.Text("[7,15]")
            .LabelCredit.Text = xr.Localize.Text("[7,16]")
            .LabelBalance.Text = xr.Localize.Text("[7,17]")
            .IsCollapsed = True
        End With

        With Drones
            .LabelCaption.Text = xr.Localize.Text("[7,13]")
            .LabelDebit.Text = xr.Localize.Text("[7,15]")
            .LabelCredit.Text = xr.Localize.Text("[7,16]")
            .LabelBalance.Text = xr.Localize.Text("[7,17]")
            .IsCollapsed = True
        End With

        With Ships
            .LabelCaption.Text = xr.Localize.Text("[7,14]")
            .LabelDebit.Text = xr.Localize.Text("[7,15]")
            .LabelCredit.Text = xr.Localize.Text("[7,16]")
            .LabelBalance.Text = xr.Localize.Text("[7,17]")
            .IsCollapsed = True
        End With

        With Products
            .LabelCaption.Text = xr.Localize.Text("[7,18]")
            .CreditName = xr.Localize.Text("[99,10]")
            .LabelAmount.Text = xr.Localize.Text("[7,20]")
            .LabelVolume.Text = xr.Localize.Text("[7,21]")
            ' Products and Resources get the same set of price-kind captions, so their price
            ' choices read alike.
            .PricesText = New ResourceGroup.PricesCaptionText() With {.User = xr.Localize.Text("[99,11]"), _
                                                                      .Min = xr.Localize.Text("[99,12]"), _
                                                                      .Average = xr.Localize.Text("[99,13]"), _
                                                                      .Max = xr.Localize.Text("[99,14]"), _
                                                                      .OnShipYard = xr.Localize.Text("[99,15]")}
            .ResourceType = ResourceGroup.WaresType.Products
            ' Restores the price kind saved by Products_PriceChanged, so the group keeps the
            ' user's last choice.
            .ProductPrice = CType(UsedProductPrice, ResourceGroup.ProductPrices)
            .IsCollapsed = True
        End With
        With ProductsPrice
            .LabelCaption.Text = xr.Localize.Text("[99,16]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With

        With Resources
            .LabelCaption.Text = xr.Localize.Text("[7,19]")
            .CreditName = xr.Localize.Text("[99,10]")
            .LabelAmount.Text = xr.Localize.Text("[7,20]")
            .LabelVolume.Text = xr.Localize.Text("[7,21]")
            .PricesText = New ResourceGroup.PricesCaptionText() With {.User = xr.Localize.Text("[99,11]"), _
                                                                      .Min = xr.Localize.Text("[99,12]"), _
                                                                      .Average = xr.Localize.Text("[99,13]"), _
                                                                      .Max = xr.Localize.Text("[99,14]"), _
                                                                      .OnShipYard = xr.Localize.Text("[99,15]")}
            ' AllResources comes from the imported WaresType, so this group lists every resource
            ' kind, unlike the product group.
            .ResourceType = AllResources
            .ProductPrice = CType(UsedPrimaryResourcesPrice, ResourceGroup.ProductPrices)
            .IsCollapsed = True
        End With
        With ResourcesPrice
            .LabelCaption.Text = xr.Localize.Text("[99,16]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With

        With TotalPrice
            .LabelCaption.Text = xr.Localize.Text("[99,17]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With

    End Sub

    ''' <summary>
    ''' Name edits go straight into the complex and mark it as changed. With no complex assigned,
    ''' the edit is ignored.
    ''' </summary>
    Private Sub ComplexName_NameChanged() Handles ComplexName.NameChanged

        Dim mComplexName As String = CStr(ComplexName.ItemText)

        If Not IsNothing(mComplex) Then
            mComplex.Name = mComplexName
            mComplex.IsChanged = True
        End If

    End Sub

    ''' <summary>
    ''' One event serves both the product and the resource group, so handlers cannot tell which
    ''' group the ware came from.
    ''' </summary>
    Public Event WareSelected(ByVal ware As xr_ware)

    Private Sub Products_WareSelected(ByVal ware As xr_ware) Handles Products.WareSelected
        RaiseEvent WareSelected(ware)
    End Sub

    Private Sub Resources_WareSelected(ByVal ware As xr_ware) Handles Resources.WareSelected
        RaiseEvent WareSelected(ware)
    End Sub

    ''' <summary>
    ''' Reloads on complex changes only while visible; a hidden page updates on its next Refresh.
    ''' </summary>
    Private Sub mComplex_Changed(ByVal Complex As XRB.user_complex) Handles mComplex.Changed
        If Visible Then Refresh()
    End Sub

End Class
