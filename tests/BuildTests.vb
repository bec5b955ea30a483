<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class BuildTests
    <Fact>
    Public Sub JumpwayDestination_SplitsPathFromTheEnd()
        ' The path is split from its end, so the leading ".." is ignored and the last four
        ' segments become cluster, sector, zone and id.
        Dim dest As New xr_universe_jumpway_destination With {.Path = "../clusterA/sectorB/zoneC/gateD"}
        Assert.Equal("clusterA", dest.Cluster)
        Assert.Equal("sectorB", dest.Sector)
        Assert.Equal("zoneC", dest.Zone)
        Assert.Equal("gateD", dest.Id)
    End Sub

    <Fact>
    Public Sub XrStation_DefaultPropertyFindsSequenceById()
        Dim station As New xr_station
        station.Sequences.Add(New xr_sequence With {.Id = "A"})
        station.Sequences.Add(New xr_sequence With {.Id = "B"})
        ' The default property takes an Id or a one-based position, so 1 gives the first sequence,
        ' A, and an unknown Id gives Nothing instead of throwing.
        Assert.Equal("B", station("B").Id)
        Assert.Equal("A", station(1).Id)
        Assert.Null(station("C"))
    End Sub
End Class
