''' <summary>
''' Displays one station's production economics on a page: trades, a resource balance for a chosen
''' time span, product, primary and secondary resource groups with their prices and a total, the
''' storage reserve, and buy and sell offers. Assigning Station fills the time selector and marks
''' the station for a rebuild. Refresh rebuilds the controls only while the station's
''' NeedRefreshPage flag is set, and RefreshStation clears that flag when it finishes. A price-basis
''' change in a resource group is saved to the shared user settings, and only the price labels are
''' recomputed. Ware selections in the three groups are forwarded through WareSelected.
''' SetLocalization fills the captions that SetStationTimes reads, so calling it before assigning
''' Station gives the time selector its texts.
''' </summary>
Public Class StationProductionPage

#Region "Public"

    ''' <summary>
    ''' Raised by the three resource-group handlers at the end of the file, with whichever ware the
    ''' group reported.
    ''' </summary>
    Public Event WareSelected(ByVal ware As xr_ware)

    ''' <summary>
    ''' Its NeedRefreshPage flag decides whether Refresh rebuilds the page or only repaints it.
    ''' </summary>
    Private WithEvents mStation As user_station = Nothing

    Public Property Station() As user_station
        Get
            Return Me.mStation
        End Get
        Set(ByVal value As user_station)
            Me.mStation = value
            ' Setting both flags forces a full rebuild, and Refresh runs at once even if the page
            ' is hidden. Assigning Nothing clears nothing, so the controls keep the previous
            ' station's data.
            If Not IsNothing(Me.mStation) Then
                Me.SetStationTimes()
                Me.mStation.NeedRefreshPage = True
                Me.mStation.NeedRefreshTree = True

                Me.Refresh()
            End If
        End Set
    End Property

    Private mOnlyProducingFabrics As Boolean = True

    ''' <summary>
    ''' Показывать ли цикличные цены (трейды и операции) (False - полный производственный цикл, True - только то, что производят фабрики)
    ''' </summary>
    Public Property OnlyProducingFabrics() As Boolean
        Get
            Return Me.mOnlyProducingFabrics
        End Get
        Set(ByVal value As Boolean)
            Me.mOnlyProducingFabrics = value

            ' While the page is hidden, only the mode and the flag are stored; the next Refresh
            ' rebuilds the page.
            If Not Me.mStation Is Nothing Then Me.mStation.NeedRefreshPage = True
            ' A visible page is rebuilt at once. A hidden page keeps the flag set and is rebuilt
            ' on its next Refresh.
            If Me.Visible Then
                Me.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Replaces the cycle caption that SetLocalization fills. A later SetLocalization call
    ''' overwrites it again.
    ''' </summary>
    Public WriteOnly Property NewCycleText() As String
        Set(ByVal value As String)
            Me.mCycleText = value
        End Set
    End Property

    Private mComplexTime As Integer = 0

    Public Property ComplexTime() As Integer
        Get
            Return Me.mComplexTime
        End Get
        Set(ByVal value As Integer)
            mComplexTime = value
        End Set
    End Property

#End Region

#Region "Declarations - Visual"

    ''' <summary>
    ''' Captions filled by SetLocalization. Until it runs, they are empty strings.
    ''' </summary>
    Private mComplexText As String = ""
    Private mCycleText As String = ""
    Private mHourText As String = ""
    Private mOtherText As String = ""

#End Region

#Region "Initializations"

    Public Sub New()
        Call Me.InitializeComponent()

        Me.Font = SystemFonts.DialogFont


    End Sub

#End Region

