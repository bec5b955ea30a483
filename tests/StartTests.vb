''' <summary>
''' Checks that starting against the stub game folder fills the main window and the xr game-data
''' collections: builders, wares, clusters, sectors, zones, gates, factions, station sequences, an
''' extracted catalogue file, specialist skills and trade-station wares. The tests only read the
''' state that Program.Start leaves and assert the exact counts and names that the stubs hold. One
''' test compares an extracted file byte for byte with its source under stubs/game/src.
''' </summary>
Public Class StartTests
    Public Sub New()
        ' Starting here means a test finds the data loaded even when it runs alone.
        Program.Start()
    End Sub

    <Fact>
    Public Sub MainWindow_OpensFilledFromTheGameFolder()
        Assert.Equal(2, Main.ComboBox_Builders.Items.Count)
        Assert.Equal(19, xr.Wares.Count)
        Assert.Equal(2, xr.StandartGalaxy.Clusters.Count)
        ' Get_Lang turns the sector's stored name reference into its text.
        Assert.Equal("Ironfield", xr.Get_Lang(xr.StandartGalaxy.Clusters("Cluster01_connection").Sectors("Sector01_connection").Name))
    End Sub

    <Fact>
    Public Sub GameData_ReadersLoadEveryPart()
        Dim builder As xr_builder = xr.Builders("units_size_xl_builder_ship_alpha_macro")
        Assert.Equal(2, builder.Buildmodule.Stations.Count)
        Assert.Equal(5, xr.StandartGalaxy.Factions.Count)
        Dim cluster As xr_universe_cluster = xr.StandartGalaxy.Clusters("Cluster01_connection")
        Assert.Equal(2, cluster.Sectors.Count)
        ' A cluster can also be indexed directly by sector key, the same as through its Sectors
        ' collection.
        Assert.Equal(3, cluster("Sector01_connection").Zones.Count)
        ' The jump way's two gates, in two sectors, are joined to the same way.
        Dim gate1 As xr_universe_zone_gate = xr.StandartGalaxy.GetZoneByConnection("Zone02_connection").Gates("JumpGate01_connection")
        Dim gate2 As xr_universe_zone_gate = xr.StandartGalaxy.GetZoneByConnection("Zone04_connection").Gates("JumpGate02_connection")
        Assert.NotNull(gate1.Way)
        ' Both gates must hold the same way object, not two equal copies.
        Assert.Same(gate1.Way, gate2.Way)
        ' Refined metals has two production methods; one of them is keyed "alt".
        Assert.Equal(2, xr.Wares("refinedmetals").Productions.Count)
        Assert.NotNull(xr.Wares("refinedmetals")("alt"))
        Dim station As xr_station = user.Station_GetById("station_energy_macro")
        ' A station's sequences can be reached both by position, where 1 is "A", and by id.
        Assert.Equal("A", station(1).Id)
        Assert.NotNull(station("B"))
    End Sub

    <Fact>
    Public Sub Catalogue_FileAfterAnUnindexedOneExtractsByteExact()
        ' Get_IndexedFiles returns, keyed by name, the path where each requested catalogue file
        ' was extracted.
        Dim path As String = xr.Get_IndexedFiles(New Collection From {"macros"}, xr.FilesDestination)("macros")
        ' The bytes must match the source exactly, so an extraction that reads at the wrong offset
        ' after an unindexed entry fails here.
        Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(Root, "stubs", "game", "src", "index", "macros.xml")), IO.File.ReadAllBytes(path))
    End Sub

    <Fact>
    Public Sub BundledTexts_SkillsAndTradeStationsAreRead()
        Dim management As xr_specialist_skill = xr.NPCSkills("management")
        ' Each skill maps specialist names to an effect; a specialist the skill does not affect
        ' reads 0.
        Assert.Equal(7, management.Effect("agronomist"))
        Assert.Equal(0, management.Effect("defenceofficer"))
        Dim wares As Collection = xr.TradeStations.GetTradestationWares("station_npc_depot_macro", Nothing)
        Assert.True(wares("refinedmetals").AllowBuy)
        ' The depot may buy refined metals but not sell them.
        Assert.False(wares("refinedmetals").AllowSell)
    End Sub
End Class
