Imports System.Reflection

''' <summary>
''' Universe jobs from the main window: new, save, close and load, the universe map, the station and
''' reputation windows. Modal windows are answered from a timer (Later) while they are shown.
''' </summary>
Public Class UniverseTests
    ''' <summary>
    ''' Failure is shared because Later runs its action from a timer, outside the test's call stack,
    ''' where a thrown exception could not fail the test. Each test asserts it is still Nothing once
    ''' the modal window has returned.
    ''' </summary>
    Private Shared Failure As Exception

    Public Sub New()
        Program.Start()
        Main.TabMain.SelectedTab = Main.TabPage_Complex
        Main.TabComplex.SelectedTab = Main.Page_Universe
        Application.DoEvents()
        ' Failure is reset first, so an exception recorded by an earlier test cannot fail this
        ' one.
        Failure = Nothing
        Main.Combo_Universe.SelectedIndex = 0
        ' Every test works on a universe of its own.
        Main.Button_UniverseNew.PerformClick()
        ' The map starts on the galaxy: Back is enabled on every level below it.
        While Main.Button_Map_Back.Enabled
            Main.Button_Map_Back.PerformClick()
        End While
    End Sub

    ''' <summary>Runs act once the modal window opened next is up; a failure closes it.</summary>
    Private Shared Sub Later(act As Action)
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               ' The timer stops before act runs, so act runs only once, even if
                               ' act itself blocks on another window.
                               t.Stop()
                               Try
                                   act()
                               Catch ex As Exception
                                   Failure = ex
                                   ' Closing the modal windows lets the PerformClick that opened
                                   ' them return, so the test goes on to its Assert.Null(Failure).
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If f.Modal Then f.Close()
                                   Next
                               End Try
                           End Sub
        t.Start()
    End Sub

    Private Shared Sub Raise(c As Control, handler As String, e As EventArgs)
        ' Control's protected On methods are invoked through reflection. They raise the same
        ' events that real input raises, so the form's handlers run as they would for a user.
        GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>Clicks the middle of the map object of type T (and key) as the user would.</summary>
    Private Shared Sub MapClick(Of T)(key As String, Optional clicks As Integer = 1)
        ' Map_Objects is a private field of Form_Main, so it is read through reflection.
        Dim objects = CType(GetType(Form_Main).GetField("Map_Objects", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Main), Collection)
        ' A Nothing key takes the first object whose Tag is of type T. The click lands in the
        ' middle of that object's CursorRect.
        Dim spot = objects.Cast(Of map_object).First(Function(o) TypeOf o.Tag Is T AndAlso (key Is Nothing OrElse o.Tag.Key = key)).CursorRect
        ' A clicks value of 2 raises the double-click handler; any other value raises the single
        ' click.
        Raise(Main.Universe_Map_Panel, If(clicks = 1, "OnMouseClick", "OnMouseDoubleClick"),
              New MouseEventArgs(MouseButtons.Left, clicks, spot.X + spot.Width \ 2, spot.Y + spot.Height \ 2, 0))
    End Sub

    Private Shared Function MapKeys() As String
        ' A level that is not entered gives an empty key, so the sector level reads as
        ' "cluster/sector/".
        Return Main.Map_Currents.ClusterKey & "/" & Main.Map_Currents.SectorKey & "/" & Main.Map_Currents.ZoneKey
    End Function

    <Fact>
    Public Sub Map_DrillsDownToAZoneAndPlacesTheStationOnAFreeSpot()
        With Main.ComboBox_Builders
            .SelectedIndex = -1
            ' Going through -1 makes the builder selection really change, so its handler runs.
            .SelectedIndex = 0
        End With
        MapClick(Of xr_universe_cluster)("Cluster01_connection")
        MapClick(Of xr_universe_sector)("Sector01_connection")
        Assert.Equal("Cluster01_connection/Sector01_connection/", MapKeys())
        MapClick(Of xr_universe_zone)("Zone01_connection")
        Assert.Equal("Cluster01_connection/Sector01_connection/Zone01_connection", MapKeys())
        MapClick(Of xr_universe_buildcon)("buildcon01")
        ' Clicking a build site places the selected station there, so SelectedStation must hold
        ' that same buildcon object.
        Assert.Same(Main.SelectedUniverse.Galaxy("Zone01_connection")("buildcon01"), Main.SelectedStation.Buildcon)
        ' The three levels are zone, sector and cluster; after three Back clicks the map is on the
        ' galaxy, where Back is disabled.
        For i = 1 To 3
            Main.Button_Map_Back.PerformClick()
        Next
        Assert.False(Main.Button_Map_Back.Enabled)
    End Sub

    <Fact>
    Public Sub Universe_SavedClosedAndLoadedKeepsStationsAndRelations()
        Dim made As user_universe = Main.SelectedUniverse
        Dim depot = made.Galaxy("Zone01_connection").NPC_Station("station01_connection")
        ' A name index, a fabric state and a faction relation are changed so the reload can show
        ' that each of them was saved.
        depot.NameIndex = 3
        CType(depot.Station("A")(1).Fabrics(1), user_fabric).State = user_fabric.ProductionState.NotWorking
        made.Galaxy.Factions("alpha").SetRelation("beta", -0.01)
        ' A savegame import puts its temp zones into the standard galaxy and into its universe.
        For Each galaxy In {xr.StandartGalaxy, made.Galaxy}
            Dim sector = galaxy.GetSectorByConnection("Sector02_connection")
            sector.Zones.Add(New xr_universe_zone With {.Id = "tempzone", .Key = "zone_temp", .Sector = sector}, "zone_temp")
        Next
        ' This station sits in a zone that only the savegame import adds, at a known X, so its
        ' zone, owner and position must all survive the save.
        Dim drifter As New xr_universe_npc_station With {.Owner = "beta", .Station = user.Station_New("station_npc_depot_macro")}
        drifter.Position.X = 1100
        made.Galaxy("zone_temp").NPC_Stations.Add(drifter)
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "xrb-universe-test.xml")
        made.FilePath = path
        ' HasChanged is set so that Save writes the file.
        made.HasChanged = True
        Try
            Main.Button_UniverseSave.PerformClick()
            Main.Button_UniverseClose.PerformClick()
            ' The timer is set before the load click because the load shows a modal dialog. The
            ' action takes the newest open form, types the path into its empty combo box and
            ' accepts.
            Later(Sub()
                      Dim dialog = Application.OpenForms.Cast(Of Form).Last()
                      dialog.Controls.OfType(Of ComboBox).First(Function(c) c.Text = "").Text = path
                      dialog.AcceptButton.PerformClick()
                  End Sub)
            Main.Button_UniverseLoad.PerformClick()
        Finally
            ' The standard galaxy is shared with the other tests, so the temp zone is removed from
            ' it even when saving or loading fails.
            xr.StandartGalaxy.GetSectorByConnection("Sector02_connection").Zones.Remove("zone_temp")
        End Try
        Assert.Null(Failure)
        Dim loaded As user_universe = Main.SelectedUniverse
        ' A different object with the same name shows that the universe was read back from the
        ' file.
        Assert.NotSame(made, loaded)
        Assert.Equal(made.ClearName, loaded.Name)
        Dim loadedDepot = loaded.Galaxy("Zone01_connection").NPC_Station("station01_connection")
        Assert.Equal({depot.Name, "3"}, {loadedDepot.Name, CStr(loadedDepot.NameIndex)})
        Assert.Equal(user_fabric.ProductionState.NotWorking, CType(loadedDepot.Station("A")(1).Fabrics(1), user_fabric).State)
        Assert.Equal(1, loaded.Galaxy("Zone04_connection").NPC_Stations.Count)
        Dim loadedDrifter As xr_universe_npc_station = loaded.Galaxy("zone_temp").NPC_Stations(1)
        Assert.Equal({"beta", drifter.Station.Name, "1100"}, {loadedDrifter.Owner, loadedDrifter.Station.Name, CStr(loadedDrifter.Position.X)})
        ' The ! suffix makes -0.01 a Single, the same type as the stored relation.
        Assert.Equal(-0.01!, loaded.Galaxy.Factions("alpha").GetRelation("beta"))
    End Sub

    <Fact>
    Public Sub UniverseProperties_SpecialistsOnly_LeaveTheFabricsAsTheyAre()
        Dim fabric As user_fabric = Main.SelectedUniverse.Galaxy("Zone01_connection").NPC_Station("station01_connection").Station("A")(1).Fabrics(1)
        fabric.State = user_fabric.ProductionState.NotWorking
        Later(Sub()
                  XRB.My.MyProject.Forms.Form_Universe.Check_Specialist.Checked = True
                  XRB.My.MyProject.Forms.Form_Universe.Button_Accept.PerformClick()
              End Sub)
        Main.Button_UniverseProperty.PerformClick()
        Assert.Null(Failure)
        Assert.Equal(user_fabric.ProductionState.NotWorking, fabric.State)
    End Sub

    <Fact>
    Public Sub UniverseClose_SelectsTheUniverseAbove()
        Main.Button_UniverseNew.PerformClick()
        Dim count = Main.Combo_Universe.Items.Count
        Main.Button_UniverseClose.PerformClick()
        Assert.Equal(count - 1, Main.Combo_Universe.Items.Count)
        ' Closing removes one item and selects the one above it. For example, with 3 items, 2
        ' remain and index 1 is selected.
        Assert.Equal(count - 2, Main.Combo_Universe.SelectedIndex)
        Assert.Same(Main.Combo_Universe.SelectedItem, Main.SelectedUniverse)
    End Sub

    <Fact>
    Public Sub StationWindow_CancelKeepsTheStation_AcceptMarksTheUniverseChangedAndKeepsItSelected()
        Dim universe = Main.SelectedUniverse
        MapClick(Of xr_universe_cluster)("Cluster01_connection")
        MapClick(Of xr_universe_sector)("Sector01_connection")
        MapClick(Of xr_universe_zone)("Zone01_connection")
        Dim npc As xr_universe_npc_station = Nothing, stage As user_stage = Nothing
        Later(Sub()
                  Dim window = XRB.My.MyProject.Forms.Form_Station
                  npc = window.Station
                  Dim stages As Collection = CType(window.Tree.Station.Sequences(1), user_sequence).Stages
                  ' The last stage of the window's first sequence is toggled, and then the window
                  ' is closed without accepting.
                  stage = stages(stages.Count)
                  stage.Used = Not stage.Used
                  window.Button_Close.PerformClick()
              End Sub)
        MapClick(Of xr_universe_npc_station)(Nothing, 2)
        Assert.Null(Failure)
        ' The window edits its own tree, so after Close the NPC station's stage still holds the
        ' old value.
        Assert.NotEqual(stage.Used, npc.Station(stage.Sequence.Id)(stage.Index).Used)
        Assert.False(universe.HasChanged)
        Later(Sub()
                  Dim window = XRB.My.MyProject.Forms.Form_Station
                  ' An assert that fails inside the timer is stored in Failure and closes the
                  ' modal window, so the test still reports it.
                  Assert.False(window.Button_Accept.Enabled)
                  ' Accept starts disabled; the tree's station is marked changed before Accept is
                  ' clicked.
                  window.Tree.Station.HasChanged = True
                  window.Button_Accept.PerformClick()
              End Sub)
        MapClick(Of xr_universe_npc_station)(Nothing, 2)
        Assert.Null(Failure)
        Assert.True(universe.HasChanged)
        Assert.Same(universe, Main.Combo_Universe.SelectedItem)
        Assert.Same(universe, Main.SelectedUniverse)
    End Sub

    <Fact>
    Public Sub Reputation_ShowsAndEditsRelationsToThePlayer()
        Dim shown As New List(Of String)
        Later(Sub()
                  Dim window = XRB.My.MyProject.Forms.Form_Reputation
                  Dim rows = window.Panel_Reputation.Controls.OfType(Of Reputation).ToList()
                  shown.AddRange(rows.Select(Function(r) r.Label_Faction.Text & " " & r.Label_Relation.Text))
                  ' The List is zero-based, so rows(2) is the third row, Alpha Combine in the
                  ' shown order.
                  Raise(rows(2).Label_Relation, "OnClick", EventArgs.Empty)
                  rows(2).Track_Reputation.Value = 20
                  window.Close()
              End Sub)
        Main.Button_Reputation.PerformClick()
        Assert.Null(Failure)
        Assert.Equal({"Gamma Syndicate (GAS) -20", "Beta Union (BEU) 0", "Alpha Combine (ALC) 10"}, shown)
        ' Alpha's relation to the player now reads the 20 set on the track bar, and the universe
        ' is marked changed.
        Assert.Equal(20, Main.SelectedUniverse.Galaxy.Factions("alpha").Relation("player"))
        Assert.True(Main.SelectedUniverse.HasChanged)
    End Sub
End Class
