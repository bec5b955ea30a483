' Handles the ware map panel: dragging pans it, the wheel changes its scale, hovering describes
' what is under the cursor, and painting draws the current view level. A left press stores the
' drag start in WareMap_MouseDx; mouse moves turn it into a pan offset and refresh the panel, then
' hit-test WareMap_Objects in panned coordinates to fill the description and resources labels.
' Paint draws the galaxy, cluster, sector or zone chosen by WareMap_View and WareMap_Currents,
' then syncs the station checkboxes and the time selector. The option handlers redraw only while
' user_interface.CanChangeValue is True, which Paint clears while it sets the checkboxes itself.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class Form_Main
    Inherits System.Windows.Forms.Form

#Region " Ware "

#Region " Map handlers "

    ''' <summary>
    ''' Only the left button starts a drag; other buttons leave the stored offset alone.
    ''' </summary>
    Private Sub Panel_UniverseWare_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_UniverseWare.MouseDown

        If e.Button = Windows.Forms.MouseButtons.Left Then

            ' X and Y keep the press point and PX and PY keep the offset at that moment, so a new
            ' drag adds to the existing pan instead of starting again from zero.
            With WareMap_MouseDx
                .X = e.X
                .Y = e.Y
                .PX = .DX
                .PY = .DY
            End With

        End If

    End Sub

    ''' <summary>
    ''' Each move starts from an empty description, empty resources and the default cursor, so
    ''' anything not set by the view or the hovered object is cleared on the labels.
    ''' </summary>
    Private Sub Panel_UniverseWare_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_UniverseWare.MouseMove

        Dim tmpDescription As String = ""
        Dim tmpResources As String = ""
        Dim tmpCursor As Cursor = Cursors.Default

        ' With no universe selected, the standard galaxy is used; Paint applies the same fallback,
        ' so both work on the same data.
        Dim selectedGalaxy As xr_universe_galaxy
        If SelectedUniverse Is Nothing Then
            selectedGalaxy = xr.StandartGalaxy
        Else
            selectedGalaxy = SelectedUniverse.Galaxy
        End If

        If e.Button = Windows.Forms.MouseButtons.Left Then

            With WareMap_MouseDx

                ' The offset is the offset at press plus the distance moved: pressed at (100,50)
                ' with offset (10,0), moving to (130,40) gives DX=40, DY=-10. The panel redraws
                ' only when this changes, so repeated events at one spot cost no repaint.
                If .DX <> e.X - .X + .PX Or .DY <> e.Y - .Y + .PY Then

                    .DX = e.X - .X + .PX
                    .DY = e.Y - .Y + .PY

                    ' Refresh repaints the panel at once with the new offset, before the hit test
                    ' below uses the same DX and DY.
                    Panel_UniverseWare.Refresh()

                End If

            End With

        End If


        '-------------------------------------------------------------------------------------------------------------------------------


        Select Case WareMap_View

            ' The galaxy-wide text is the fallback: traders text when offers are shown, otherwise
            ' template [4,11] with %%1 replaced by the empty build slot count. A hovered object
            ' overrides it.
            Case Map_Views.Galaxy

                If Check_WareOffers.Checked Then
                    tmpDescription = GetTradersText(selectedGalaxy)
                Else
                    tmpDescription = Replace(xr.Localize.Text("[4,11]"), "%%1", selectedGalaxy.EmptyBuildcons)
                End If

                For Each mapObject As map_object In WareMap_Objects

                    ' Subtracting the pan offset puts the mouse in the same coordinates as
                    ' CursorRect, so panning does not shift the hit areas.
                    Dim mouseLoc As Point
                    mouseLoc.X = e.X - WareMap_MouseDx.DX
                    mouseLoc.Y = e.Y - WareMap_MouseDx.DY

                    With mapObject

                        ' The hit test has two stages: inside the rectangle, then within half its
                        ' width of its centre. With a rect at (0,0) sized 20x20 and the mouse at
                        ' (2,2), the distance to (10,10) is about 11.3, over 10, so the corner
                        ' misses. Height plays no part in the radius.
                        If .CursorRect.Contains(mouseLoc) Then

                            Dim location As PointF
                            location.X = CSng(.CursorRect.X + .CursorRect.Width / 2)
                            location.Y = CSng(.CursorRect.Y + .CursorRect.Height / 2)

                            Dim radius As Single = CSng(.CursorRect.Width / 2)

                            Dim deltaX As Single = mouseLoc.X - location.X
                            Dim deltaY As Single = mouseLoc.Y - location.Y

                            If (Sqrt(deltaX * deltaX + deltaY * deltaY) <= radius) Then
                                If Check_WareOffers.Checked Then
                                    tmpDescription = GetTradersText(.Tag)
                                Else
                                    tmpDescription = Replace(xr.Localize.Text("[4,11]"), "%%1", .Tag.EmptyBuildcons)
                                End If
                                ' A non-empty name counts as True here. If several objects match,
                                ' the later one in WareMap_Objects overwrites the earlier text.
                                If Len(mapObject.Name) Then
                                    tmpResources = mapObject.Name
                                End If
                            End If

                        End If

                    End With

                Next


            ' This is the same hover logic as the galaxy view, but the fallback text comes from
            ' the cluster chosen by WareMap_Currents.ClusterKey.
            Case Map_Views.Cluster

                If Check_WareOffers.Checked Then
                    tmpDescription = GetTradersText(selectedGalaxy.Clusters(WareMap_Currents.ClusterKey))
                Else
                    tmpDescription = Replace(xr.Localize.Text("[4,11]"), "%%1", selectedGalaxy.Clusters(WareMap_Currents.ClusterKey).EmptyBuildcons)
                End If

                For Each mapObject As map_object In WareMap_Objects

                    Dim mouseLoc As Point
                    mouseLoc.X = e.X - WareMap_MouseDx.DX
                    mouseLoc.Y = e.Y - WareMap_MouseDx.DY

                    With mapObject

                        If .CursorRect.Contains(mouseLoc) Then

                            Dim location As PointF
                            location.X = CSng(.CursorRect.X + .CursorRect.Width / 2)
                            location.Y = CSng(.CursorRect.Y + .CursorRect.Height / 2)

                            Dim radius As Single = CSng(.CursorRect.Width / 2)

                            Dim deltaX As Single = mouseLoc.X - location.X
                            Dim deltaY As Single = mouseLoc.Y - location.Y

                            If (Sqrt(deltaX * deltaX + deltaY * deltaY) <= radius) Then
                                If Check_WareOffers.Checked Then
                                    tmpDescription = GetTradersText(.Tag)
                                Else
                                    tmpDescription = Replace(xr.Localize.Text("[4,11]"), "%%1", .Tag.EmptyBuildcons)
                                End If
                                If Len(mapObject.Name) Then
                                    tmpResources = mapObject.Name
                                End If
                            End If

                        End If

                    End With

                Next


            ' In a sector, a zone under the cursor gives its name, and regions under the cursor
            ' pool their resource names into allRes.
            Case Map_Views.Sector

                Dim selectedCluster As xr_universe_cluster = selectedGalaxy.Clusters(WareMap_Currents.ClusterKey)

                ' allRes is shared by every object checked on this move, so overlapping regions
                ' merge into one list sorted by localized name.
                Dim allRes As New SortedList(Of String, String)

                If Check_WareOffers.Checked Then
                    tmpDescription = GetTradersText(selectedCluster(WareMap_Currents.SectorKey))
                Else
                    tmpDescription = Replace(xr.Localize.Text("[4,11]"), "%%1", selectedCluster(WareMap_Currents.SectorKey).EmptyBuildcons)
                End If

                For Each mapObject As map_object In WareMap_Objects

                    Dim mouseLoc As Point
                    mouseLoc.X = e.X - WareMap_MouseDx.DX
                    mouseLoc.Y = e.Y - WareMap_MouseDx.DY

                    With mapObject

                        If .CursorRect.Contains(mouseLoc) Then

                            ' Ресурсы зоны

                            If TypeOf (.Tag) Is xr_universe_zone Then

                                ' A zone hit clears the description, so only the zone name remains
                                ' on the resources label.
                                Dim selectedZone As xr_universe_zone = .Tag

                                Dim location As PointF
                                location.X = CSng(.CursorRect.X + .CursorRect.Width / 2)
                                location.Y = CSng(.CursorRect.Y + .CursorRect.Height / 2)

                                Dim radius As Single = CSng(.CursorRect.Width / 2)

                                Dim deltaX As Single = mouseLoc.X - location.X
                                Dim deltaY As Single = mouseLoc.Y - location.Y

                                If (Sqrt(deltaX * deltaX + deltaY * deltaY) <= radius) Then
                                    tmpDescription = ""
                                    If Len(mapObject.Name) Then
                                        tmpResources = mapObject.Name
                                    End If
                                End If

                            End If


                            ' Ресурсы региона (полезные ископаемые)

                            If TypeOf (.Tag) Is xr_universe_region Then

                                Dim selectedRegion As xr_universe_region = .Tag

                                ' Spheres, and cylinders seen along the Z axis, get the circle
                                ' test. Cylinders seen along the Y axis and spline tubes count as
                                ' hit anywhere inside CursorRect.
                                If (selectedRegion.BoundaryClass = "cylinder" And WareMap_VerticalAxis = VerticalAxis.Axis_Z) Or
                                   (selectedRegion.BoundaryClass = "sphere") Then

                                    Dim location As PointF
                                    location.X = CSng(.CursorRect.X + .CursorRect.Width / 2)
                                    location.Y = CSng(.CursorRect.Y + .CursorRect.Height / 2)

                                    Dim radius As Single = CSng(.CursorRect.Width / 2)

                                    Dim deltaX As Single = mouseLoc.X - location.X
                                    Dim deltaY As Single = mouseLoc.Y - location.Y

                                    If (Sqrt(deltaX * deltaX + deltaY * deltaY) <= radius) Then
                                        If selectedRegion.Resources.Count > 0 Then

                                            For Each regionWare As xr_ware In selectedRegion.Resources

                                                Dim wareName As String = xr.Get_Lang(regionWare.Name)

                                                Dim Exists As Boolean = False

                                                ' The duplicate check comes first because
                                                ' SortedList.Add throws on an existing key; key and
                                                ' value are the same name, so matching on the value
                                                ' matches the key.
                                                For Each x As KeyValuePair(Of String, String) In allRes
                                                    If x.Value = wareName Then
                                                        Exists = True
                                                        Exit For
                                                    End If
                                                Next

                                                If Exists = False Then
                                                    allRes.Add(wareName, wareName)
                                                End If

                                            Next

                                        End If
                                    End If

                                ElseIf (selectedRegion.BoundaryClass = "cylinder" And WareMap_VerticalAxis = VerticalAxis.Axis_Y) Or
                                          (selectedRegion.BoundaryClass = "splinetube") Then
                                    ' This branch has no circle test; being inside CursorRect is
                                    ' enough.
                                    If selectedRegion.Resources.Count > 0 Then

                                        For Each regionWare As xr_ware In selectedRegion.Resources

                                            Dim wareName As String = xr.Get_Lang(regionWare.Name)

                                            Dim Exists As Boolean = False

                                            For Each x As KeyValuePair(Of String, String) In allRes
                                                If x.Value = wareName Then
                                                    Exists = True
                                                    Exit For
                                                End If
                                            Next

                                            If Exists = False Then
                                                allRes.Add(wareName, wareName)
                                            End If

                                        Next

                                    End If

                                End If

                                ' The text is rebuilt from the whole of allRes after each region,
                                ' and any zone name set earlier in the loop is overwritten. For
                                ' example, {"Ice","Ore"} gives "Ice, Ore", which is then wrapped
                                ' in template [4,13].
                                tmpResources = ""
                                For Each kvp As KeyValuePair(Of String, String) In allRes
                                    If Len(tmpResources) Then
                                        tmpResources = tmpResources & ", " & kvp.Value
                                    Else
                                        tmpResources = tmpResources & kvp.Value
                                    End If
                                Next

                                If Len(tmpResources) Then
                                    tmpResources = Replace(xr.Localize.Text("[4,13]"), "%%1", tmpResources)
                                End If

                            End If

                        End If

                    End With

                Next


            ' The zone view uses only the rectangle test, and the fallback description shows the
            ' zone's sunlight.
            Case Map_Views.Zone

                Dim selectedCluster As xr_universe_cluster = selectedGalaxy.Clusters(WareMap_Currents.ClusterKey)
                Dim selectedSector As xr_universe_sector = selectedCluster(WareMap_Currents.SectorKey)
                Dim selectedZone As xr_universe_zone = selectedSector(WareMap_Currents.ZoneKey)

                ' Sunlight becomes a percentage as 0.1*(Sunlight-1)*100: 3 gives 20, shown as
                ' "+20%"; 0.5 gives -5, shown as "-5%"; 1 gives "0%" with no sign. CInt rounds
                ' halves to even.
                Dim sunlightPercent As String = CInt(0.1 * (selectedZone.Sunlight - 1) * 100) & "%"

                If CInt(0.1 * (selectedZone.Sunlight - 1) * 100) > 0 Then
                    tmpDescription = Replace(xr.Localize.Text("[4,12]"), "%%1", "+" & sunlightPercent)
                Else
                    tmpDescription = Replace(xr.Localize.Text("[4,12]"), "%%1", sunlightPercent)
                End If

                ' The mouse position does not depend on the object, so it is computed once,
                ' outside the loop.
                Dim mouseLoc As Point
                mouseLoc.X = e.X - WareMap_MouseDx.DX
                mouseLoc.Y = e.Y - WareMap_MouseDx.DY

                For Each mapObject As map_object In WareMap_Objects

                    With mapObject

                        Dim objectLoc As Rectangle = .CursorRect

                        If objectLoc.Contains(mouseLoc) Then

                            ' NPC-станции

                            If TypeOf .Tag Is xr_universe_npc_station Then

                                Dim npcStation As xr_universe_npc_station = .Tag
                                ' The owner is looked up among the galaxy's factions. If the
                                ' lookup gives Nothing, the description stays as set so far, but
                                ' the help cursor and the name are still applied.
                                Dim npcFaction As xr_universe_faction = selectedGalaxy.Factions(npcStation.Owner)

                                If npcFaction Is Nothing = False Then

                                    tmpDescription = xr.Get_Lang(npcStation.Name) & " (" & xr.Get_Lang(npcFaction.Name) & ")"

                                End If

                                ' The help cursor is set only for NPC and user stations. It is
                                ' applied to the form at the end of the handler.
                                tmpCursor = Cursors.Help

                                If Len(mapObject.Name) Then
                                    tmpResources = mapObject.Name
                                End If


                                ' Пользовательские станции

                            ElseIf TypeOf .Tag Is user_station Then

                                Dim userStation As user_station = .Tag
                                ' A user station has no faction object, so template [4,23] stands
                                ' in for the owner name.
                                Dim factionName As String = xr.Localize.Text("[4,23]")

                                tmpDescription = xr.Get_Lang(userStation.Name) & " (" & factionName & ")"

                                tmpCursor = Cursors.Help

                                If Len(mapObject.Name) Then
                                    tmpResources = mapObject.Name
                                End If


                                ' Строительные площадки

                            ElseIf TypeOf .Tag Is xr_universe_buildcon Then

                                Dim buildcon As xr_universe_buildcon = .Tag

                                ' An empty build slot shows template [4,16]; an occupied one shows
                                ' its station's name.
                                If IsNothing(buildcon.Station) Then
                                    tmpDescription = xr.Localize.Text("[4,16]")
                                Else
                                    tmpDescription = xr.Get_Lang(buildcon.Station.Name)
                                End If

                                If Len(mapObject.Name) Then tmpResources = mapObject.Name

                                ' Джамп-маяки

                            ElseIf TypeOf .Tag Is xr_universe_jumpbeacon Then

                                tmpDescription = xr.Localize.Text("[4,22]")

                                ' Зонные гэйты

                            ElseIf TypeOf .Tag Is xr_universe_zone_gate Then

                                Dim selectedGate As xr_universe_zone_gate = .Tag

                                ' Gate text names the far end of the way. An entry gate names the
                                ' way's exit point, and an exit gate names the way's entry point.
                                Select Case selectedGate.WayType
                                    Case xr_universe_zone_gate.WayTypes.Highway

                                        Dim selectedHighway As xr_universe_highway = selectedGate.Way
                                        ' This reassigns the local selectedSector for the rest of
                                        ' the loop. The lookups below then use the highway's own
                                        ' sector.
                                        selectedSector = selectedHighway.Sector

                                        Select Case selectedGate.GateType

                                            Case xr_universe_zone_gate.GateTypes.EntryGate

                                                Dim entryZone As xr_universe_zone = selectedSector(selectedGate.Way.ExitPoint.Zone)
                                                tmpDescription = Replace(xr.Localize.Text("[4,20]"), "%%1", xr.Get_Lang(entryZone.Name))


                                            Case xr_universe_zone_gate.GateTypes.ExitGate

                                                Dim exitZone As xr_universe_zone = selectedSector(selectedGate.Way.EntryPoint.Zone)
                                                tmpDescription = Replace(xr.Localize.Text("[4,21]"), "%%1", xr.Get_Lang(exitZone.Name))

                                        End Select


                                    Case xr_universe_zone_gate.WayTypes.JumpWay

                                        ' A jump way has its own galaxy, which replaces
                                        ' selectedGalaxy. Destinations are compared by localized
                                        ' cluster name, and each one in another cluster overwrites
                                        ' the text, so the last such destination is shown.
                                        Dim selectedJumpway As xr_universe_jumpway = selectedGate.Way

                                        If selectedJumpway Is Nothing = False Then

                                            selectedGalaxy = selectedJumpway.Galaxy

                                            Dim currentClusterName As String = xr.Get_Lang(selectedGalaxy.Clusters(WareMap_Currents.ClusterKey).Name)

                                            For Each destination As xr_universe_jumpway_destination In selectedGate.Way.Destinations

                                                Dim destinationClusterName As String = xr.Get_Lang(selectedGalaxy.Clusters(destination.Cluster).Name)

                                                If currentClusterName <> destinationClusterName Then

                                                    tmpDescription = Replace(xr.Localize.Text("[4,17]"), "%%1", destinationClusterName)

                                                End If

                                            Next

                                        Else
                                            ' A gate whose jump way is Nothing gets template
                                            ' [4,24].
                                            tmpDescription = xr.Localize.Text("[4,24]")
                                        End If

                                    ' Secondary highways follow the highway pattern one level up,
                                    ' naming sectors of the way's cluster. This also reassigns
                                    ' selectedCluster.
                                    Case xr_universe_zone_gate.WayTypes.SecHighway

                                        Dim selectedSecHighway As xr_universe_sechighway = selectedGate.Way
                                        selectedCluster = selectedSecHighway.Cluster

                                        Select Case selectedGate.GateType

                                            Case xr_universe_zone_gate.GateTypes.EntryGate

                                                Dim entrySector As xr_universe_sector = selectedCluster(selectedGate.Way.ExitPoint.Sector)
                                                tmpDescription = Replace(xr.Localize.Text("[4,18]"), "%%1", xr.Get_Lang(entrySector.Name))


                                            Case xr_universe_zone_gate.GateTypes.ExitGate

                                                Dim exitSector As xr_universe_sector = selectedCluster(selectedGate.Way.EntryPoint.Sector)
                                                tmpDescription = Replace(xr.Localize.Text("[4,19]"), "%%1", xr.Get_Lang(exitSector.Name))

                                        End Select

                                End Select

                            End If

                        End If

                    End With

                Next

        End Select


        '-------------------------------------------------------------------------------------------------------------------------------


        Label_MapWare_Description.Text = tmpDescription
        ' Update paints each label immediately instead of waiting for queued paint messages,
        ' keeping the text in step with fast mouse movement.
        Label_MapWare_Description.Update()

        Label_MapWare_Resources.Text = tmpResources
        Label_MapWare_Resources.Update()

        ' The cursor is set on the form, not just the panel.
        Me.Cursor = tmpCursor

    End Sub

    ''' <summary>
    ''' Scrolling down (negative delta) adds 0.1 to WareMap_UserScale while it is below 3.3, and
    ''' scrolling up subtracts 0.1 while it is above 0.2. Because the check comes before the step, a
    ''' value can end up to 0.1 past a bound: 3.25 becomes 3.35.
    ''' </summary>
    Private Sub Panel_UniverseWare_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_UniverseWare.MouseWheel

        If e.Delta <> 0 Then

            If e.Delta < 0 Then

                If WareMap_UserScale < 3.3 Then

                    WareMap_UserScale += 0.1

                    Panel_UniverseWare.Refresh()

                End If

            Else

                If WareMap_UserScale > 0.2 Then

                    WareMap_UserScale -= 0.1

                    Panel_UniverseWare.Refresh()

                End If

            End If

        End If

    End Sub

