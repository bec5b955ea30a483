' Shows what it costs to build a level, which may be a sequence, a stage or a single component:
' build resources, upgrades, price lines with a 15% markup, cargo volume and a component list.
' Assigning Level calls Refresh, which fetches the three collections for that object type,
' rebuilds the per-ware usage flags held on the shared user object and feeds every child group.
' Price-mode changes in the two resource groups are written back to user and only re-total the
' price labels. Usage toggles rerun the whole Refresh, and ware selections are passed on through
' WareSelected.
Option Explicit On
Option Strict On

Public Class LevelBuildPage
    ''' <summary>
    ''' Raised whenever either resource group reports a selected ware, so the host only has to
    ''' listen to this page.
    ''' </summary>
    Public Event WareSelected(ByVal ware As xr_ware)


    Public Sub New()

        InitializeComponent()
        ' The dialog font is set after InitializeComponent, so it replaces whatever font the
        ' designer assigned.
        Me.Font = SystemFonts.DialogFont

    End Sub

    ''' <summary>
    ''' Holds a user_sequence, user_stage or xr_component; for any other type Refresh leaves the
    ''' page as it is.
    ''' </summary>
    Private mLevel As Object = Nothing
    Public Property Level() As Object ' user_stage или user_sequence или xr_component
        Get
            Return mLevel
        End Get
        Set(ByVal value As Object)
            mLevel = value
            ' The setter refreshes at once, so ForNewOnly and Station must be set before Level to
            ' affect this refresh; assigning Nothing keeps the old display.
            If mLevel IsNot Nothing Then Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Only the user_sequence queries receive this flag, and changing it does not refresh the page.
    ''' </summary>
    Private mNewStageOnly As Boolean = False
    Public Property ForNewOnly() As Boolean
        Get
            Return mNewStageOnly
        End Get
        Set(ByVal value As Boolean)
            mNewStageOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Records whether the last Refresh found upgrades, so PriceChanged knows whether
    ''' Upgrades.SummaryPrice may be read; it is True until the first refresh.
    ''' </summary>
    Private mHasUpgrades As Boolean = True
    Private mStation As user_station = Nothing
    Public Property Station() As user_station
        Get
            Return mStation
        End Get
        Set(ByVal value As user_station)
            ' Setting the station does not refresh; it reaches the resource groups on the next
            ' Refresh.
            mStation = value
        End Set
    End Property

    Public Overrides Sub Refresh()
        If mLevel IsNot Nothing Then
            ' Получить коллекции ресурсов и лагеря (при необходимости)
            Dim iFactor As Int32 = 1
            Dim BuildResources As Collection = Nothing
            Dim Upgrades As Collection = Nothing
            Dim ComponentsList As Collection = Nothing
            If TypeOf mLevel Is user_sequence Then
                Dim seq As user_sequence = CType(mLevel, user_sequence)
                BuildResources = seq.BuildResources(True, mNewStageOnly)
                Upgrades = seq.Upgrades(True, mNewStageOnly)
                ComponentsList = seq.Components(True, mNewStageOnly)
            ElseIf TypeOf mLevel Is user_stage Then
                Dim st As user_stage = CType(mLevel, user_stage)
                BuildResources = st.BuildResources(True)
                Upgrades = st.Upgrades(True)
                ComponentsList = st.Components(True)
            ElseIf TypeOf mLevel Is xr_component Then
                Dim cmpnt As xr_component = CType(mLevel, xr_component)
                ' In the component case the first argument is Nothing and the parts list comes
                ' from the component itself.
                BuildResources = user.Component_BuildResources(Nothing, cmpnt)
                Upgrades = user.Component_Upgrades(Nothing, cmpnt)
                ComponentsList = cmpnt.GetPartsList
            Else
                Exit Sub
            End If

            ' Сформировать список используемости
            If BuildResources IsNot Nothing Then
                Dim NewStageFlags As New Collection
                Dim InvUsed As Boolean = False
                ' The flag collection is rebuilt from scratch, keyed by ware id: wares still in
                ' the list keep their earlier UsedOnCalc, and flags for wares no longer listed are
                ' dropped. A ware id that appears twice makes Collection.Add throw on the
                ' duplicate key.
                For Each r As user_resource In BuildResources
                    ' A ware with no earlier flag counts toward the calculation by default.
                    InvUsed = True ' значение по умолчанию
                    If user.BuildResourcesFlags IsNot Nothing Then
                        For Each f As user_calc_flag In user.BuildResourcesFlags
                            If f.WareId = r.Ware.Id Then
                                InvUsed = f.UsedOnCalc
                                Exit For
                            End If
                        Next
                    End If

                    NewStageFlags.Add(New user_calc_flag() With {.UsedOnCalc = InvUsed, .WareId = r.Ware.Id}, r.Ware.Id)
                Next
                user.BuildResourcesFlags = NewStageFlags
            End If

            ' Объявить переменные для расчета объема груза
            Dim cv As New user_CargoVolumes

            ' Сформировать группу необходимых ресурсов для постройки
            Dim SummaryBuildResourcesPrice As Long = 0
            With Me.BuildResources
                .Station = mStation
                ' CType between the two enums converts by underlying number, so user.ProductPrices
                ' and ResourceGroup.ProductPrices must keep matching values.
                .ProductPrice = CType(user.UsedBuildResourcesPrice, ResourceGroup.ProductPrices)
                .Factor = iFactor
                .Resources = BuildResources
                ' The sum is read after Resources, ProductPrice and Factor are assigned, so it
                ' reflects this refresh's inputs.
                SummaryBuildResourcesPrice = .SummaryPrice
                .Refresh()
                ' объем груза
                .SetCargoVolumes(cv)
            End With
            With BuildResPrice
                .Price = SummaryBuildResourcesPrice
                .Refresh()
            End With
            With BuildResPriceArch
                ' The second price line is the sum times 1.15, rounded by CLng; for example, 1000
                ' credits become 1150.
                .Price = CLng(SummaryBuildResourcesPrice * 1.15)
                .Refresh()
            End With

            ' Сформировать список используемости |2
            If Upgrades IsNot Nothing Then
                Dim UpgradesFlags As New Collection
                Dim InvUsed As Boolean = False
                For Each r As user_resource In Upgrades
                    InvUsed = True ' значение по умолчанию
                    If user.UpgradesFlags IsNot Nothing Then
                        For Each f As user_calc_flag In user.UpgradesFlags
                            If f.WareId = r.Ware.Id Then
                                InvUsed = f.UsedOnCalc
                                Exit For
                            End If
                        Next
                    End If

                    UpgradesFlags.Add(New user_calc_flag() With {.UsedOnCalc = InvUsed, .WareId = r.Ware.Id}, r.Ware.Id)
                Next
                user.UpgradesFlags = UpgradesFlags
            End If

            ' Сформировать группу необходимых улучшений для постройки
            Dim SummaryUpgradesPrice As Long = 0
            ' Stored for PriceChanged, which runs later from events without Refresh's local
            ' variables.
            mHasUpgrades = Upgrades IsNot Nothing
            If Upgrades IsNot Nothing Then
                With Me.Upgrades
                    .Station = mStation
                    .ProductPrice = CType(user.UsedUpgradesPrice, ResourceGroup.ProductPrices)
                    .Factor = iFactor
                    .Resources = Upgrades
                    SummaryUpgradesPrice = .SummaryPrice
                    .Refresh()
                    ' объем груза
                    .SetCargoVolumes(cv)
                    .Visible = True
                End With
                With Me.UpgradesPrice
                    .Price = SummaryUpgradesPrice
                    .Refresh()
                    .Visible = True
                End With
                With Me.UpgradesPriceArch
                    .Price = CLng(SummaryUpgradesPrice * 1.15)
                    .Refresh()
                    .Visible = True
                End With
            Else
                ' With no upgrades all three upgrade controls are hidden and SummaryUpgradesPrice
                ' stays 0, so the totals equal the build-resource price.
                Me.Upgrades.Visible = False
                Me.UpgradesPrice.Visible = False
                Me.UpgradesPriceArch.Visible = False
            End If

            ' Цены на постройку
            With Me.TotalPrice
                ' The total is the build-resource sum plus the upgrades sum; for example, 2000 +
                ' 500 gives 2500, and its markup line shows 2875.
                .Price = SummaryBuildResourcesPrice + SummaryUpgradesPrice
                .Refresh()
            End With
            With Me.TotalPriceArch
                .Price = CLng((SummaryBuildResourcesPrice + SummaryUpgradesPrice) * 1.15)
                .Refresh()
            End With

            ' Объем груза
            With Me.Cargos
                .Volumes = cv
                .Refresh()
            End With

            ' Список компонентов
            ComponentsGroup.ComponentsCollection = ComponentsList

            ' The base refresh repaints the control once all child values are set.
            MyBase.Refresh()
        End If
    End Sub

    Private Sub BuildResources_PriceChanged() Handles BuildResources.PriceChanged
        ' Saving the chosen price mode on user means the next Refresh and SetLocalization apply it
        ' again.
        user.UsedBuildResourcesPrice = CType(BuildResources.ProductPrice, user.ProductPrices) : PriceChanged()
    End Sub
    Private Sub Upgrades_PriceChanged() Handles Upgrades.PriceChanged
        user.UsedUpgradesPrice = CType(Upgrades.ProductPrice, user.ProductPrices) : PriceChanged()
    End Sub
    ''' <summary>
    ''' Re-totals only the price labels from the groups' current sums, without fetching the lists or
    ''' rebuilding the flags again, so it is cheaper than Refresh.
    ''' </summary>
    Private Sub PriceChanged()
        Dim BuildResSummPrice As Long = BuildResources.SummaryPrice
        With Me.BuildResPrice
            .Price = BuildResSummPrice
            .Refresh()
        End With
        With Me.BuildResPriceArch
            .Price = CLng(BuildResSummPrice * 1.15)
            .Refresh()
        End With
        ' When the last Refresh found no upgrades, 0 is used instead of reading the hidden group's
        ' sum.
        Dim UpgradesSummPrice As Long = If(mHasUpgrades, Upgrades.SummaryPrice, 0L)
        With Me.UpgradesPrice
            .Price = UpgradesSummPrice
            .Refresh()
        End With
        With Me.UpgradesPriceArch
            .Price = CLng(UpgradesSummPrice * 1.15)
            .Refresh()
        End With
        With Me.TotalPrice
            .Price = BuildResSummPrice + UpgradesSummPrice
            .Refresh()
        End With
        With Me.TotalPriceArch
            .Price = CLng((BuildResSummPrice + UpgradesSummPrice) * 1.15)
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Sets every caption from localized text ids, and also sets each group's resource type and its
    ''' initial price mode from user.
    ''' </summary>
    Public Sub SetLocalization()
        With BuildResources
            ' Заголовок
            .LabelCaption.Text = xr.Localize.Text("[7,37]")
            ' Кредиты (принятое сокращение)
            .CreditName = xr.Localize.Text("[99,10]")
            ' Потребность, кол-во и объем груза
            .LabelAmount.Text = xr.Localize.Text("[7,20]")
            .LabelVolume.Text = xr.Localize.Text("[7,21]")
            ' Стоимость
            .PricesText = New ResourceGroup.PricesCaptionText() With {.User = xr.Localize.Text("[99,11]"), _
                                                                      .Min = xr.Localize.Text("[99,12]"), _
                                                                      .Average = xr.Localize.Text("[99,13]"), _
                                                                      .Max = xr.Localize.Text("[99,14]"), _
                                                                      .OnShipYard = xr.Localize.Text("[99,15]")}
            ' тип ресурса
            .ResourceType = ResourceGroup.WaresType.BuildResources
            ' тип цены
            .ProductPrice = CType(user.UsedBuildResourcesPrice, ResourceGroup.ProductPrices)
            ' непростроенные ресурсы должны быть открыты всегда
            .IsCollapsed = False
        End With
        With BuildResPrice
            .LabelCaption.Text = xr.Localize.Text("[99,16]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With
        With BuildResPriceArch
            .LabelCaption.Text = xr.Localize.Text("[99,18]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With
        With Upgrades
            ' Заголовок
            .LabelCaption.Text = xr.Localize.Text("[7,38]")
            ' Кредиты (принятое сокращение)
            .CreditName = xr.Localize.Text("[99,10]")
            ' Потребность, кол-во и объем груза
            .LabelAmount.Text = xr.Localize.Text("[7,20]")
            .LabelVolume.Text = xr.Localize.Text("[7,21]")
            ' Стоимость
            .PricesText = New ResourceGroup.PricesCaptionText() With {.User = xr.Localize.Text("[99,11]"), _
                                                                      .Min = xr.Localize.Text("[99,12]"), _
                                                                      .Average = xr.Localize.Text("[99,13]"), _
                                                                      .Max = xr.Localize.Text("[99,14]"), _
                                                                      .OnShipYard = xr.Localize.Text("[99,15]")}
            ' тип ресурса
            .ResourceType = ResourceGroup.WaresType.Upgrades
            ' тип цены
            .ProductPrice = CType(user.UsedUpgradesPrice, ResourceGroup.ProductPrices)
            ' непростроенные ресурсы должны быть открыты всегда
            .IsCollapsed = False
        End With
        With UpgradesPrice
            .LabelCaption.Text = xr.Localize.Text("[99,16]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With
        With UpgradesPriceArch
            .LabelCaption.Text = xr.Localize.Text("[99,18]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With
        With TotalPrice
            .LabelCaption.Text = xr.Localize.Text("[99,17]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With
        With TotalPriceArch
            .LabelCaption.Text = xr.Localize.Text("[99,18]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With
        With Cargos
            ' Заголовок
            .LabelCaption.Text = xr.Localize.Text("[7,39]")
            ' Баланс
            .LabelBalance.Text = xr.Localize.Text("[7,21]")
            ' литературы для объема нет
            .LabelVolume.Text = ""
        End With
        With ComponentsGroup
            ' These three captions are literal strings, not looked up through xr.Localize.
            .LabelCaption.Text = "Компоненты"
            .LabelAmount.Text = "Количество"
            .LabelParameter.Text = "Параметры"
        End With
    End Sub

    Private Sub BuildResources_ResourceUsedChanged() Handles BuildResources.ResourceUsedChanged
        ' A change in usage reruns the whole Refresh, so the flag collections and every price and
        ' cargo figure are rebuilt.
        Refresh()
    End Sub
    Private Sub BuildResources_WareSelected(ByVal ware As xr_ware) Handles BuildResources.WareSelected
        ' Passes the selection on unchanged through the page's own event.
        RaiseEvent WareSelected(ware)
    End Sub
    Private Sub Upgrades_ResourceUsedChanged() Handles Upgrades.ResourceUsedChanged
        ' Same as for build resources: any usage change in upgrades rebuilds everything.
        Refresh()
    End Sub
    Private Sub Upgrades_WareSelected(ByVal ware As xr_ware) Handles Upgrades.WareSelected
        RaiseEvent WareSelected(ware)
    End Sub
End Class