#Region "Subs - Common"
    ''' <summary>
    ''' Builds the custom time caption from the "other" text and the station's production time. For
    ''' example, with a production time of 600 it reads mOtherText &amp; " (" &amp; FormatTime(600)
    ''' &amp; ")". It then passes the one-hour caption and the raw production time to the selector.
    ''' </summary>
    Private Sub SetStationTimes()

        If IsNothing(Me.mStation) Then Exit Sub
        Dim s As String = Me.mOtherText & " (" & FormatTime(Me.mStation.ProductionTime(True)) & ")"

        Me.TimeSelector.SetTimes(-1, "", Me.mHourText, Me.mStation.ProductionTime(True), s, -1)


    End Sub

    Public Overrides Sub Refresh()

        ' The base Refresh runs every time, but the controls are rebuilt only when the station is
        ' flagged. Repeated repaints therefore don't recompute balances or prices.
        If (Not Me.mStation Is Nothing) AndAlso Me.mStation.NeedRefreshPage Then
            Me.RefreshStation()

        End If

        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Called only from Refresh after the null and flag checks, so mStation is set here. The time
    ''' chosen in the selector becomes the Factor of the balance and of every resource group. A
    ''' change of time or price mode therefore needs a full rebuild.
    ''' </summary>
    Private Sub RefreshStation()

        'trades
        Dim trades As Collection = Me.mStation.TradeWares()
        ' A Nothing trade collection hides the trades control. An existing collection shows it,
        ' even when it is empty.
        If Not trades Is Nothing Then
            With Me.TradesControl
                .Station = Me.mStation
                .Trades = trades
                .Visible = True
                .BringToFront()
            End With
        Else
            Me.TradesControl.Visible = False
        End If


        'balance
        Dim time As Integer = Me.TimeSelector.CurrentTime
        Dim balance As Collection = Me.mStation.Balance_New(time, False, Me.mOnlyProducingFabrics)
        Dim res_visible As Boolean
        ' Balance_New is expected to return a collection. An empty balance hides both the time
        ' selector and the balance. res_visible is later reused for the total: it becomes True if
        ' primary or secondary resources are shown. So with an empty balance, products shown, no
        ' primary resources and the secondary specialist off, the total stays hidden.
        Dim count As Integer = balance.Count
        If count > 0 Then
            res_visible = True
        ElseIf count = 0 Then
            res_visible = False
        End If
        Me.TimeSelector.Visible = res_visible
        With Me.Balance
            .Factor = time
            .Balance = balance
            .Visible = res_visible
            .BringToFront()
        End With

        ' The same cargo-volume object is passed to each shown group, in the order products,
        ' primary, secondary.
        Dim volumes As New user_CargoVolumes
        Dim p As Long = 0
        Dim prod As Collection = Me.mStation.Productions(Me.mOnlyProducingFabrics)
        If Not prod Is Nothing Then
            With Me.Products
                .Station = Me.mStation
                .ProductPrice = user.UsedProductPrice
                .Factor = time
                .Resources = prod

                ' SummaryPrice is read after ProductPrice, Factor and Resources are set, so it
                ' reflects the current time span and price basis.
                p = .SummaryPrice
                .Refresh()
                .SetCargoVolumes(volumes)
                .Visible = True
                .BringToFront()
            End With
            ' An empty product collection hides both product controls, even though they were
            ' already filled and refreshed above.
            If prod.Count > 0 Then
                With Me.ProductsPrice
                    .Price = p
                    .Refresh()
                    .Visible = True
                    .BringToFront()
                End With
            Else
                Me.Products.Visible = False
                Me.ProductsPrice.Visible = False
            End If
        Else
            Me.Products.Visible = False
            Me.ProductsPrice.Visible = False
        End If

        Dim ppr As Long = 0
        Dim pr As Collection = Me.mStation.Primary(Me.mOnlyProducingFabrics)
        If Not pr Is Nothing Then
            With Me.Primary
                .Station = Me.mStation
                .ProductPrice = user.UsedPrimaryResourcesPrice
                .Factor = time
                .Resources = pr

                ppr = .SummaryPrice
                .Refresh()
                .SetCargoVolumes(volumes)
                .Visible = True
                res_visible = True
                .BringToFront()
            End With
            With Me.PrimaryPrice
                .Price = ppr
                .Refresh()
                .Visible = True
                .BringToFront()
            End With
        Else
            Me.Primary.Visible = False
            Me.PrimaryPrice.Visible = False
        End If

        Dim spr As Long = 0
        Dim sr As Collection = Me.mStation.Secondary(Me.mOnlyProducingFabrics)
        ' Secondary resources are shown only when the collection exists and the
        ' "secondaryresource" specialist is in use. Otherwise spr stays 0 and adds nothing to the
        ' total.
        If Not sr Is Nothing And Me.UseSecondaryResource Then
            With Me.Secondary
                .Station = Me.mStation
                .ProductPrice = user.UsedSecondaryResourcesPrice
                .Factor = time
                .Resources = sr

                spr = .SummaryPrice
                .Refresh()
                .SetCargoVolumes(volumes)
                .Visible = True
                res_visible = True
                .BringToFront()
            End With
            With Me.SecondaryPrice
                .Price = spr
                .Refresh()
                .Visible = True
                .BringToFront()
            End With
        Else
            Me.Secondary.Visible = False
            Me.SecondaryPrice.Visible = False
        End If

        With Me.TotalPrice
            ' Hidden groups contribute 0. For example, products 1000, primary 250 and secondary
            ' hidden give a total of 1250.
            .Price = p + ppr + spr
            .Refresh()
            .Visible = res_visible
            .BringToFront()
        End With


        With Me.StoragesGroup
            If Not Me.mStation.StoragesReserve Is Nothing Then
                .Storages = Me.mStation.StoragesReserve
                .Refresh()
                .Visible = True
            Else
                .Visible = False
            End If
            .BringToFront()
        End With

        balance = Nothing
        prod = Nothing
        pr = Nothing
        sr = Nothing

        ' Offers is used without a null check. Each side is shown only when its collection exists.
        Dim buy As Collection = Me.mStation.Offers.Buy
        Dim sell As Collection = Me.mStation.Offers.Sell

        If Not buy Is Nothing Then
            With Me.OffersGroup_Buy
                .Offers = buy
                .BringToFront()
                .Visible = True
            End With

        Else
            Me.OffersGroup_Buy.Visible = False

        End If

        If Not sell Is Nothing Then

            With Me.OffersGroup_Sell
                .Offers = sell
                .BringToFront()
                .Visible = True
            End With
        Else
            Me.OffersGroup_Sell.Visible = False
        End If

        ' Clearing the flag makes later Refresh calls repaint only, until a property setter or the
        ' time selector sets the flag again.
        Me.mStation.NeedRefreshPage = False
    End Sub

    ''' <summary>
    ''' Searches the station's specialists for the id "secondaryresource" and returns the Used value
    ''' of the first match. It returns False when no specialist has that id or the list is empty.
    ''' </summary>
    Private Function UseSecondaryResource() As Boolean

        Dim result As Boolean = False

        For Each sp As user_specialist In Me.Station.Specialists

            If sp.Id = "secondaryresource" Then
                result = sp.Used
                Exit For
            End If
        Next

        Return result
    End Function

    Private Sub StationTime_SelectedTimeChanged() Handles TimeSelector.SelectedTimeChanged

        ' Every group's Factor depends on the selected time, so a time change forces a full
        ' rebuild rather than a repaint.
        If Not Me.mStation Is Nothing Then Me.mStation.NeedRefreshPage = True
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Цена для расчётов изменилась
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Products_PriceChanged() Handles Products.PriceChanged
        ' Saves the product group's price basis to the shared user setting, so the next rebuild
        ' and SetLocalization pass start from it.
        user.UsedProductPrice = CType(Me.Products.ProductPrice, user.ProductPrices)
        Me.PriceChanged()
    End Sub

    ''' <summary>
    ''' Цена для расчётов изменилась
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Resources_PriceChanged() Handles Primary.PriceChanged
        ' Same as for products, for the primary-resources price basis.
        user.UsedPrimaryResourcesPrice = CType(Me.Primary.ProductPrice, user.ProductPrices)
        Me.PriceChanged()
    End Sub

    ''' <summary>
    ''' Цена для расчётов изменилась
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Secondary_PriceChanged() Handles Secondary.PriceChanged
        ' Same as for products, for the secondary-resources price basis.
        user.UsedSecondaryResourcesPrice = CType(Me.Secondary.ProductPrice, user.ProductPrices)
        Me.PriceChanged()
    End Sub

    ''' <summary>
    ''' Recomputes only the price labels and the total from each group's SummaryPrice, without
    ''' rebuilding the page or changing visibility. As in RefreshStation, the secondary price counts
    ''' only while its specialist is used. Otherwise its label shows 0.
    ''' </summary>
    Private Sub PriceChanged()
        Dim p As Long = Me.Products.SummaryPrice
        With Me.ProductsPrice
            .Price = p
            .Refresh()
        End With
        Dim ppr As Long = Me.Primary.SummaryPrice
        With Me.PrimaryPrice
            .Price = ppr
            .Refresh()
        End With
        Dim spr As Long = 0
        If Me.UseSecondaryResource() Then
            spr = Me.Secondary.SummaryPrice
        End If
        With Me.SecondaryPrice
            .Price = spr
            .Refresh()
        End With
        With Me.TotalPrice
            .Price = p + ppr + spr
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Fills captions from two lookups: Localize.Text for bracketed keys and get_Lang for braced
    ''' keys. It also sets each resource group's type and its price basis from the shared user
    ''' settings. The balance is left expanded and the resource groups collapsed.
    ''' </summary>
    Public Sub SetLocalization()

        '[6,15]
        '%1 мин. %2 сек.

        '6,16
        'Полный производственный цикл:

        '[6,17]
        'Прочее:

        Me.mComplexText = Localize.Text("[6,15]")
        Me.mCycleText = Localize.Text("[6,16]")
        ' The one-hour caption is produced by formatting 3600 seconds.
        Me.mHourText = user.FormatTime(3600)
        Me.mOtherText = Localize.Text("[6,17]")

        With Me.TradesControl
            .LabelCaption.Text = get_Lang("{1002,1005}")
            .LabelAmount.Text = get_Lang("{1001,1202}")
            .LabelBuy.Text = get_Lang("{1001,2954}")
            .LabelSell.Text = get_Lang("{1001,2955}")
        End With
        Me.TimeSelector.LabelCaption.Text = Localize.Text("[2,30]:")

        With Me.Balance
            .LabelCaption.Text = Localize.Text("[7,11]") '[7,11]
            .LabelDebit.Text = Localize.Text("[7,15]")
            .LabelCredit.Text = Localize.Text("[7,16]")
            .LabelBalance.Text = Localize.Text("[7,17]")
            .IsCollapsed = False
        End With

        With Me.Products
            .LabelCaption.Text = Localize.Text("[7,18]") '[7,18]
            .CreditName = Localize.Text("[99,10]")
            .LabelAmount.Text = Localize.Text("[7,20]") '[7,20]
            .LabelVolume.Text = Localize.Text("[7,21]") '[7,21]
            ' Each resource group gets its own caption object. The three are filled with the same
            ' five texts.
            Dim pt As New ResourceGroup.PricesCaptionText
            With pt
                .User = Localize.Text("[99,11]")
                .Min = Localize.Text("[99,12]")
                .Average = Localize.Text("[99,13]")
                .Max = Localize.Text("[99,14]")
                .OnShipYard = Localize.Text("[99,15]")

            End With
            .PricesText = pt
            .ResourceType = ResourceGroup.WaresType.Products
            .ProductPrice = user.UsedProductPrice
            .IsCollapsed = True
        End With

        With Me.ProductsPrice
            .LabelCaption.Text = Localize.Text("[99,16]")
            .CreditName = Localize.Text("[99,10]")
        End With

        With Me.Primary
            .LabelCaption.Text = Localize.Text("[7,23]")
            .CreditName = Localize.Text("[99,10]")
            .LabelAmount.Text = Localize.Text("[7,20]") '[7,20]
            .LabelVolume.Text = Localize.Text("[7,21]") '[7,21]
            Dim pt As New ResourceGroup.PricesCaptionText
            With pt
                .User = Localize.Text("[99,11]")
                .Min = Localize.Text("[99,12]")
                .Average = Localize.Text("[99,13]")
                .Max = Localize.Text("[99,14]")
                .OnShipYard = Localize.Text("[99,15]")

            End With
            .PricesText = pt
            .ResourceType = ResourceGroup.WaresType.PrimaryResources
            .ProductPrice = user.UsedPrimaryResourcesPrice
            .IsCollapsed = True
        End With

        With Me.PrimaryPrice
            .LabelCaption.Text = Localize.Text("[99,16]")
            .CreditName = Localize.Text("[99,10]")
        End With

        With Me.Secondary
            .LabelCaption.Text = Localize.Text("[7,24]")
            .CreditName = Localize.Text("[99,10]")
            .LabelAmount.Text = Localize.Text("[7,20]")
            .LabelVolume.Text = Localize.Text("[7,21]") '[7,21]
            Dim pt As New ResourceGroup.PricesCaptionText
            With pt
                .User = Localize.Text("[99,11]")
                .Min = Localize.Text("[99,12]")
                .Average = Localize.Text("[99,13]")
                .Max = Localize.Text("[99,14]")
                .OnShipYard = Localize.Text("[99,15]")
            End With
            .PricesText = pt
            .ResourceType = ResourceGroup.WaresType.SecondaryResources
            .ProductPrice = user.UsedSecondaryResourcesPrice
            .IsCollapsed = True
        End With

        With Me.SecondaryPrice
            .LabelCaption.Text = Localize.Text("[99,16]")
            .CreditName = Localize.Text("[99,10]")
        End With

        With Me.TotalPrice
            .LabelCaption.Text = Localize.Text("[99,17]")
            .CreditName = Localize.Text("[99,10]")
        End With

        With Me.StoragesGroup
            .LabelCaption.Text = Localize.Text("[7,40]") '[7,40]
            .LabelAmount.Text = Localize.Text("[7,41]") '[7,41]
            .LabelReserve.Text = Localize.Text("[7,42]") '[7,42]
        End With


        ' Each offers group is told which side it shows before it localizes itself.
        With Me.OffersGroup_Buy
            .OffersType = OffersGroup.BuySell.Buy
            .SetLocalization()
        End With

        With Me.OffersGroup_Sell
            .OffersType = OffersGroup.BuySell.Sell
            .SetLocalization()
        End With

    End Sub
#End Region

#Region "Subs - Resources Selection Changed"


    ''' <summary>
    ''' The three handlers only re-raise the ware, so listeners don't need to know which group it
    ''' came from.
    ''' </summary>
    Private Sub Products_WareSelected(ByVal ware As xr_ware) Handles Products.WareSelected
        RaiseEvent WareSelected(ware)

    End Sub

    Private Sub Primary_WareSelected(ByVal ware As XRB.xr_ware) Handles Primary.WareSelected
        RaiseEvent WareSelected(ware)
    End Sub
    Private Sub Secondary_WareSelected(ByVal ware As XRB.xr_ware) Handles Secondary.WareSelected
        RaiseEvent WareSelected(ware)

    End Sub
#End Region

End Class