#End Region

#Region " Drawing "

    ''' <summary>
    ''' Nothing is drawn until Initialized is set. Other handlers call this with e = Nothing, so e
    ''' is never used.
    ''' </summary>
    Private Sub Panel_UniverseWare_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel_UniverseWare.Paint

        If Initialized Then

            Dim selectedGalaxy As xr_universe_galaxy
            If SelectedUniverse Is Nothing Then
                selectedGalaxy = xr.StandartGalaxy
            Else
                selectedGalaxy = SelectedUniverse.Galaxy
            End If

            ' The production time and method name of SelectedWare(1) fill template [4,25]: %%1
            ' gets the method name and %%2 the formatted time.
            Dim wareProduction As xr_ware_production = SelectedWare(1)

            Dim selectedTime As Integer = wareProduction.Time

            Dim timeCaption As String = Replace(Replace(xr.Localize.Text("[4,25]"), "%%1", xr.Get_Lang(wareProduction.MethodName)), "%%2", user.FormatTime(selectedTime))

            Dim canChangeNPCStations As Boolean = False
            Dim canChangeUserStations As Boolean = False

            With Panel_UniverseWare

                ' The buffer is allocated against Graphics created from the panel, not from e, so
                ' drawing also works when this is called directly. The context, graphics and
                ' buffer are created fresh on every paint.
                UniverseWareContext = BufferedGraphicsManager.Current
                Dim targetGraphics As Graphics = .CreateGraphics
                UniverseWareBuffer = UniverseWareContext.Allocate(targetGraphics, .DisplayRectangle)

                ' Each view draws itself from the current key. The node it shows then decides
                ' whether the NPC and user station checkboxes can be used.
                Select Case WareMap_View

                    Case Map_Views.Galaxy

                        UniverseWare_DrawGalaxy(UniverseWareBuffer)

                        If selectedGalaxy.NPCStationsCount > 0 Then
                            canChangeNPCStations = True
                        End If

                        canChangeUserStations = selectedGalaxy.HasExistsStations


                    Case Map_Views.Cluster

                        UniverseWare_DrawCluster(UniverseWareBuffer, WareMap_Currents.ClusterKey)

                        Dim selectedCluster As xr_universe_cluster = selectedGalaxy.Clusters(WareMap_Currents.ClusterKey)

                        If selectedCluster.NPCStationsCount > 0 Then
                            canChangeNPCStations = True
                        End If

                        canChangeUserStations = selectedCluster.HasExistsStations


                    Case Map_Views.Sector

                        UniverseWare_DrawSector(UniverseWareBuffer, WareMap_Currents.SectorKey)

                        Dim selectedSector As xr_universe_sector = selectedGalaxy.Clusters(WareMap_Currents.ClusterKey)(WareMap_Currents.SectorKey)

                        If selectedSector.NPCStationsCount > 0 Then
                            canChangeNPCStations = True
                        End If

                        canChangeUserStations = selectedSector.HasExistsStations


                    Case Map_Views.Zone

                        UniverseWare_DrawZone(UniverseWareBuffer, WareMap_Currents.ZoneKey)

                        Dim selectedZone As xr_universe_zone = _
                            selectedGalaxy.Clusters(WareMap_Currents.ClusterKey)(WareMap_Currents.SectorKey)(WareMap_Currents.ZoneKey)

                        If selectedZone.NPCStationsCount > 0 Then
                            canChangeNPCStations = True
                        End If

                        canChangeUserStations = selectedZone.HasExistsStations

                End Select

                ' Render copies the finished frame to the panel in one step, which avoids flicker.
                ' Everything allocated above is then disposed.
                UniverseWareBuffer.Render(targetGraphics)
                UniverseWareBuffer.Dispose()
                targetGraphics.Dispose()
                UniverseWareContext.Dispose()

            End With

            ' CanChangeValue is False while the checkboxes are set here, so their CheckedChanged
            ' handlers neither save a forced False into the user settings nor start another paint.
            ' A disabled box shows unchecked, but the saved preference is kept for when it becomes
            ' usable again.
            user_interface.CanChangeValue = False

            If canChangeNPCStations Then
                Check_WithNPCStations_Ware.Checked = user_interface.WithNPCStations_Ware
                Check_WithNPCStations_Ware.Enabled = True
            Else
                Check_WithNPCStations_Ware.Checked = False
                Check_WithNPCStations_Ware.Enabled = False
            End If

            If canChangeUserStations Then
                Check_WithUserStations_Ware.Checked = user_interface.WithUserStations_Ware
                Check_WithUserStations_Ware.Enabled = True
            Else
                Check_WithUserStations_Ware.Checked = False
                Check_WithUserStations_Ware.Enabled = False
            End If

            user_interface.CanChangeValue = True

            ' The time selector is put in ware mode and given the formatted value 3600, the
            ' production time and the caption on every paint.
            TimeSelector_Ware.IsWareTime = True
            TimeSelector_Ware.SetTimes(-1, "", user.FormatTime(3600), selectedTime, timeCaption, -1)

        End If

    End Sub

