''' <summary>
''' Imports sample saves through the main window and checks what ends up in the complex and in the
''' universe list. Each test makes a complex with NewComplex. Import then sets the save file and the
''' conflict rule on the complex's ImportSettings, arms a timer and clicks the main window's Import
''' button. That click blocks in the modal import dialog until the timer sees the dialog visible and
''' presses its Import button.
''' </summary>
Public Class ImportTests
    Public Sub New()
        Program.Start()
    End Sub

    ''' <summary>Imports stubs/save/file into the complex as a user does: Import on the main window, then Import in its dialog.</summary>
    Private Sub Import(complex As user_complex, file As String, rule As user_import_settings.ImportExceptionsHandling)
        complex.ImportSettings.SaveGameFile = IO.Path.Combine(Root, "stubs", "save", file)
        complex.ImportSettings.ExceptionsHandlings = rule
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The tick keeps polling every 100 ms until the dialog is up,
                               ' because the dialog may open after the first tick.
                               If Not XRB.My.MyProject.Forms.Form_Import.Visible Then Return
                               t.Stop()
                               XRB.My.MyProject.Forms.Form_Import.Button_Import.PerformClick()
                           End Sub
        t.Start()
        Main.Button_Import.PerformClick()
    End Sub

    Private Function NewComplex() As user_complex
        Main.Button_NewComplex.PerformClick()
        Return Main.SelectedComplex
    End Function

    ''' <summary>
    ''' The same save is imported in plain and in gzip form, and both must give the same result.
    ''' </summary>
    <Theory>
    <InlineData("stub_save.xml")>
    <InlineData("stub_save.xml.gz")>
    Public Sub ImportButton_AddsPlayerStationsAndUniverseOfTheSave(file As String)
        Dim universes As Integer = Main.Combo_Universe.Items.Count
        Import(NewComplex(), file, user_import_settings.ImportExceptionsHandling.OverloadStations)
        Dim c As user_complex = Main.SelectedComplex
        Assert.Equal(2, c.Stations.Count)
        ' Stations are found by zone connection and spot key, and both stations sit on buildcon01
        ' of different zones.
        Dim plant As user_station = c.GetStationByBuildcon("Zone01_connection", "buildcon01")
        Assert.Equal("Sunward Plant", plant.Name)
        Assert.True(plant.Sequence("A").Stages(2).Used)
        Assert.False(plant.Sequence("B").Stages(1).Used)
        Assert.Equal(12000, plant.GetExistsWare("energycells"))
        Assert.Equal(18, plant.Price_Sell("energycells"))
        Dim works As user_station = c.GetStationByBuildcon("Zone02_connection", "buildcon01")
        Assert.Equal("Meadow Works", works.Name)
        Assert.False(works.Sequence("A").Stages(3).Used)
        Assert.Equal(400, works.GetExistsWare("water"))

        ' The import adds the save's galaxy as one more universe and selects it.
        Assert.Equal(universes + 1, Main.Combo_Universe.Items.Count)
        Dim g As xr_universe_galaxy = Main.SelectedUniverse.Galaxy
        Assert.Equal(0.01F, g.Faction("alpha").GetRelation("beta"))
        ' NPC stations are taken by position, and 1 gives the zone's first.
        Dim depot As xr_universe_npc_station = g.Clusters("Cluster01_connection").Sectors("Sector01_connection")("Zone01_connection").NPC_Stations(1)
        Assert.Equal(3, depot.NameIndex)
        Assert.True(depot.Station.Sequence("A").Stages(2).Used)
        Assert.Equal(30000, depot.Station.GetExistsWare("energycells"))
        Dim zone4 As xr_universe_zone = g.Clusters("Cluster01_connection").Sectors("Sector02_connection")("Zone04_connection")
        Dim tech As xr_universe_npc_station = zone4.NPC_Stations(2)
        Assert.Equal("station_tech_macro", tech.Id)
        Assert.Equal(4000, tech.Position.X)
        Assert.Equal(60, tech.Station.GetExistsWare("microchips"))
    End Sub

    <Theory>
    <InlineData(user_import_settings.ImportExceptionsHandling.OverloadStations, 2)>
    <InlineData(user_import_settings.ImportExceptionsHandling.DeleteStationLocation, 3)>
    Public Sub Import_OverAnotherStationOnTheSpot_FollowsTheRule(rule As user_import_settings.ImportExceptionsHandling, stations As Integer)
        Dim c As user_complex = NewComplex()
        Dim old As user_station = user.Station_New("station_metals_macro")
        ' The old smeltery is put on the same spot where the save places its energy plant.
        old.Buildcon = xr.StandartGalaxy.Clusters("Cluster01_connection").Sectors("Sector01_connection")("Zone01_connection")("buildcon01")
        c.Stations.Add(old, old.Key)
        Import(c, "stub_save.xml", rule)
        c = Main.SelectedComplex
        Assert.Equal(stations, c.Stations.Count)
        Assert.Equal("station_energy_macro", c.GetStationByBuildcon("Zone01_connection", "buildcon01").Id)
    End Sub
End Class
