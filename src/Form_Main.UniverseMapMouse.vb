' Handles mouse input on the universe map panel. Left-button dragging pans the map, the wheel
' changes a scale factor, and a right click toggles the vertical axis. A left click drills down
' galaxy → cluster → sector → zone, or assigns the selected station to a build site; a double
' click opens a station dialog or resets the view. Every handler hit-tests Map_Objects after
' shifting the cursor back by the pan offset in Map_MouseDx, so screen points are compared with
' each object's CursorRect. MouseDown must come before a MouseMove drag, because it stores the
' anchor and the offset the drag adds to. Map_Currents holds the keys of the chosen cluster,
' sector and zone, and MouseMove reads them back to look up the current objects.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class Form_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A right click toggles the axis and returns. A left click walks Map_Objects and acts on the
    ''' first object that qualifies in the current Map_View. Other buttons do nothing.
    ''' </summary>
    Private Sub Universe_Map_Panel_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Universe_Map_Panel.MouseClick
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' Ěĺí˙ĺě îńü çđĺíč˙
            Select Case Me.Map_VerticalAxis
                ' Only Z flips to Y; any other value, including Y, becomes Z, so repeated right
                ' clicks alternate between the two axes.
                Case VerticalAxis.Axis_Z
                    Me.Map_VerticalAxis = VerticalAxis.Axis_Y
                Case Else
                    Me.Map_VerticalAxis = VerticalAxis.Axis_Z
            End Select
            ' Ďĺđĺđčńîâęŕ
            Me.Universe_Map_Panel.Refresh()
            ' Leaving here means a right click never also runs the left-click hit test below.
            Exit Sub
        End If
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            For Each mapobj As map_object In Me.Map_Objects
                With mapobj
                    Dim r As Rectangle = .CursorRect
                    Dim p As New Point
                    ' The pan offset is removed from the cursor before testing: with DX = 50, a
                    ' click at screen X = 130 is tested at map X = 80.
                    p.X = e.X - Me.Map_MouseDx.DX
                    p.Y = e.Y - Me.Map_MouseDx.DY
                    ' This is a plain rectangle test, unlike the circle test in MouseMove, so a
                    ' click in a corner of a round object's rectangle still selects it.
                    If r.Contains(p) Then
                        Select Case Me.Map_View
                            Case Map_Views.Galaxy
                                ' Íŕ đŕçâĺäŕííîě îáúĺęňĺ
                                ' Ç˙â.ęëŕńňĺđ + Ěĺí˙ĺě đĺćčě ďđîńěîňđŕ (ęëŕńňĺđű)
                                Me.Map_Currents.ClusterKey = .Tag.Key
                                ' Deeper keys are cleared so that a sector or zone chosen earlier
                                ' under another cluster is not carried into the new one.
                                Me.Map_Currents.SectorKey = ""
                                Me.Map_Currents.ZoneKey = ""
                                ' Each drill-down starts the new level with no pan and the default
                                ' scale from Map_ResetView.
                                Me.Map_ResetView()
                                Me.Map_View = Map_Views.Cluster
                                Me.Universe_Map_Panel_Paint(sender, Nothing)
                                ' Map_View has already changed, so without leaving the loop a
                                ' later object under the cursor would be handled by the next Case
                                ' and could drill two levels in one click.
                                Exit For
                            Case Map_Views.Cluster
                                ' Ç˙â.ńĺęňîđ + Ěĺí˙ĺě đĺćčě ďđîńěîňđŕ (ńĺęňîđű)
                                Me.Map_Currents.SectorKey = .Tag.Key
                                Me.Map_Currents.ZoneKey = ""
                                Me.Map_ResetView()
                                Me.Map_View = Map_Views.Sector
                                Me.Universe_Map_Panel_Paint(sender, Nothing)
                                Exit For
                            Case Map_Views.Sector
                                ' Ç˙â.çîíó + Ěĺí˙ĺě đĺćčě ďđîńěîňđŕ (çîíŕ)
                                If TypeOf .Tag Is xr_universe_zone Then
                                    Me.Map_Currents.ZoneKey = .Tag.key
                                    Me.Map_ResetView()
                                    Me.Map_View = Map_Views.Zone
                                    Me.Universe_Map_Panel_Paint(sender, Nothing)
                                    Exit For
                                End If
                            Case Map_Views.Zone
                                ' Äîáŕâë.âëŕäĺëĺöŕ čëč íĺéňđŕëüí.ńňŕíöčţ!
                                If TypeOf .Tag Is xr_universe_buildcon Then
                                    ' A build site is taken only if it holds no station and a
                                    ' station is currently selected; otherwise the click is
                                    ' ignored.
                                    Dim site As xr_universe_buildcon = CType(.Tag, xr_universe_buildcon)
                                    ' Đĺćčě ńňđîčňĺëüńňâŕ ń âűáđŕííîé ńňŕíöčĺé
                                    If IsNothing(site.Station) AndAlso Not IsNothing(Me.SelectedStation) Then
                                        ' Íĺëüç ńňđîčňü íŕ ęŕęîě-ëčáî ăîđ˙÷ĺě âîń˙÷ĺńęîě ěîäóëĺ
                                        ' Ňîëüęî íŕ ďóńňîě - ďđîâĺđęŕ óćĺ ďđîčçâĺäĺíŕ đŕíĺĺ (âűřĺ)
                                        If Not IsNothing(Me.SelectedStation.Buildcon) Then Me.SelectedStation.Buildcon.Station = Nothing
                                        ' The order matters: the station's previous site is
                                        ' released first, so that site no longer points at the
                                        ' station after it moves to the clicked site.
                                        Me.SelectedStation.Buildcon = site
                                        ' The view stays Zone; only a redraw is needed to show the
                                        ' station at its new site.
                                        Me.Map_View = Map_Views.Zone
                                        Me.Universe_Map_Panel_Paint(sender, Nothing)
                                        Exit For
                                    End If
                                End If
                        End Select
                    End If
                End With
            Next
            ' Both controls are refreshed after the loop whether or not anything was hit.
            Label_Map.Refresh()
            Button_Map_Back.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Only the Zone view reacts to a hit here: an NPC station with Station data, or a user
    ''' station, opens Form_Station modally. Every other case falls through to the view reset at the
    ''' end, including other buttons and other views. WinForms raises MouseClick for the first click
    ''' of a double click, so a drill-down may already have changed Map_View before this runs.
    ''' </summary>
    Private Sub Universe_Map_Panel_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Universe_Map_Panel.MouseDoubleClick
        Dim StationOpened As Boolean = False
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            For Each mapobj As map_object In Me.Map_Objects
                With mapobj
                    Dim r As Rectangle = .CursorRect
                    Dim p As New Point
                    p.X = e.X - Me.Map_MouseDx.DX
                    p.Y = e.Y - Me.Map_MouseDx.DY
                    If r.Contains(p) Then
                        Select Case Me.Map_View
                            Case Map_Views.Zone
                                ' Äîáŕâë.âëŕäĺëĺöŕ čëč íĺéňđŕëüí.ńňŕíöčţ!
                                If TypeOf .Tag Is xr_universe_npc_station Then
                                    ' An NPC station opens only when its Station is set, and the
                                    ' dialog receives the NPC station object itself.
                                    Dim st As xr_universe_npc_station = CType(.Tag, xr_universe_npc_station)
                                    If Not IsNothing(st.Station) Then
                                        ' Âűáđŕííŕ˙ ńóůĺňâŕíčĺ
                                        With My.Forms.Form_Station
                                            ' ShowDialog blocks until the form closes, so the
                                            ' repaints that follow see any changes made in the
                                            ' dialog.
                                            .Station = st : .ShowDialog()
                                        End With
                                        StationOpened = True
                                        ' Both the map and the ware panel are redrawn after the
                                        ' dialog closes.
                                        Me.Universe_Map_Panel_Paint(Nothing, Nothing)
                                        ' Ĺńëč ĺńňü îňęđűňîĺ îęíî ń öĺëĺâűěč ńőĺěŕěč ěîäóëĺé îáíîâčě ĺăî
                                        Me.Panel_UniverseWare_Paint(Nothing, Nothing)
                                    End If
                                End If
                                If TypeOf .Tag Is user_station Then
                                    Dim st As user_station = CType(.Tag, user_station)
                                    If Not IsNothing(st) Then
                                        ' Âűáđŕííŕ˙ ńóůĺňâŕíčĺ
                                        With My.Forms.Form_Station
                                            ' User stations open without the extra Station check
                                            ' used for NPC stations.
                                            .Station = st
                                            .ShowDialog()
                                        End With
                                        StationOpened = True
                                        Me.Universe_Map_Panel_Paint(Nothing, Nothing)
                                        ' Ĺńëč ĺńňü îňęđűňîĺ îęíî ń öĺëĺâűěč ńőĺěŕěč ěîäóëĺé îáíîâčě ĺăî
                                        Me.Panel_UniverseWare_Paint(Nothing, Nothing)
                                    End If
                                End If
                        End Select
                        ' Any hit restores the default cursor, replacing the Help cursor that
                        ' MouseMove sets over stations.
                        Me.Cursor = Cursors.Default
                    End If
                End With
            Next
        End If
        ' When no station was opened, the double click acts as a view reset: pan and scale return
        ' to their defaults, while the current level and keys stay as they are.
        If Not StationOpened Then
            ' Âîçâđŕůŕĺěń˙ â ďđĺäűäóůčé đĺćčě ďđîńěîňđŕ
            Me.Map_ResetView()
            Me.Universe_Map_Panel_Paint(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Restores the default view. It clears both the current offset (DX/DY) and the saved one
    ''' (PX/PY), so the next drag starts from zero, and sets the scale to 1.7. It is called on each
    ''' drill-down and on double clicks that open no station.
    ''' </summary>
    Private Sub Map_ResetView()
        With Me.Map_MouseDx
            .PX = 0
            .PY = 0
            .DX = 0
            .DY = 0
        End With
        ' 1.7 lies inside the range that MouseWheel keeps the scale in, roughly 0.2 to 3.3.
        Me.Map_UserScale = 1.7
    End Sub

    ''' <summary>
    ''' Marks the start of a drag; only the left button pans.
    ''' </summary>
    Private Sub Universe_Map_Panel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Universe_Map_Panel.MouseDown
        ' Óńňŕíŕâëčâŕĺě íîâóţ ňî÷ęó äë˙ Dx Dy
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            With Me.Map_MouseDx
                ' X/Y store the press position. PX/PY save the offset reached by earlier drags, so
                ' MouseMove adds the new distance to it instead of jumping back. Example: offset
                ' 20, press at 100, move to 130 gives DX = 130 − 100 + 20 = 50.
                .X = e.X
                .Y = e.Y
                .PX = .DX
                .PY = .DY
            End With
        End If
    End Sub
    ''' <summary>
    ''' Pans while the left button is held. On every move it rebuilds two label texts: Description
    ''' for what is under the cursor, and Resources for minable wares. It also picks the cursor
    ''' shape. Both strings start empty and are written out at the end, so a move with no hit still
    ''' shows the view's default text.
    ''' </summary>
    Private Sub Universe_Map_Panel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Universe_Map_Panel.MouseMove
        Dim Description As String = String.Empty
        Dim Resources As String = String.Empty
        Dim CurrentCursor As System.Windows.Forms.Cursor = Cursors.Default
        Dim localGalaxy As xr_universe_galaxy

        ' Without a selected universe, lookups fall back to xr.StandartGalaxy so the labels still
        ' have data.
        If Me.SelectedUniverse Is Nothing Then localGalaxy = xr.StandartGalaxy Else localGalaxy = Me.SelectedUniverse.Galaxy

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            With Me.Map_MouseDx
                ' The map is redrawn only when the offset actually changes, so moves that give the
                ' same offset cause no refresh.
                If .DX <> e.X - .X + .PX OrElse .DY <> e.Y - .Y + .PY Then
                    .DX = e.X - .X + .PX
                    .DY = e.Y - .Y + .PY
                    Me.Universe_Map_Panel.Refresh()
                End If
            End With
        End If
        Select Case Me.Map_View
            Case Map_Views.Galaxy
                ' Galaxy default: the galaxy-wide EmptyBuildcons value replaces %%1 in template
                ' [4,11]. An object under the cursor overwrites this below.
                Description = Replace(xr.Localize.Text("[4,11]"), "%%1", localGalaxy.EmptyBuildcons)
                For Each mapobj As map_object In Me.Map_Objects
                    With mapobj
                        ' Čńďîëüçóĺě "Âďčńŕííűé â îęđóćíîńňü ňđĺóăîëüíčę"
                        Dim r As Rectangle = .CursorRect
                        Dim p As New Point
                        p.X = e.X - Me.Map_MouseDx.DX
                        p.Y = e.Y - Me.Map_MouseDx.DY
                        If r.Contains(p) Then
                            ' Öĺíňđ íŕ ęŕđňĺ
                            Dim obj_loc As New PointF
                            ' The hit test here uses the circle inscribed in CursorRect: its
                            ' centre, with half the width as radius. Example: a 20×20 rect at
                            ' (10,10) gives centre (20,20) and radius 10; point (28,28) is inside
                            ' the rect but about 11.3 away, so it is not a hit.
                            obj_loc.X = .CursorRect.X + .CursorRect.Width / 2
                            obj_loc.Y = .CursorRect.Y + .CursorRect.Height / 2
                            ' Đŕäčóñ
                            Dim r_out As Single = r.Width / 2
                            ' Ęđŕé őčňáîńňŕ
                            Dim dx_x, dx_y As Single
                            dx_x = p.X - obj_loc.X
                            dx_y = p.Y - obj_loc.Y
                            ' Âîçâđŕň ęâŕäđŕňíîăî ęîđíÿ
                            If System.Math.Sqrt(dx_x * dx_x + dx_y * dx_y) <= r_out Then
                                Description = Replace(xr.Localize.Text("[4,11]"), "%%1", .Tag.EmptyBuildcons)
                                If TypeOf .Tag Is xr_universe_cluster Then
                                    Dim c As xr_universe_cluster = CType(.Tag, xr_universe_cluster)
                                    If Not IsNothing(c.Get_MiningResources) Then
                                        For Each w As xr_ware In c.Get_MiningResources
                                            ' Len serves as the condition: a non-zero length means
                                            ' a name is already present, so a separator comes
                                            ' first. "A" then "B" gives "A, B".
                                            If Len(Resources) Then
                                                Resources = Resources + ", " + xr.Get_Lang(w.Name)
                                            Else
                                                Resources = Resources + xr.Get_Lang(w.Name)
                                            End If
                                        Next
                                        ' The list is wrapped in template [4,13] only when at
                                        ' least one name was found, so a cluster without resources
                                        ' leaves the label empty.
                                        If Len(Resources) Then Resources = Replace(xr.Localize.Text("[4,13]"), "%%1", Resources)
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next
            Case Map_Views.Cluster
                ' Cluster default: the current cluster's count, looked up by the ClusterKey set
                ' during drill-down.
                Description = Replace(xr.Localize.Text("[4,11]"), "%%1", localGalaxy.Clusters(Me.Map_Currents.ClusterKey).EmptyBuildcons)
                For Each mapobj As map_object In Me.Map_Objects
                    With mapobj
                        ' Čńďîëüçóĺě "Âďčńŕííűé â îęđóćíîńňü ňđĺóăîëüíčę"
                        Dim r As Rectangle = .CursorRect
                        Dim p As New Point
                        p.X = e.X - Me.Map_MouseDx.DX
                        p.Y = e.Y - Me.Map_MouseDx.DY
                        If r.Contains(p) Then
                            ' Öĺíňđ íŕ ęŕđňĺ
                            Dim obj_loc As New PointF
                            obj_loc.X = .CursorRect.X + .CursorRect.Width / 2
                            obj_loc.Y = .CursorRect.Y + .CursorRect.Height / 2
                            ' Đŕäčóń
                            Dim r_out As Single = r.Width / 2
                            ' Ęđŕé őčňáîńňŕ
                            Dim dx_x, dx_y As Single
                            dx_x = p.X - obj_loc.X
                            dx_y = p.Y - obj_loc.Y
                            ' Âîçâđŕň ęâŕäđŕňíîăî ęîđíÿ
                            If System.Math.Sqrt(dx_x * dx_x + dx_y * dx_y) <= r_out Then
                                Description = Replace(xr.Localize.Text("[4,11]"), "%%1", .Tag.EmptyBuildcons)
                                If TypeOf .Tag Is xr_universe_sector Then
                                    Dim s As xr_universe_sector = CType(.Tag, xr_universe_sector)
                                    If Not s.Owner Is Nothing Then
                                        ' The owning faction's short name and ". " go in front of
                                        ' the count.
                                        Description = xr.Get_Lang(localGalaxy.Factions(s.Owner).ShortName) + ". " + Description
                                    End If
                                    If Not IsNothing(s.Get_MiningResources) Then
                                        For Each w As xr_ware In s.Get_MiningResources
                                            If Len(Resources) Then
                                                Resources = Resources + ", " + xr.Get_Lang(w.Name)
                                            Else
                                                Resources = Resources + xr.Get_Lang(w.Name)
                                            End If
                                        Next
                                        If Len(Resources) Then Resources = Replace(xr.Localize.Text("[4,13]"), "%%1", Resources)
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next
            Case Map_Views.Sector
                ' Čěĺę äîńňóď ę âűáđŕííîěó ńĺęňîđó
                Dim cluster As xr_universe_cluster = localGalaxy.Clusters(Me.Map_Currents.ClusterKey)
                ' Collects localized ware names from every region under the cursor. Key and value
                ' are both the name, so the list is sorted by name and a ware shared by
                ' overlapping regions appears once.
                Dim Minerals As New SortedList(Of String, String)
                ' Ďđâ.îáúĺęňîâ
                Description = Replace(xr.Localize.Text("[4,11]"), "%%1", cluster(Me.Map_Currents.SectorKey).EmptyBuildcons)
                For Each mapobj As map_object In Me.Map_Objects
                    With mapobj
                        ' Čńďîëüçóĺě "Âďčńŕííűé â îęđóćíîńňü ňđĺóăîëüíčę"
                        Dim r As Rectangle = .CursorRect
                        Dim p As New Point
                        p.X = e.X - Me.Map_MouseDx.DX
                        p.Y = e.Y - Me.Map_MouseDx.DY
                        If r.Contains(p) Then
                            ' Zones and regions are tested separately on the same rectangle hit,
                            ' so one object can feed both texts only if its Tag is of both types.
                            If TypeOf .Tag Is xr_universe_zone Then
                                Dim z As xr_universe_zone = CType(.Tag, xr_universe_zone)
                                ' Öĺíňđ íŕ ęŕđňĺ
                                Dim obj_loc As New PointF
                                obj_loc.X = .CursorRect.X + .CursorRect.Width / 2
                                obj_loc.Y = .CursorRect.Y + .CursorRect.Height / 2
                                ' Đŕäčóń
                                Dim r_out As Single = r.Width / 2
                                ' Ęđŕé őčňáîńňŕ
                                Dim dx_x, dx_y As Single
                                dx_x = p.X - obj_loc.X
                                dx_y = p.Y - obj_loc.Y
                                ' Âîçâđŕň ęâŕäđŕňíîăî ęîđíÿ
                                If System.Math.Sqrt(dx_x * dx_x + dx_y * dx_y) <= r_out Then
                                    Description = Replace(xr.Localize.Text("[4,11]"), "%%1", z.EmptyBuildcons)
                                End If
                                ' The owner prefix is added whenever the rectangle is hit, even
                                ' when the circle test failed, so it can also go in front of the
                                ' sector-level default text.
                                If Not z.Owner Is Nothing Then Description = xr.Get_Lang(localGalaxy.Factions(z.Owner).ShortName) + ". " + Description
                            End If
                            If TypeOf .Tag Is xr_universe_region Then
                                With CType(.Tag, xr_universe_region)
                                    ' Spheres, and cylinders when the vertical axis is Z, need the
                                    ' circle test. Cylinders under the Y axis and spline tubes
                                    ' count on the rectangle alone (the ElseIf branch). Any other
                                    ' BoundaryClass adds no wares.
                                    If (.BoundaryClass = "cylinder" And Me.Map_VerticalAxis = VerticalAxis.Axis_Z) Or _
                                       .BoundaryClass = "sphere" Then
                                        ' Öĺíňđ íŕ ęŕđňĺ
                                        Dim obj_loc As New PointF
                                        obj_loc.X = mapobj.CursorRect.X + mapobj.CursorRect.Width / 2
                                        obj_loc.Y = mapobj.CursorRect.Y + mapobj.CursorRect.Height / 2
                                        ' Đŕäčóń
                                        Dim r_out As Single = r.Width / 2
                                        ' Ęđŕé őčňáîńňŕ
                                        Dim dx_x, dx_y As Single
                                        dx_x = p.X - obj_loc.X
                                        dx_y = p.Y - obj_loc.Y
                                        ' Âîçâđŕň ęâŕäđŕňíîăî ęîđíÿ
                                        If System.Math.Sqrt(dx_x * dx_x + dx_y * dx_y) <= r_out Then
                                            If .Resources.Count > 0 Then
                                                For Each m In .Resources
                                                    Dim mname As String = xr.Get_Lang(CType(m, xr_ware).Name)
                                                    Dim addit As Boolean = False
                                                    ' The values are scanned for the name first, because
                                                    ' SortedList.Add throws ArgumentException on a key
                                                    ' that is already present.
                                                    For Each item As KeyValuePair(Of String, String) In Minerals
                                                        If item.Value = mname Then
                                                            addit = True
                                                            Exit For
                                                        End If
                                                    Next
                                                    If Not addit Then Minerals.Add(mname, mname)
                                                Next
                                            End If
                                        End If
                                    ElseIf (.BoundaryClass = "cylinder" And Me.Map_VerticalAxis = VerticalAxis.Axis_Y) Or _
                                           .BoundaryClass = "splinetube" Then
                                        If .Resources.Count > 0 Then
                                            For Each m In .Resources
                                                Dim mname As String = xr.Get_Lang(CType(m, xr_ware).Name)
                                                Dim addit As Boolean = False
                                                For Each item As KeyValuePair(Of String, String) In Minerals
                                                    If item.Value = mname Then
                                                        addit = True
                                                        Exit For
                                                    End If
                                                Next
                                                If Not addit Then Minerals.Add(mname, mname)
                                            Next
                                        End If
                                    End If
                                    ' Resources is rebuilt from all of Minerals after each region
                                    ' hit, so the last region processed shows the union of wares
                                    ' from every region hit so far.
                                    Resources = String.Empty
                                    For Each im As KeyValuePair(Of String, String) In Minerals
                                        If Len(Resources) Then
                                            Resources = Resources + ", " + im.Value
                                        Else
                                            Resources = Resources + im.Value
                                        End If
                                    Next
                                    If Len(Resources) Then Resources = Replace(xr.Localize.Text("[4,13]"), "%%1", Resources)
                                    ' Dangerous regions get the [4,14] text in front, even when no
                                    ' wares were listed.
                                    If .Danger Then
                                        Resources = xr.Localize.Text("[4,14]") + " " + Resources
                                    End If
                                End With
                            End If
                        End If
                    End With
                Next
            Case Map_Views.Zone
                ' Čěĺę äîńňóď ę âűáđŕííîěó ńĺęňîđó
                Dim cluster As xr_universe_cluster = localGalaxy.Clusters(Me.Map_Currents.ClusterKey)
                Dim sector As xr_universe_sector = cluster(Me.Map_Currents.SectorKey)
                ' Čěĺę äîńňóď ę âűáđŕííîé çîíĺ
                Dim zone As xr_universe_zone = sector(Me.Map_Currents.ZoneKey)
                ' Sunlight is shown as a percentage: CInt(0.1 × (Sunlight − 1) × 100). Sunlight
                ' 1.5 gives 5, 1 gives 0, and 0.8 gives −2, whose minus sign comes from the number
                ' itself.
                Dim sunlight As String = CStr(CInt(0.1 * (zone.Sunlight - 1) * 100)) + "%"
                ' Only positive values get an explicit "+", so the results read "+5%", "0%" and
                ' "−2%".
                If CInt(0.1 * (zone.Sunlight - 1) * 100) > 0 Then
                    Description = Replace(xr.Localize.Text("[4,12]"), "%%1", "+" + sunlight)
                Else
                    Description = Replace(xr.Localize.Text("[4,12]"), "%%1", sunlight)
                End If
                ' Ďđîńěŕňđčâŕĺě âńĺ ńóůĺńňâóţůčĺ îáúĺęňű íŕ ěŕď.
                ' Ńáîđ ôŕęňîâ
                Dim cursor_loc As New Point
                cursor_loc.X = e.X - Me.Map_MouseDx.DX
                cursor_loc.Y = e.Y - Me.Map_MouseDx.DY
                ' Rectangle test only. The first object under the cursor whose Tag has one of the
                ' handled types decides, since each such branch leaves the loop; objects of other
                ' types are skipped. With overlaps, the order of Map_Objects decides which one
                ' wins.
                For Each mapobj As map_object In Me.Map_Objects
                    With mapobj
                        If .CursorRect.Contains(cursor_loc) Then
                            ' Âçë˙ëč íŕ ęŕđňĺ
                            ' Ńňŕíöč˙ NPC
                            If TypeOf .Tag Is xr_universe_npc_station Then
                                With CType(.Tag, xr_universe_npc_station)
                                    ' The owner is looked up in the galaxy's factions, and the
                                    ' text changes only when a faction is found.
                                    Dim f As xr_universe_faction = CType(localGalaxy.Factions(.Owner), xr_universe_faction)
                                    If f IsNot Nothing Then
                                        Description = xr.Get_Lang(.Name) + " (" + xr.Get_Lang(f.Name) + ")"
                                    End If
                                End With
                                ' Only stations get the Help cursor, and they are also what
                                ' MouseDoubleClick opens.
                                CurrentCursor = Cursors.Help
                                Exit For
                            End If
                            ' Ńňŕíöč˙ čăđîęŕ
                            If TypeOf .Tag Is user_station Then
                                With CType(.Tag, user_station)
                                    Dim t2 As String = xr.Localize.Text("[4,23]")
                                    Description = xr.Get_Lang(.Name) + " (" + t2 + ")"
                                End With
                                CurrentCursor = Cursors.Help
                                Exit For
                            End If
                            ' Ńŕéň ďîńňđîéęč ńňŕíöčč
                            If TypeOf .Tag Is xr_universe_buildcon Then
                                With CType(.Tag, xr_universe_buildcon)
                                    If IsNothing(.Station) Then
                                        ' An empty site shows text [4,16]; an occupied one shows
                                        ' the station's localized name.
                                        Description = xr.Localize.Text("[4,16]")
                                    Else
                                        Description = xr.Get_Lang(.Station.Name)
                                    End If
                                End With
                                Exit For
                            End If
                            ' Ďđűćîę
                            If TypeOf .Tag Is xr_universe_jumpbeacon Then
                                Description = xr.Localize.Text("[4,22]")
                                Exit For
                            End If
                            ' Ĺńňü âîđîňäŕ
                            If TypeOf .Tag Is xr_universe_wormhole Then
                                Description = xr.Get_Lang("{20109,4901}")
                                Exit For
                            End If
                            ' Ňî÷ęŕ ďĺđĺőîäŕ
                            If TypeOf .Tag Is xr_universe_zone_gate Then
                                Dim gate As xr_universe_zone_gate = CType(.Tag, xr_universe_zone_gate)
                                Select Case gate.WayType
                                    ' A highway gate describes the far end of its way: an entry
                                    ' gate names the zone at the exit point and an exit gate the
                                    ' zone at the entry point, both looked up in the highway's
                                    ' sector.
                                    Case xr_universe_zone_gate.WayTypes.Highway
                                        Dim hw As xr_universe_highway = CType(gate.Way, xr_universe_highway)
                                        Dim sc As xr_universe_sector = hw.Sector
                                        Select Case gate.GateType
                                            Case xr_universe_zone_gate.GateTypes.EntryGate
                                                ' Âőîä
                                                Dim z As xr_universe_zone = sc(gate.Way.ExitPoint.Zone)
                                                Description = Replace(xr.Localize.Text("[4,20]"), "%%1", xr.Get_Lang(z.Name))
                                            Case xr_universe_zone_gate.GateTypes.ExitGate
                                                ' Âűőîä
                                                Dim z As xr_universe_zone = sc(gate.Way.EntryPoint.Zone)
                                                Description = Replace(xr.Localize.Text("[4,21]"), "%%1", xr.Get_Lang(z.Name))
                                        End Select
                                    Case xr_universe_zone_gate.WayTypes.JumpWay
                                        ' äë˙ âűőîäŕ îňńţäŕ - ńďčńîę çâ¸çäíűő ńčńňĺě, äîńňóďíűő äë˙ ďđűćęŕ
                                        ' Äë˙ âőîäŕ - íĺ.cň ďóíęňîâ âűőîäŕ
                                        Dim jw As xr_universe_jumpway = CType(gate.Way, xr_universe_jumpway)
                                        If Not jw Is Nothing Then
                                            Dim galaxy As xr_universe_galaxy = jw.Galaxy
                                            Dim jumpCluster As xr_universe_cluster = CType(galaxy.Clusters(Me.Map_Currents.ClusterKey), xr_universe_cluster)
                                            Dim ClusterName As String = xr.Get_Lang(jumpCluster.Name)
                                            ' Each destination whose cluster has a different
                                            ' localized name from the current cluster overwrites
                                            ' Description, so only the last one shows. If every
                                            ' destination is in the current cluster, the sunlight
                                            ' text stays.
                                            For Each d As xr_universe_jumpway_destination In gate.Way.Destinations
                                                ' Âű˙âčě íŕçâŕíčĺ ęëŕńňĺđŕ
                                                Dim cn As String = xr.Get_Lang(galaxy.Clusters(d.Cluster).Name)
                                                If ClusterName <> cn Then
                                                    Description = Replace(xr.Localize.Text("[4,17]"), "%%1", cn)
                                                End If
                                            Next
                                        Else
                                            ' Used when gate.Way is Nothing, since the CType then
                                            ' yields Nothing.
                                            Description = xr.Localize.Text("[4,24]")
                                        End If
                                    ' Same pattern one level up: sector highway gates name the
                                    ' sector at the other end, looked up in the way's cluster.
                                    Case xr_universe_zone_gate.WayTypes.SecHighway
                                        Dim sw As xr_universe_sechighway = CType(gate.Way, xr_universe_sechighway)
                                        Dim cl As xr_universe_cluster = sw.Cluster
                                        Select Case gate.GateType
                                            Case xr_universe_zone_gate.GateTypes.EntryGate
                                                ' Âőîä
                                                Dim s As xr_universe_sector = cl(gate.Way.ExitPoint.Sector)
                                                Description = Replace(xr.Localize.Text("[4,18]"), "%%1", xr.Get_Lang(s.Name))
                                            Case xr_universe_zone_gate.GateTypes.ExitGate
                                                ' Âűőîä
                                                Dim s As xr_universe_sector = cl(gate.Way.EntryPoint.Sector)
                                                Description = Replace(xr.Localize.Text("[4,19]"), "%%1", xr.Get_Lang(s.Name))
                                        End Select
                                End Select
                                Exit For
                            End If
                        End If
                    End With
                Next
        End Select
        ' Âűâîä îďčńŕíč˙
        Me.Label_Map_Description.Text = Description
        ' Update repaints each label at once rather than waiting while mouse events keep arriving.
        Me.Label_Map_Description.Update()
        ' Âűâîä ď˙ňíŕ ńóůĺńňâóţůčő đĺńóđńîâ
        Me.Label_Map_Resources.Text = Resources
        Me.Label_Map_Resources.Update()
        ' Óńňŕíîâęŕ íóćíîăî óęŕçŕňĺëŕ
        Me.Cursor = CurrentCursor
    End Sub
    ''' <summary>
    ''' Each wheel event changes the scale by 0.1, whatever the size of Delta. A negative delta
    ''' raises it and a positive one lowers it. The bound is checked before the step, so the value
    ''' can pass 3.3 or 0.2 by up to one step.
    ''' </summary>
    Private Sub Universe_Map_Panel_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Universe_Map_Panel.MouseWheel
        ' Delta is an Integer used as a Boolean: zero skips everything, any other value counts as
        ' a scroll.
        If e.Delta Then
            If e.Delta < 0 Then
                If Me.Map_UserScale < 3.3 Then
                    Me.Map_UserScale += 0.1
                    Me.Universe_Map_Panel.Refresh()
                End If
            Else
                If Me.Map_UserScale > 0.2 Then
                    Me.Map_UserScale -= 0.1
                    Me.Universe_Map_Panel.Refresh()
                End If
            End If
        End If
    End Sub
End Class