#End Region

    ''' <summary>
    ''' WareMap_View steps back one Map_Views value after the view state is reset, and the panel is
    ''' repainted directly without a paint event.
    ''' </summary>
    Private Sub Button_MapWare_Back_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_MapWare_Back.Click

        WareMap_ResetView()
        WareMap_View -= 1

        Call Panel_UniverseWare_Paint(sender, Nothing)

    End Sub

    ''' <summary>
    ''' The preference is saved and redrawn only for changes made by the user, not for those Paint
    ''' makes while CanChangeValue is False.
    ''' </summary>
    Private Sub Check_WithNPCStations_Ware_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_WithNPCStations_Ware.CheckedChanged
        If user_interface.CanChangeValue Then
            user_interface.WithNPCStations_Ware = Check_WithNPCStations_Ware.Checked
            Panel_UniverseWare_Paint(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' This follows the same guard as the NPC station box, but for user stations.
    ''' </summary>
    Private Sub Check_WithUserStations_Ware_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_WithUserStations_Ware.CheckedChanged
        If user_interface.CanChangeValue Then
            user_interface.WithUserStations_Ware = Check_WithUserStations_Ware.Checked
            Panel_UniverseWare_Paint(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Any new time selection redraws the map, unless Paint is currently updating the controls.
    ''' </summary>
    Private Sub TimeSelector_Ware_SelectedTimeChanged() Handles TimeSelector_Ware.SelectedTimeChanged
        If user_interface.CanChangeValue Then
            Panel_UniverseWare_Paint(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The setting and the enabled states change even during programmatic updates; only the redraw
    ''' is guarded. In offers mode the offer filter is enabled, and the time selector and
    ''' all-fabrics box are disabled.
    ''' </summary>
    Private Sub Check_WareOffers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_WareOffers.CheckedChanged
        user_interface.BalanceByOffers_Ware = Check_WareOffers.Checked
        Combo_OfferFilter.Enabled = Check_WareOffers.Checked
        TimeSelector_Ware.Enabled = Not Check_WareOffers.Checked
        Check_AllFabrics.Enabled = Not Check_WareOffers.Checked
        If user_interface.CanChangeValue Then
            Panel_UniverseWare_Paint(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The state of this box is read during drawing, so a change only needs a guarded redraw.
    ''' </summary>
    Private Sub Check_AllFabrics_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check_AllFabrics.CheckedChanged
        If user_interface.CanChangeValue Then
            Panel_UniverseWare_Paint(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' This follows the same guarded redraw as the all-fabrics box.
    ''' </summary>
    Private Sub Check_WareReputation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check_WareReputation.CheckedChanged
        If user_interface.CanChangeValue Then
            Panel_UniverseWare_Paint(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A new offer filter redraws the map under the same guard.
    ''' </summary>
    Private Sub Combo_OfferFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo_OfferFilter.SelectedIndexChanged
        If user_interface.CanChangeValue Then
            Panel_UniverseWare_Paint(Nothing, Nothing)
        End If
    End Sub


#End Region

End Class
