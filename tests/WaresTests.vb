Imports System.Drawing
Imports System.Reflection

''' <summary>Wares page, ware map, skills, settings and window pictures, run from the main window.</summary>
Public Class WaresTests
    Public Sub New()
        Program.Start()
    End Sub

    Private Shared Sub Raise(c As Control, method As String, e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Private Shared Sub Click(c As Control, Optional at As Point = Nothing)
        Raise(c, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, at.X, at.Y, 0))
    End Sub

    Private Shared Function Depot(galaxy As xr_universe_galaxy) As xr_universe_npc_station
        Return galaxy.Clusters("Cluster01_connection")("Sector01_connection")("Zone01_connection").NPC_Stations(1)
    End Function

    <Fact>
    Public Sub WaresPage_ShowsBothMethodsStationAndProducts_AndProductLinkSelectsItOnce()
        Main.TabMain.SelectedIndex = 2
        Main.WaresList.SelectedItem = xr.Wares("ore")
        Main.WaresList.SelectedItem = xr.Wares("refinedmetals")
        Dim page As Control.ControlCollection = Main.WarePage.Controls
        Dim alt As WareMethodGroup = page.OfType(Of WareMethodGroup)().Single(Function(g) g.Method.Method = "alt")
        Assert.Equal(2, page.OfType(Of WareMethodGroup)().Count())
        Assert.Equal(3, alt.Controls.OfType(Of WareMethodItem)().Count())
        Assert.Equal("Smeltery", page.OfType(Of WareStationGroup)().Single().Controls.OfType(Of WareStationItem)().Single().LabelCaption.Text)
        Dim products As Control.ControlCollection = page.OfType(Of WareResourceGroup)().Single().Controls
        Assert.Equal({"hullplates", "microchips"}, products.OfType(Of Label)().Where(Function(l) l.Tag IsNot Nothing).Select(Function(l) CStr(l.Tag)).OrderBy(Function(t) t))

        Dim changes As Integer = 0
        Dim counter As WareList.SelectedChangedEventHandler = Sub(w) changes += 1
        AddHandler Main.WaresList.SelectedChanged, counter
        Click(products("ware_product_hullplates"))
        RemoveHandler Main.WaresList.SelectedChanged, counter
        Assert.Equal("hullplates", Main.WaresList.SelectedItem.Id)
        Assert.Equal(1, changes)
    End Sub

    <Fact>
    Public Sub WareMap_DrillsToSector_WhereTheNpcDepotSuppliesEnergy()
        Main.TabMain.SelectedIndex = 2
        Main.Tab_Ware.SelectedIndex = 1
        Main.WaresList.SelectedItem = xr.Wares("energycells")
        For i = 1 To 3
            If Main.Button_MapWare_Back.Enabled Then Main.Button_MapWare_Back.PerformClick()
        Next
        Dim objects As FieldInfo = GetType(Form_Main).GetField("WareMap_Objects", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim mapScale As FieldInfo = GetType(Form_Main).GetField("Map_UserScale", BindingFlags.NonPublic Or BindingFlags.Instance)
        mapScale.SetValue(Main, 3.0F)
        For Each key In {"Cluster01_connection", "Sector01_connection"}
            Dim target As map_object = CType(objects.GetValue(Main), Collection).Cast(Of map_object)().First(Function(o) o.Tag.Key = key)
            Click(Main.Panel_UniverseWare, New Point(target.CursorRect.X + 3, target.CursorRect.Y + 3))
        Next
        ' The drill-down resets the ware map's view, not the universe map's.
        Assert.Equal(3.0F, mapScale.GetValue(Main))
        mapScale.SetValue(Main, 1.7F)
        Dim sector As xr_universe_sector = Main.SelectedUniverse.Galaxy.Clusters("Cluster01_connection")("Sector01_connection")
        Assert.Equal(xr.Get_Lang(sector.Cluster.Name), Main.Button_MapWare_Back.Text)
        Assert.NotEmpty(CType(objects.GetValue(Main), Collection).Cast(Of map_object)().Single(Function(o) o.Tag.Key = "Zone01_connection").Name)
        ' 150 cells a minute, less 2% for the sector's sunlight 0.8; the user's complex is counted too.
        Dim balance As user_balance_item = user.Sector_Balance(sector, 3600, True, True, False)("energycells")
        Assert.Equal(8820.0, balance.Debit, 3)
        Assert.Equal(0.0, balance.Credit, 3)
    End Sub

    <Fact>
    Public Sub SkillStar_SetsTheSpecialistsSkill_AndRaisesProduction()
        Dim station As user_station = user.Station_New("station_metals_macro")
        Dim metallurgist As user_specialist = station.Specialist("metallurgist")
        metallurgist.Used = True
        Assert.Equal(2544.0, station.Balance_New(3600)("refinedmetals").Debit, 3)
        Dim row As New Skill With {.bo = "science"}
        row.Specialist = metallurgist
        Click(row.PictureStar_5)
        Assert.Equal(5, metallurgist.SkillValue("science"))
        Assert.Equal(0.78F, metallurgist.SkillsFactor(), 3)
        ' 90 per cycle times 1 + 30% x 0.78 gives 111 per 150 s.
        Assert.Equal(2664.0, station.Balance_New(3600)("refinedmetals").Debit, 3)
    End Sub

    <Fact>
    Public Sub Settings_OfferTheLanguagesFound_AndCtrlAltLWritesTheTemplate()
        Using settings As New Form_Settings
            settings.Show()
            Assert.Equal({"Russian"}, settings.Combo_Soft.Items.Cast(Of localization_file)().Select(Function(f) f.Name))
            Assert.Equal({"English"}, settings.Combo_Game.Items.Cast(Of localization_file)().Select(Function(f) f.Name))
            Assert.Equal(CInt(GetSetting("XRB", "Localization", "Game")), settings.Combo_Game.SelectedItem.Id)
        End Using
        Dim template As String = IO.Path.Combine(GetSetting("XRB", "Folders", "GamePath"), "XRB2-L000.xml")
        Try
            Raise(Main, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.Alt Or Keys.L))
            Assert.Contains("<language id=""7""", IO.File.ReadAllText(template))
        Finally
            IO.File.Delete(template)
        End Try
    End Sub

    Private Shared Function CopiesPicture(window As Form, over As Control) As Boolean
        Clipboard.Clear()
        Cursor.Position = over.PointToScreen(New Point(over.Width \ 2, over.Height \ 2))
        Raise(window, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.C))
        Return Clipboard.ContainsImage()
    End Function

    <Fact>
    Public Sub CtrlC_PutsAPictureOfTheWindowOnTheClipboard()
        Main.TabMain.SelectedIndex = 2
        Assert.True(CopiesPicture(Main, Main.WaresList))
        Using window As New Form_Station With {.Station = Depot(Main.SelectedUniverse.Galaxy)}
            window.Show()
            Assert.True(CopiesPicture(window, window.Panel_Production))
        End Using
        Using window As New Form_Balance With {.UniverseItem = Main.SelectedUniverse.Galaxy}
            window.Show()
            Assert.True(CopiesPicture(window, window.Panel_Balance))
        End Using
        Main.TabMain.SelectedIndex = 1
        Using window As New Form_BuildTable
            window.Show()
            Assert.True(CopiesPicture(window, window))
        End Using
    End Sub

    <Fact>
    Public Sub TradeWares_CalledTwice_KeepsLimitsAndTheBundledTradeData()
        Dim station As user_station = Depot(xr.StandartGalaxy).Station
        Dim stage As user_stage = station.Sequences.Cast(Of user_sequence)().SelectMany(Function(q) q.Stages.Cast(Of user_stage)()).First(Function(g) g.HasStorage)
        Dim storage As user_storage = stage.Storages.Cast(Of user_storage)().First()
        storage.AddWare("ore", 100)
        Try
            Dim first As Long = station.TradeWares()("ore").Limit
            Assert.Equal(first, station.TradeWares()("ore").Limit)
            Assert.Equal(-1, xr.TradeStations.GetTradestationWares("station_npc_depot_macro", Nothing)("ore").Limit)
        Finally
            storage.Wares.Remove("ore")
        End Try
    End Sub
End Class
