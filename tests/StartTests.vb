Public Class StartTests
    Public Sub New()
        Program.Start()
    End Sub

    <Fact>
    Public Sub MainWindow_OpensFilledFromTheGameFolder()
        Assert.Equal(2, Main.ComboBox_Builders.Items.Count)
        Assert.Equal(19, xr.Wares.Count)
        Assert.Equal(2, xr.StandartGalaxy.Clusters.Count)
        Assert.Equal("Ironfield", xr.Get_Lang(xr.StandartGalaxy.Clusters("Cluster01_connection").Sectors("Sector01_connection").Name))
    End Sub
End Class
