''' <summary>
''' Shows, for one station, its build-resource and upgrade lists with their price totals, a copy of
''' each total raised by 15 percent, and the combined cargo volumes. Setting Station runs Refresh.
''' Refresh asks the station for both lists and rebuilds the per-ware "used on calc" flag
''' collections kept in user. It then fills the two resource groups and pushes their sums into the
''' price labels and their volumes into Cargos. A price change in either group recomputes only the
''' labels through PriceChanged, while toggling a resource's use runs a full Refresh. Ware
''' selections from both groups are re-raised as WareSelected.
''' </summary>
Public Class StationBuildPage

    Private mStation As user_station = Nothing
    ''' <summary>
    ''' Passed to the station's BuildResources and Upgrades calls. Setting ForNewOnly does not
    ''' refresh, so the caller must set Station or call Refresh afterwards for it to take effect.
    ''' </summary>
    Private mNewStagesOnly As Boolean = False
    ''' <summary>
    ''' Set by Refresh. It lets PriceChanged skip Upgrades.SummaryPrice when the Upgrades group is
    ''' hidden and was not filled.
    ''' </summary>
    Private mHasUpgrades As Boolean = False

    Public Event WareSelected(ware As xr_ware)

    Public Sub New()

        ' Этот вызов является обязательным.
        InitializeComponent()

        Font = System.Drawing.SystemFonts.DialogFont

    End Sub

    Public Property Station() As user_station
        Get
            Return mStation
        End Get
        Set(ByVal value As user_station)
            mStation = value
            ' Assigning Nothing leaves the current display as it is, and Refresh does nothing
            ' while the station is Nothing.
            If Not mStation Is Nothing Then Refresh()
        End Set
    End Property

    Public Property ForNewOnly() As Boolean
        Get
            Return mNewStagesOnly
        End Get
        Set(ByVal value As Boolean)
            mNewStagesOnly = value
        End Set
    End Property

    Public Overrides Sub Refresh()

        Dim st As user_station = mStation

        If Not st Is Nothing Then

            ' The same fixed factor of 1 is given to both resource groups.
            Dim BTC As Integer = 1

            Dim Br As Microsoft.VisualBasic.Collection = st.BuildResources(mNewStagesOnly)
            Dim Up As Microsoft.VisualBasic.Collection = st.Upgrades(mNewStagesOnly)

            If Not Br Is Nothing Then
                ' Building a fresh collection drops flags for wares no longer listed, keeps the
                ' saved choice for wares still present, and marks new wares as used. Example: old
                ' flags A=False and C=True with a list of A and B give A=False, B=True, and C is
                ' dropped.
                Dim nBR As New Microsoft.VisualBasic.Collection

                Dim ir As Boolean = False
                For Each res As user_resource In Br
                    ir = True
                    If Not user.BuildResourcesFlags Is Nothing Then
                        For Each Flag As user_calc_flag In user.BuildResourcesFlags
                            If Flag.WareId = res.Ware.Id Then
                                ir = Flag.UsedOnCalc
                                ' Leaves the inner loop at the first flag whose ware id matches,
                                ' so later duplicates in the old collection are ignored.
                                GoTo found
                            End If
                        Next
                    End If
found:
                    ' Keyed by ware id, so Collection.Add throws if the same ware appears twice in
                    ' the list.
                    nBR.Add(New user_calc_flag() With {.UsedOnCalc = ir, .WareId = res.Ware.Id}, res.Ware.Id)
                Next

                user.BuildResourcesFlags = nBR

            End If

            ' One volumes object is shared: both groups add into it through SetCargoVolumes, and
            ' Cargos shows the combined result.
            Dim Cargovolumes As New user_CargoVolumes()

            Dim BuildResSumPrice As Long = 0
            With BuildResources
                .Station = mStation
                .ProductPrice = user.UsedBuildResourcesPrice
                .Factor = BTC
                .Resources = Br
                BuildResSumPrice = .SummaryPrice
                .Refresh()
                .SetCargoVolumes(Cargovolumes)
            End With

            With BuildResPrice
                .Price = BuildResSumPrice
                .Refresh()
            End With

            With BuildResPriceArch
                ' Long times Double gives a Double that is converted back to Long on assignment.
                ' Example: a sum of 1000 shows 1150 here.
                .Price = BuildResSumPrice * 1.15
                .Refresh()
            End With


            If Not Up Is Nothing Then
                Dim nUp As New Microsoft.VisualBasic.Collection

                Dim iu As Boolean = False
                For Each res As user_resource In Up
                    iu = True
                    If Not user.UpgradesFlags Is Nothing Then
                        For Each Flag As user_calc_flag In user.UpgradesFlags
                            If Flag.WareId = res.Ware.Id Then
                                iu = Flag.UsedOnCalc
                                GoTo found2
                            End If
                        Next
                    End If
found2:
                    ' Same merge as for build resources: a saved flag is kept, a new ware defaults
                    ' to used, and a ware that is gone is dropped.
                    nUp.Add(New user_calc_flag() With {.UsedOnCalc = iu, .WareId = res.Ware.Id}, res.Ware.Id)
                Next

                user.UpgradesFlags = nUp
            End If

            ' Up being Nothing is the only case that hides the upgrade controls, and PriceChanged
            ' relies on this flag to match.
            mHasUpgrades = Not Up Is Nothing
            Dim UpgradesSumPrice As Long = 0
            If Not Up Is Nothing Then
                With Upgrades
                    .Station = mStation
                    .ProductPrice = user.UsedUpgradesPrice
                    .Factor = BTC
                    .Resources = Up
                    UpgradesSumPrice = .SummaryPrice
                    .Refresh()
                    .SetCargoVolumes(Cargovolumes)
                    .Visible = True
                End With

                With UpgradesPrice
                    .Price = UpgradesSumPrice
                    .Refresh()
                    .Visible = True
                End With

                With UpgradesPriceArch
                    .Price = UpgradesSumPrice * 1.15
                    .Refresh()
                    .Visible = True
                End With
            Else
                ' With no upgrades, UpgradesSumPrice stays 0, so both totals equal the
                ' build-resource figures.
                Upgrades.Visible = False
                UpgradesPrice.Visible = False
                UpgradesPriceArch.Visible = False
            End If

            With TotalPrice
                .Price = BuildResSumPrice + UpgradesSumPrice
                .Refresh()
            End With

            With TotalPriceArch
                ' The 15 percent is applied to the combined sum, so after rounding this can differ
                ' by one from the two raised labels added together.
                .Price = (BuildResSumPrice + UpgradesSumPrice) * 1.15
                .Refresh()
            End With

            With Cargos
                .Volumes = Cargovolumes
                .Refresh()
            End With

            MyBase.Refresh()

        End If

    End Sub

#Region "Buildresources events"

    Private Sub BuildResources_PriceChanged() Handles BuildResources.PriceChanged
        ' Stores the group's chosen price in user, so the next Refresh applies it again through
        ' ProductPrice.
        user.UsedBuildResourcesPrice = BuildResources.ProductPrice
        PriceChanged()
    End Sub

#End Region

#Region "Upgrades events"

    Private Sub Upgrades_PriceChanged() Handles Upgrades.PriceChanged
        user.UsedUpgradesPrice = Upgrades.ProductPrice
        ' Same as for build resources, stored separately so each group keeps its own price choice.
        PriceChanged()
    End Sub

#End Region

#Region "Price Changed"

    ''' <summary>
    ''' Recomputes only the six price labels from the groups' current sums; lists, flags and cargo
    ''' volumes are left as the last Refresh set them.
    ''' </summary>
    Private Sub PriceChanged()

        'Update building resources price
        Dim BRP As Long = BuildResources.SummaryPrice
        With BuildResPrice
            .Price = BRP
            .Refresh()
        End With
        With BuildResPriceArch
            .Price = BRP * 1.15
            .Refresh()
        End With

        'Update upgrades price
        Dim UpgBrP As Long = If(mHasUpgrades, Upgrades.SummaryPrice, 0)
        With UpgradesPrice
            .Price = UpgBrP
            .Refresh()
        End With
        With UpgradesPriceArch
            .Price = UpgBrP * 1.15
            .Refresh()
        End With

        'Update total price
        With TotalPrice
            .Price = BRP + UpgBrP
            .Refresh()
        End With
        With TotalPriceArch
            .Price = (BRP + UpgBrP) * 1.15
            .Refresh()
        End With
    End Sub

#End Region

    Public Sub SetLocalization()

        With BuildResources
            .LabelCaption.Text = xr.Localize.Text("[7,37]")
            .CreditName = xr.Localize.Text("[99,10]")
            .LabelAmount.Text = xr.Localize.Text("[7,20]")
            .LabelVolume.Text = xr.Localize.Text("[7,21]")
            .PricesText = New ResourceGroup.PricesCaptionText() With {.User = xr.Localize.Text("[99,11]"), .Min = xr.Localize.Text("[99,12]"), .Average = xr.Localize.Text("[99,13]"), .Max = xr.Localize.Text("[99,14]"), .OnShipYard = xr.Localize.Text("[99,15]")}
            .ResourceType = ResourceGroup.WaresType.BuildResources
            ' Gives the group the stored price choice before any station is shown, so the first
            ' Refresh and the captions agree.
            .ProductPrice = user.UsedBuildResourcesPrice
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
            .LabelCaption.Text = xr.Localize.Text("[7,38]")
            .CreditName = xr.Localize.Text("[99,10]")
            .LabelAmount.Text = xr.Localize.Text("[7,20]")
            .LabelVolume.Text = xr.Localize.Text("[7,21]")
            .PricesText = New ResourceGroup.PricesCaptionText() With {.User = xr.Localize.Text("[99,11]"), .Min = xr.Localize.Text("[99,12]"), .Average = xr.Localize.Text("[99,13]"), .Max = xr.Localize.Text("[99,14]"), .OnShipYard = xr.Localize.Text("[99,15]")}
            .ResourceType = ResourceGroup.WaresType.Upgrades
            .ProductPrice = user.UsedUpgradesPrice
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
            .LabelCaption.Text = xr.Localize.Text("[7,39]")
            .LabelBalance.Text = xr.Localize.Text("[7,21]")
            ' The cargo volume caption is left blank here; the balance label reuses the volume
            ' text key.
            .LabelVolume.Text = ""
        End With

    End Sub

    Private Sub BuildResources_ResourceUsedChanged() Handles BuildResources.ResourceUsedChanged
        ' Whether a resource is used changes sums and cargo volumes, so the whole page is rebuilt,
        ' not just the prices.
        Refresh()
    End Sub

    Private Sub BuildResources_WareSelected(ware As xr_ware) Handles BuildResources.WareSelected
        ' Both groups report selections through the page's single WareSelected event, so listeners
        ' do not need to know which list the ware came from.
        RaiseEvent WareSelected(ware)
    End Sub

    Private Sub Upgrades_ResourceUsedChanged() Handles Upgrades.ResourceUsedChanged
        Refresh()
    End Sub

    Private Sub Upgrades_WareSelected(ware As xr_ware) Handles Upgrades.WareSelected
        RaiseEvent WareSelected(ware)
    End Sub

End Class
