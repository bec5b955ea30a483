''' <summary>
''' Stations and complexes as a user makes them in the main window: build, balance, save, close,
''' load, and the price and ships loading dialogs of their pages.
''' </summary>
Public Class ComplexTests
    ''' <summary>
    ''' Builder ids are used as keys into xr.Builders, while Build picks the builder in the combo by
    ''' its Name.
    ''' </summary>
    Private Const Alpha As String = "units_size_xl_builder_ship_alpha_macro"
    Private Const Beta As String = "units_size_xl_builder_ship_beta_macro"

    ''' <summary>
    ''' xUnit makes a new instance for each test, so this runs before every test. Each test
    ''' therefore starts on the first tab with a newly created complex selected, and Build adds its
    ''' stations to that complex.
    ''' </summary>
    Public Sub New()
        Program.Start()
        Main.TabMain.SelectedIndex = 0
        Main.Button_NewComplex.PerformClick()
    End Sub

    ''' <summary>Picks builder and station on the station page, sets the stages and accepts.</summary>
    Private Function Build(builderId As String, stationId As String, allStages As Boolean) As user_station
        ' Tab 1 holds the builder and station combos.
        Main.TabMain.SelectedIndex = 1
        Main.ComboBox_Builders.SelectedItem = xr.Builders(builderId).Name
        ' Clearing the selection first means the next assignment is always a change, so the
        ' combo's change event fires even if this station was already picked.
        Main.ComboBox_Station.SelectedIndex = -1
        ' The combo lists localized names, so the id is turned into its name through
        ' Station_GetById and Get_Lang.
        Main.ComboBox_Station.SelectedItem = xr.Get_Lang(user.Station_GetById(stationId).Name)
        ' True ticks every stage, and False ticks only stage A1. The first test shows that this
        ' choice changes the station's output.
        If allStages Then Main.Button_StagesAll.PerformClick() Else Main.Button_StageA1.PerformClick()
        ' The key is read before Accept and is then used to find the accepted station in the
        ' complex.
        Dim key As String = Main.SelectedStation.Key
        Main.Button_Accept.PerformClick()
        Main.TabMain.SelectedIndex = 0
        ' Returns the station object held by the complex, so callers can select it in ComplexTree
        ' or change it directly.
        Return Main.SelectedComplex.Station(key)
    End Function

    ''' <summary>Runs the dialog's buttons once the modal dialog is up.</summary>
    Private Sub WhenShown(action As Action)
        ' A modal dialog blocks the test inside ShowDialog. The action is therefore put on a
        ' WinForms timer that ticks on the dialog's message loop after 200 ms, and the timer stops
        ' itself so the action runs once.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   action()
                               End Sub
        ' This must run before the click that opens the dialog, because that click returns only
        ' after the dialog closes.
        timer.Start()
    End Sub

    <Fact>
    Public Sub Station_BuiltFromBuilderAndStages_GivesItsProductionBalance()
        Main.TabMain.SelectedIndex = 1
        Main.ComboBox_Builders.SelectedItem = xr.Builders(Alpha).Name
        Main.ComboBox_Station.SelectedIndex = -1
        Main.ComboBox_Station.SelectedItem = xr.Get_Lang(user.Station_GetById("station_metals_macro").Name)
        Main.Button_StageA1.PerformClick()
        ' With only stage A1 ticked and nothing accepted yet, the station page's own balance gives
        ' 2160 refined metals over a period of 3600.
        Assert.Equal(2160.0, Main.SelectedStation.Balance_New(3600)("refinedmetals").Debit)

        ' Build reselects the same builder and station with all stages and accepts it into the
        ' complex.
        Dim smeltery = Build(Alpha, "station_metals_macro", True)
        Assert.Same(Main.SelectedComplex, smeltery.Complex)
        ' Production is listed as Debit and consumption as a negative Credit. With all stages,
        ' refined metals rise from 2160 to 3760 and silicon wafers appear, while energy cells, ore
        ' and silicon are consumed.
        Dim balance = Main.SelectedComplex.Balance_New(3600)
        Assert.Equal(3760.0, balance("refinedmetals").Debit)
        Assert.Equal(1400.0, balance("siliconwafers").Debit)
        Assert.Equal(-6360.0, balance("energycells").Credit)
        Assert.Equal(-4480.0, balance("ore").Credit)
        Assert.Equal(-2400.0, balance("silicon").Credit)
    End Sub

    <Fact>
    Public Sub ComplexTreeBalanceComponentAndOffers_ShowInTheirPanels()
        ' Mono parents a control's window only if it is made after its parent's.
        Dim parentOf = Function(c As Control) CType(GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI").GetMethod("GetParent",
            Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {c.Handle, False}), IntPtr)
        Build(Alpha, "station_metals_macro", True)
        Main.ComplexTree.SelectedItem = Main.SelectedComplex
        ' The check covers the complex page panels and the station panels filled by the selection.
        ' A native parent that differs from the managed Parent's handle means the control's window
        ' was created too early.
        For Each c As Control In {Main.ComplexTree, Main.ComplexBalance.Economies, Main.ComplexBalance.Products, Main.ComplexBalance.TotalPrice, Main.ComponentProduction, Main.StationProduction.OffersGroup_Buy}
            ' Reading Handle creates the native window if it does not exist yet.
            Assert.Equal(c.Parent.Handle, parentOf(c))
        Next
    End Sub

    <Fact>
    Public Sub Station_CopyPasteAndCut_KeepTheComplexAndItsTotals()
        Dim plant = Build(Alpha, "station_energy_macro", False)
        Main.ComplexTree.SelectedItem = Main.SelectedComplex
        ' This is the total price with one plant. Cut and paste below must bring the total back to
        ' this value.
        Dim total As Long = Main.ComplexBalance.TotalPrice.Price
        Main.ComplexTree.SelectedItem = plant
        ' Copy and then Paste adds a copy of the plant to the same complex, giving two stations.
        Main.Button_Copy.PerformClick()
        Main.Button_Paste.PerformClick()
        Assert.Equal(2, Main.SelectedComplex.Stations.Count)
        Main.ComplexTree.SelectedItem = Main.SelectedComplex
        ' The plant is reselected through the complex so that Cut acts on the original plant and
        ' not on the pasted copy.
        Main.ComplexTree.SelectedItem = plant
        Main.Button_Cut.PerformClick()
        Assert.Equal(1, Main.SelectedComplex.Stations.Count)
        ' The cut plant can no longer be found by its key, and the copy, which has a different
        ' key, remains.
        Assert.Null(Main.SelectedComplex.Station(plant.Key))
        Main.ComplexTree.SelectedItem = Main.SelectedComplex
        Assert.Equal(total, Main.ComplexBalance.TotalPrice.Price)
        ' Cut keeps the station for pasting, so Paste adds it back.
        Main.Button_Paste.PerformClick()
        Assert.Equal(2, Main.SelectedComplex.Stations.Count)
    End Sub

    <Fact>
    Public Sub Complex_LastStationCut_LeavesNoResources()
        Dim smeltery = Build(Alpha, "station_metals_macro", False)
        Assert.NotNull(Main.SelectedComplex.Resources)
        Main.ComplexTree.SelectedItem = smeltery
        Main.Button_Cut.PerformClick()
        ' Cutting the last station sets Resources to Nothing rather than leaving an empty list.
        Assert.Null(Main.SelectedComplex.Resources)
    End Sub

    <Fact>
    Public Sub NewStationButton_OpensANewStationToAdd()
        Dim plant = Build(Alpha, "station_energy_macro", False)
        Main.ComplexTree.SelectedItem = plant
        ' New Station opens a new station on the station page, so its key differs from the
        ' selected plant's.
        Main.Button_Station_New.PerformClick()
        Assert.NotEqual(plant.Key, Main.SelectedStation.Key)
        ' In this mode Accept shows the text of localization key [3,33].
        Assert.Equal(xr.Localize.Text("[3,33]"), Main.Button_Accept.Text)
        Main.Button_Accept.PerformClick()
        ' Accepting adds the new station beside the plant.
        Assert.Equal(2, Main.SelectedComplex.Stations.Count)
    End Sub

    <Fact>
    Public Sub StationRenamedOnItsBalancePage_RenamesItsTreeRow()
        Dim plant = Build(Alpha, "station_energy_macro", False)
        Main.ComplexTree.SelectedItem = plant
        Dim box = Main.StationBalance.StationName.TextName
        ' Each station's row is a StationGroup named "station_" plus the station key. Find with
        ' True searches all nested controls.
        Dim row = CType(Main.ComplexTree.Controls.Find("station_" & plant.Key, True)(0), StationGroup)
        ' The first name after a build reaches the row anyway, while the row is still to be drawn.
        For Each name As String In {"Helios", "Helios Alpha"}
            box.Text = name
            ' OnKeyDown is protected, so it is invoked by reflection to send Enter as if typed,
            ' which commits the name to the row.
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {New KeyEventArgs(Keys.Enter)})
            Assert.Equal(name, row.LabelStation.Text)
        Next
    End Sub

    <Fact>
    Public Sub SecondaryResourceUnticked_GivesNoSecondaryBonus()
        Dim farm = Build(Beta, "station_food_macro", True)
        ' SecondaryUsed is indexed by ware id.
        farm.SecondaryUsed("ice") = True
        Dim used = farm.Balance_New(3600)("foodrations").Debit
        farm.SecondaryUsed("ice") = False
        ' Unticking ice lowers food rations by exactly 1500 over a period of 3600 for this fully
        ' built farm.
        Assert.Equal(used - 1500.0, farm.Balance_New(3600)("foodrations").Debit)
    End Sub

    <Fact>
    Public Sub Station_OnAUserBuildSpot_IsCutAndPastedWithoutTheSpot()
        Dim plant = Build(Alpha, "station_energy_macro", False)
        ' Item(1) takes the first cluster, sector and zone of the standard galaxy.
        Dim zone As xr_universe_zone = xr.StandartGalaxy.Clusters.Item(1).Sectors.Item(1).Zones.Item(1)
        ' The key follows the zone's spot count, and & binds looser than +, so with 3 spots the
        ' key is buildcon4. NotDefault = 1 marks the spot as user-made.
        Dim spot As New xr_universe_buildcon With {.Key = "buildcon" & zone.Buildcons.Count + 1, .NotDefault = 1, .Zone = zone,
            .Position = New xr_universe_position}
        zone.Buildcons.Add(spot, spot.Key)
        plant.Buildcon = spot
        Main.ComplexTree.SelectedItem = plant
        ' Cutting the station also removes its user spot from the zone.
        Main.Button_Cut.PerformClick()
        Assert.Equal(0, Main.SelectedComplex.Stations.Count)
        Assert.False(zone.Buildcons.Contains(spot.Key))
        Main.Button_Paste.PerformClick()
        ' The pasted station comes back with Buildcon set to Nothing.
        Assert.Null(CType(Main.SelectedComplex.Stations(1), user_station).Buildcon)
    End Sub

    <Fact>
    Public Sub Complex_SavedClosedAndLoaded_KeepsStationsStagesBuildSpotPricesAndOffers()
        Dim smeltery = Build(Alpha, "station_metals_macro", True)
        Dim plant = Build(Alpha, "station_energy_macro", False)
        Build(Beta, "station_food_macro", False)
        Dim zone As xr_universe_zone = xr.StandartGalaxy.Clusters.Item(1).Sectors.Item(1).Zones.Item(1)
        Dim spot As New xr_universe_buildcon With {.Key = "buildcon" & zone.Buildcons.Count + 1, .NotDefault = 1, .Zone = zone,
            .Position = New xr_universe_position With {.X = 1250.5, .Y = -300, .Z = 42000}}
        zone.Buildcons.Add(spot, spot.Key)
        plant.Buildcon = spot
        ' Prices and offers are set directly on the station so the save and load round trip can be
        ' checked. The fourth Offers.Add argument comes back as Desired on a buy offer.
        smeltery.Price_Sell("refinedmetals") = 200
        smeltery.Price_Buy("ore") = 55
        smeltery.Offers.Add("refinedmetals", 190.5, 300, 0, "")
        smeltery.Offers.Add("ore", 52.25, 10, 500, "")
        Dim complex = Main.SelectedComplex
        ' A new GUID file name in the temp folder keeps runs from reusing an earlier file.
        complex.FilePath = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString & ".xml")
        complex.IsChanged = True
        Main.Button_SaveComplex.PerformClick()
        ' IsChanged is set before each save, and the assertion shows that saving clears it. After
        ' the second save, a backup exists beside the file, named with the text of key [1001,10]
        ' followed by the file name.
        complex.IsChanged = True
        Main.Button_SaveComplex.PerformClick()
        Assert.False(complex.IsChanged)
        Dim backup = IO.Path.Combine(IO.Path.GetTempPath(), xr.Localize.Text("[1001,10]") & IO.Path.GetFileName(complex.FilePath))
        Assert.True(IO.File.Exists(backup))
        Dim count As Integer = Main.Combo_Complex.Items.Count
        Main.Button_CloseComplex.PerformClick()
        ' Closing removes the complex from Combo_Complex.
        Assert.Equal(count - 1, Main.Combo_Complex.Items.Count)
        ' With the spot gone from the zone, the loaded spot and its position must come from the
        ' file, and loading still ties it to the same zone object.
        zone.Buildcons.Remove(spot.Key)

        Dim loaded As New user_complex With {.FilePath = complex.FilePath}
        ' Complex_Load fills the given complex from its FilePath and reports an OperationStatus.
        Assert.Equal(user.OperationStatus.Succesful, user.Complex_Load(loaded))
        Dim ids = loaded.Stations.Cast(Of user_station).Select(Function(s) s.Id).ToList
        ' Stations come back in the order they were built.
        Assert.Equal({"station_metals_macro", "station_energy_macro", "station_food_macro"}, ids)
        Dim smeltery2 As user_station = loaded.Stations(1), plant2 As user_station = loaded.Stations(2)
        ' A station indexed by sequence letter and then by one-based stage number gives that
        ' stage. The smeltery had all stages ticked, while the plant had only A1.
        Assert.True(smeltery2("B")(2).Used)
        Assert.False(plant2("A")(2).Used)
        Assert.Equal(42000.0, plant2.Buildcon.Position.Z)
        Assert.Equal(1250.5, plant2.Buildcon.Position.X)
        Assert.Same(zone, plant2.Buildcon.Zone)
        Assert.Equal(1, plant2.Buildcon.NotDefault)
        Assert.Equal(200L, smeltery2.Price_Sell("refinedmetals"))
        Assert.Equal(55L, smeltery2.Price_Buy("ore"))
        Assert.Equal(190.5F, smeltery2.Offers.Sell()("refinedmetals").Price)
        Assert.Equal(500L, smeltery2.Offers.Buy()("ore").Desired)
        ' Each ware is compared on its Debit plus Credit, so the check holds even if the split
        ' between them differs after loading.
        Dim before = complex.Balance_New(3600), after = loaded.Balance_New(3600)
        Assert.Equal(before.Count, after.Count)
        For Each item As user_balance_item In before
            Assert.Equal(item.Debit + item.Credit, after(item.Ware.Id).Debit + after(item.Ware.Id).Credit)
        Next
    End Sub

    <Fact>
    Public Sub ComplexBalance_WithAllFabrics_CountsAStoppedFabric()
        Dim smeltery = Build(Alpha, "station_metals_macro", True)
        Main.ComplexTree.SelectedItem = smeltery
        ' The smeltery opens on the station page, where its fabrics are changed before Accept.
        Main.Button_Station_Property.PerformClick()
        Main.SelectedStation("B")(2).Fabrics(1).State = user_fabric.ProductionState.Stopping
        ' HasChanged is set by hand because the fabric state was changed in code rather than
        ' through the page's controls.
        Main.SelectedStation.HasChanged = True
        Main.Button_Accept.PerformClick()
        Main.TabMain.SelectedIndex = 0
        Main.ComplexTree.SelectedItem = Main.SelectedComplex

        ' With the box unticked, both the panel and Balance_New(3600, True) leave out the stopped
        ' wafer fabric. With the box ticked, both count it at 1400, so the second argument is the
        ' opposite of the box.
        Main.Check_AllFabrics_Complex.Checked = False
        Assert.False(Main.ComplexBalance.Economies.Balance.Contains("siliconwafers"))
        Assert.False(Main.SelectedComplex.Balance_New(3600, True).Contains("siliconwafers"))
        Main.Check_AllFabrics_Complex.Checked = True
        Assert.Equal(1400.0, Main.ComplexBalance.Economies.Balance("siliconwafers").Debit)
        Assert.Equal(1400.0, Main.SelectedComplex.Balance_New(3600, False)("siliconwafers").Debit)
        ' The box is unticked again so that later tests start from that state.
        Main.Check_AllFabrics_Complex.Checked = False
    End Sub

    <Fact>
    Public Sub ComplexBalance_OwnPeriodFromTheTimeDialog_ScalesTheBalance()
        Build(Alpha, "station_metals_macro", True)
        Main.ComplexTree.SelectedItem = Main.SelectedComplex
        ' The user's own period, 36000, is what the dialog label shows when it opens.
        user_interface.UserTime = 36000
        Dim dialog = XRB.My.MyProject.Forms.Form_Time, label As String = Nothing
        WhenShown(Sub()
                      label = dialog.Label_Time.Text
                      ' As the next assertions show, track position 2 gives a period of 7200,
                      ' which doubles refined metals from 3760 to 7520.
                      dialog.Track_Time.Value = 2
                      dialog.Button_Apply.PerformClick()
                  End Sub)
        ' This click blocks in the modal dialog until the timer's action presses Apply.
        Main.ComplexBalance.TimeSelector.Button_Time.PerformClick()
        Assert.Equal(xr.Localize.Text("[2,30]: ") & user.FormatTime(36000), label)
        Assert.Equal(7200, Main.ComplexBalance.TimeSelector.CurrentTime)
        Assert.Equal(7520.0, Main.ComplexBalance.Economies.Balance("refinedmetals").Debit)
        ' The selector is moved back to a listed period for later tests.
        Main.ComplexBalance.TimeSelector.ComboTimes.SelectedIndex = 1
    End Sub

    <Fact>
    Public Sub WarePrice_SetAndResetFromTheStationPage_LeavesTheOtherPriceAndSumsTheGroup()
        Dim smeltery = Build(Alpha, "station_metals_macro", True)
        ' Ore is a resource of the smeltery. A sell price is set on it so the test can check that
        ' resetting the buy price leaves the sell price alone.
        smeltery.Price_Sell("ore") = 58
        Main.ComplexTree.SelectedItem = smeltery
        ' Each resource row is named "resource_" plus the ware id.
        Dim row = Main.StationBalance.Controls.Find("resource_ore", True)(0)
        ' LabelPrice_Click is private, so it is invoked by reflection. The call opens the modal
        ' price dialog for the ore row.
        Dim click = Sub() row.GetType().GetMethod("LabelPrice_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(row, {row, EventArgs.Empty})
        Dim dialog = XRB.My.MyProject.Forms.Form_WarePrice
        WhenShown(Sub()
                      ' For a resource row the track bar sets the buy price, here 57.
                      dialog.TrackBar_Price.Value = 57
                      dialog.Button_Apply.PerformClick()
                  End Sub)
        click()
        Assert.Equal(57L, smeltery.Price_Buy("ore"))
        WhenShown(Sub()
                      ' Reset followed by Apply stores the ware's average price, as the CLng
                      ' comparison below checks.
                      dialog.Button_Reset.PerformClick()
                      dialog.Button_Apply.PerformClick()
                  End Sub)
        click()
        Assert.Equal(CLng(xr.Wares("ore").Price.Average), smeltery.Price_Buy("ore"))
        Assert.Equal(58L, smeltery.Price_Sell("ore"))
        Dim group = Main.StationBalance.Resources
        ' The group's summary price equals the sum of its ResourceItem prices after the change.
        Assert.Equal(group.Controls.OfType(Of ResourceItem).Sum(Function(r) r.Price), group.SummaryPrice)
    End Sub

    <Fact>
    Public Sub ShipsLoading_TableForAStationWithoutUpgrades()
        Dim plant = Build(Alpha, "station_energy_macro", True)
        Using dialog As New Form_Building With {.station = plant}
            ' SetTable fills the flag lists kept in user. For this plant the upgrade list stays
            ' empty and the build resource list does not.
            dialog.SetTable()
            Assert.Equal(0, user.UpgradesFlags.Count)
            Assert.True(user.BuildResourcesFlags.Count > 0)
        End Using
    End Sub

    <Fact>
    Public Sub ShipsLoading_BuildResourcesSwitchedOff_LeaveNoShipToAdd()
        Dim plant = Build(Alpha, "station_energy_macro", True)
        Using dialog As New Form_Building With {.station = plant}
            dialog.SetTable()
            Assert.True(dialog.ComboShips.Items.Count > 0)
            Try
                ' These flags live in user and outlast the dialog, so the Finally block turns them
                ' back on for later tests.
                For Each flag As user_calc_flag In user.BuildResourcesFlags
                    flag.UsedOnCalc = False
                Next
                dialog.SetTable()
                ' With no build resource counted, no ship is offered. The add handler must then
                ' add no ship panel and must not throw.
                Assert.Equal(0, dialog.ComboShips.Items.Count)
                dialog.GetType().GetMethod("ButtonShipAdd_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dialog, {dialog.Button_ShipAdd, EventArgs.Empty})
                Assert.Equal(0, dialog.PanelShips.Controls.Count)
            Finally
                For Each flag As user_calc_flag In user.BuildResourcesFlags
                    flag.UsedOnCalc = True
                Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Station_WithABuildSpotPastedBesideOneWithout_IsAdded()
        Build(Alpha, "station_energy_macro", False)
        Dim plant = Build(Alpha, "station_energy_macro", False)
        Dim zone As xr_universe_zone = xr.StandartGalaxy.Clusters.Item(1).Sectors.Item(1).Zones.Item(1)
        Dim spot As New xr_universe_buildcon With {.Key = "buildcon" & zone.Buildcons.Count + 1, .NotDefault = 1, .Zone = zone,
            .Position = New xr_universe_position}
        zone.Buildcons.Add(spot, spot.Key)
        Try
            plant.Buildcon = spot
            Main.ComplexTree.SelectedItem = plant
            Main.Button_Copy.PerformClick()
            Main.Button_Paste.PerformClick()
            ' The plant with a user spot is still pasted beside the one without a spot, giving
            ' three stations.
            Assert.Equal(3, Main.SelectedComplex.Stations.Count)
        Finally
            ' The spot is removed in Finally so the standard galaxy is unchanged for later tests.
            zone.Buildcons.Remove(spot.Key)
        End Try
    End Sub

    <Fact>
    Public Sub Station_WithItsConsumersStopped_KeepsTheProductAndTheAllFabricsNeed()
        Dim farm = Build(Beta, "station_food_macro", True)
        farm("A")(2).Fabrics(1).State = user_fabric.ProductionState.Stopping
        farm("B")(1).Fabrics(1).State = user_fabric.ProductionState.Stopping
        ' Initialize recomputes the station after the fabric states were set directly.
        farm.Initialize()
        ' Although the stages that use water are stopped, water stays a product at 60 and a
        ' resource at -60.
        Assert.Equal(60.0, CDbl(farm.Products(True)("water").Amount))
        Assert.Equal(-60.0, CDbl(farm.Resources(False)("water").Amount))
    End Sub

    <Fact>
    Public Sub PriceGroup_SetFromCode_ShowsThatPrice()
        Main.ComplexTree.SelectedItem = Build(Alpha, "station_metals_macro", False)
        Dim group As ResourceGroup = Main.StationBalance.Products
        ' Setting ProductPrice in code must update ComboPrice to the localized text for Max.
        ' Average is put back afterwards.
        group.ProductPrice = ResourceGroup.ProductPrices.Max
        Assert.Equal(xr.Localize.Text("[99,14]"), group.ComboPrice.Text)
        group.ProductPrice = ResourceGroup.ProductPrices.Average
    End Sub

    <Fact>
    Public Sub StorageReserve_OfAFractionOfAnHour_ShowsWholeMinutes()
        Dim item As New StoragesReserveItem
        ' 1.2 hours is 1 h 12 min, because 0.2 × 60 = 12, so the label shows 01:12:00.
        item.SetValues(1000, 1.2)
        Assert.Equal("01:12:00", item.LabelReserve.Text)
    End Sub

    <Fact>
    Public Sub ProductPicked_InTheStationTree_StaysPickedWhenTheFabricStopsAndStarts()
        Dim stage = Build(Alpha, "station_metals_macro", False)("A")(1)
        Dim fabricModule As xr_component = Nothing
        ' The loop keeps the last production component of stage A1 in the station definition.
        For Each component As xr_component In user.Station_GetById(stage.Sequence.Station.Id)("A")(1).Components
            If component.ComponentClass = "production" Then fabricModule = component
        Next
        ' No module in the stand-in game makes two wares, so this one makes water too for the test.
        fabricModule.Productions.Add(xr.Wares("water").Productions(1), "water")
        Try
            ' The row is built directly, and index 1 picks its second product.
            Dim row As New StationTree_Component With {.Stage = stage, .Component = fabricModule, .Enabled = True}
            row.ComboProducts.SelectedIndex = 1
            ' Stopping and then restarting the fabric must not move the combo away from the picked
            ' product, and SelectedProduct must stay the same object as the combo's item.
            stage.Fabric(fabricModule.Connection).State = user_fabric.ProductionState.Stopping
            stage.Fabric(fabricModule.Connection).State = user_fabric.ProductionState.Producing
            Assert.Equal(1, row.ComboProducts.SelectedIndex)
            Assert.Same(row.ComboProducts.SelectedItem, row.SelectedProduct)
        Finally
            ' The added production is removed by its key so that the shared definition is
            ' unchanged for other tests.
            fabricModule.Productions.Remove("water")
        End Try
    End Sub
End Class
