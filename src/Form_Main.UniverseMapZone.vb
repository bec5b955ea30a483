' Draws one zone of the universe map onto a buffered graphics surface and records a clickable
' rectangle for every object it draws. Universe_DrawZone finds the zone by key in the selected
' galaxy (or the standard galaxy) and updates the map labels and buttons. It then scales the
' zone's bounding box to the visible area and moves the origin to the panel centre plus the pan
' offset. Next it draws the axes through Universe_Map_DrawAxes, then gates, jump beacons and
' wormholes, NPC stations, NPC stations on build sites, and finally build sites or the user
' stations placed on them, in that order. Each drawn item goes into Map_Objects with its panel
' rectangle and the object itself as Tag.
Partial Public Class Form_Main
    Inherits Form

    ''' <summary>
    ''' Paints the zone whose Key equals ZoneKey. If no zone matches, the surface is only cleared to
    ''' black, the labels and buttons keep their previous contents, and Map_Objects is not replaced.
    ''' </summary>
    Private Sub Universe_DrawZone(ByVal e As BufferedGraphics, ByVal ZoneKey As String)

        Dim DrawShipyard As Boolean = True

        Dim g As Graphics = e.Graphics

        'Search Specialist
        Dim SearchSpecialist As Boolean = False
        ' XRU is both the galaxy searched for the zone and the source of faction lookups below.
        ' Specialist search is only enabled for a selected, non-standard galaxy; in every other
        ' case SearchSpecialist stays False, so no "s" markers are drawn.
        Dim XRU As xr_universe_galaxy
        If SelectedUniverse Is Nothing Then
            XRU = xr.StandartGalaxy
            GroupSearchSpecialists.Enabled = False
        Else
            XRU = SelectedUniverse.Galaxy
            If SelectedUniverse.Galaxy.IsStandartGalaxy = True Then
                GroupSearchSpecialists.Enabled = False
            Else
                GroupSearchSpecialists.Enabled = True
                SearchSpecialist = Check_SearchSpecialist.Checked
            End If
        End If


        Dim Z_Cluster As xr_universe_cluster = Nothing
        Dim Z_ClusterKey As String = ""
        Dim Z_Sector As xr_universe_sector = Nothing
        Dim Z_SectorKey As String = ""
        Dim Z_Zone As xr_universe_zone = Nothing
        ' Z_Zone_Found is the only reliable result of the search: if a loop runs to its end
        ' without a match, its loop variable still holds the last item visited.
        Dim Z_Zone_Found As Boolean = False

        ' Half the side length in pixels of the square drawn for gates, jumps and stations, so
        ' each marker is 12 by 12 pixels.
        Dim gateScale As Integer = 6

        g.Clear(Color.Black)

        'Get Zone, Sector and Cluster infos

        For Each Z_Cluster In XRU.Clusters
            Z_ClusterKey = Z_Cluster.Name
            For Each Z_Sector In Z_Cluster.Sectors
                Z_SectorKey = Z_Sector.Name
                For Each Z_Zone In Z_Sector.Zones
                    If Z_Zone.Key = ZoneKey Then
                        Z_Zone_Found = True
                        Exit For
                    End If
                Next
                ' Exit For leaves only the innermost loop, so the flag is checked again at each
                ' outer level to stop with Z_Cluster, Z_Sector and Z_Zone still holding the match.
                If Z_Zone_Found = True Then Exit For
            Next
            If Z_Zone_Found = True Then Exit For
        Next

        If Z_Zone_Found = True Then

            Dim Z_Size As xr_universe_size = Z_Zone.Size
            Dim V_Size As Double = 0
            Dim MaxWid As Double = Z_Size.Width
            Dim MaxHei As Double

            ' Leaves a 20 pixel margin inside the visible area; these values are also the axis
            ' lengths passed to Universe_Map_DrawAxes.
            MaxHei = g.VisibleClipBounds.Height - 20
            MaxWid = g.VisibleClipBounds.Width - 20

            ' Fills the %%1 placeholder of the localized caption with the path galaxy > cluster >
            ' sector > zone, each part localized through Get_Lang.
            Label_Map.Text = Replace(xr.Localize.Text("[4,10]"), "%%1", xr.Get_Lang(XRU.Name) & " > " & xr.Get_Lang(Z_ClusterKey) & " > " & xr.Get_Lang(Z_SectorKey) & " > " & xr.Get_Lang(Z_Zone.Name))
            With Button_Map_Back
                .Text = xr.Get_Lang(Z_SectorKey)
                .Enabled = True
            End With

            Label_Map_Description.Text = ""
            Label_Map_Resources.Text = ""
            ' Balance is available only when the zone holds user stations or at least one NPC
            ' station.
            If Z_Zone.HasUserStations = False And Z_Zone.NPCStationsCount = 0 Then
                Button_Balance.Enabled = False
            Else
                Button_Balance.Enabled = True
            End If

            ' The larger of Length and Height is fitted to the vertical space and Width to the
            ' horizontal space, whichever vertical axis is shown.
            If Z_Size.Length >= Z_Size.Height Then
                V_Size = Z_Size.Length
            Else
                V_Size = Z_Size.Height
            End If

            ' Worked example: Width 240000, Length 150000 and a 820x620 clip give MaxWid 800 and
            ' MaxHei 600, so 150000/600 = 250 and 240000/800 = 300. The larger value, 300, times
            ' Map_UserScale is used, which makes the whole zone fit in both directions at a user
            ' scale of 1.
            Dim UserScale As Double = 0
            Dim ScaleByWid As Double = V_Size / MaxHei
            Dim ScaleByHei As Double = Z_Size.Width / MaxWid

            If ScaleByHei > ScaleByWid Then
                UserScale = ScaleByHei * Map_UserScale
            Else
                UserScale = ScaleByWid * Map_UserScale
            End If
            ' Guards the divisions below when Map_UserScale is 0 or the zone has zero size.
            If UserScale = 0 Then UserScale = 1

            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            ' From here on, point (0,0) is the panel centre shifted by the mouse pan offset, and
            ' every object is placed relative to the zone centre.
            g.TranslateTransform((g.VisibleClipBounds.Width / 2) + Map_MouseDx.DX, (g.VisibleClipBounds.Height / 2) + Map_MouseDx.DY)

            Universe_Map_DrawAxes(g, MaxWid, MaxHei, Map_VerticalAxis)

            ' Centre of the zone's box. An object at this position lands on the axes' crossing
            ' point.
            Dim SX As Double = Z_Size.X + Z_Size.Width / 2
            Dim SY As Double = Z_Size.Y + Z_Size.Height / 2
            Dim SZ As Double = Z_Size.Z + Z_Size.Length / 2

            Dim Draw_Format As New StringFormat
            With Draw_Format
                .Alignment = StringAlignment.Center
                .LineAlignment = StringAlignment.Center
            End With

            Dim Draw_Font As New Font(Universe_Map_Panel.Font, FontStyle.Regular)
            ' Rebuilt on every successful draw, so it only holds objects of the zone currently
            ' shown.
            Map_Objects = New Collection

            'Draw Gates
            For Each Gate As xr_universe_zone_gate In Z_Zone.Gates
                ' World units are divided by UserScale to get pixels. Y is negated because screen
                ' y grows downward, so larger world values appear higher. Map_VerticalAxis picks
                ' whether world Z or Y is shown vertically.
                Dim X As Single = (Gate.Position.X - SX) / UserScale
                Dim Y As Single = 0
                If Map_VerticalAxis = VerticalAxis.z Then
                    Y = -(Gate.Position.Z - SZ) / UserScale
                Else
                    Y = -(Gate.Position.Y - SY) / UserScale
                End If

                ' Rectangle holds integers, so the Single results are rounded on assignment; for
                ' example, X = 10.4 gives Cursor.X = 4.
                Dim Cursor As Rectangle = Nothing
                Cursor.X = X - gateScale
                Cursor.Y = Y - gateScale
                Cursor.Width = gateScale * 2
                Cursor.Height = gateScale * 2

                Dim DrawColor As Brush = Brushes.LightGreen
                Dim Pen_Frame As Pen = Nothing
                Dim Pen_Content As Pen = Nothing
                ' WayType sets a 3 pixel dark frame drawn under a 1 pixel light outline. Unknown
                ' types get black pens.
                Select Case Gate.WayType
                    Case xr_universe_zone_gate.WayTypes.Highway
                        Pen_Frame = New Pen(Brushes.Green, 3)
                        Pen_Content = New Pen(Brushes.LightGreen, 1)
                        DrawColor = Brushes.LightGreen
                    Case xr_universe_zone_gate.WayTypes.SecHighway
                        Pen_Frame = New Pen(Brushes.Blue, 3)
                        Pen_Content = New Pen(Brushes.LightBlue, 1)
                        DrawColor = Brushes.LightBlue
                    Case xr_universe_zone_gate.WayTypes.JumpWay
                        Pen_Frame = New Pen(Brushes.OrangeRed, 3)
                        Pen_Content = New Pen(Brushes.Orange, 1)
                        DrawColor = Brushes.Orange
                    Case Else
                        Pen_Frame = New Pen(Brushes.Black, 3)
                        Pen_Content = New Pen(Brushes.Black, 1)
                        DrawColor = Brushes.Black
                End Select

                g.DrawEllipse(Pen_Frame, Cursor)
                g.DrawEllipse(Pen_Content, Cursor)
                ' LineCap refers to the same object as ArrowCap, so both assignments set one arrow
                ' cap. The cap is disposed only after the line is drawn.
                Dim ArrowCap As New Drawing2D.AdjustableArrowCap(2, 2)
                Dim LineCap As Drawing2D.CustomLineCap = ArrowCap
                Select Case Gate.GateType
                    ' An exit gate gets an arrow from the centre pointing right, past the circle.
                    ' An entry gate gets a line starting 12 pixels left of the centre that points
                    ' inward. A jump gate gets arrowheads at both ends.
                    Case xr_universe_zone_gate.GateTypes.ExitGate
                        Pen_Content.CustomEndCap = ArrowCap
                        Pen_Content.CustomEndCap = LineCap
                        g.DrawLine(Pen_Content, X, Y, X + gateScale * 2 + 1, Y)
                    Case xr_universe_zone_gate.GateTypes.EntryGate
                        Pen_Content.CustomEndCap = ArrowCap
                        Pen_Content.CustomEndCap = LineCap
                        g.DrawLine(Pen_Content, X - gateScale * 2, Y, X + 2, Y)
                    Case xr_universe_zone_gate.GateTypes.JumpGate
                        Pen_Content.CustomEndCap = ArrowCap
                        Pen_Content.CustomEndCap = LineCap
                        Pen_Content.CustomStartCap = ArrowCap
                        Pen_Content.CustomStartCap = LineCap
                        g.DrawLine(Pen_Content, X - 2, Y, X + gateScale * 2 + 1, Y)
                End Select
                Pen_Frame.Dispose()
                Pen_Content.Dispose()
                ArrowCap.Dispose()

                ' Moves the rectangle out of the translated drawing space by adding half the
                ' visible width and height, which is the centring part of the transform.
                ' Map_MouseDx is not added here.
                Cursor.X += g.VisibleClipBounds.Width / 2
                Cursor.Y += g.VisibleClipBounds.Height / 2

                Map_Objects.Add(New map_object With {.CursorRect = Cursor, .Tag = Gate})
            Next

            'Draw Jumps
            For Each obj In Z_Zone.Connections
                ' Only jump beacons and wormholes in Connections are drawn and made clickable;
                ' other connection types are skipped.
                If TypeOf (obj) Is xr_universe_jumpbeacon Then
                    Dim Jump As xr_universe_jumpbeacon = obj
                    Dim X As Single = (Jump.Position.X - SX) / UserScale
                    Dim Y As Single = 0
                    If Map_VerticalAxis = VerticalAxis.z Then
                        Y = -(Jump.Position.Z - SZ) / UserScale
                    Else
                        Y = -(Jump.Position.Y - SY) / UserScale
                    End If
                    Dim JumpScale As Integer = gateScale
                    Dim Cursor As Rectangle = Nothing
                    Cursor.X = X - JumpScale
                    Cursor.Y = Y - JumpScale
                    Cursor.Width = JumpScale * 2
                    Cursor.Height = JumpScale * 2

                    Dim Pen_Frame As New Pen(Brushes.OrangeRed, 3)
                    Dim Pen_Content As New Pen(Brushes.Orange, 1)

                    ' Draws a cross through the circle's centre, with each arm stopping 3 pixels
                    ' inside the box edge.
                    Dim CursorPoint_X As Integer = CInt(Cursor.X + Cursor.Width / 2)
                    Dim CursorPoint_Y As Integer = CInt(Cursor.Y + Cursor.Height / 2)
                    g.DrawLine(Pen_Frame, CursorPoint_X, Cursor.Y + 3, CursorPoint_X, Cursor.Y + Cursor.Height - 3)
                    g.DrawLine(Pen_Frame, Cursor.X + 3, CursorPoint_Y, Cursor.X + Cursor.Width - 3, CursorPoint_Y)
                    g.DrawLine(Pen_Content, CursorPoint_X, Cursor.Y + 3, CursorPoint_X, Cursor.Y + Cursor.Height - 3)
                    g.DrawLine(Pen_Content, Cursor.X + 3, CursorPoint_Y, Cursor.X + Cursor.Width - 3, CursorPoint_Y)
                    g.DrawEllipse(Pen_Frame, Cursor)
                    g.DrawEllipse(Pen_Content, Cursor)

                    Cursor.X += g.VisibleClipBounds.Width / 2
                    Cursor.Y += g.VisibleClipBounds.Height / 2

                    Map_Objects.Add(New map_object With {.CursorRect = Cursor, .Tag = Jump})
                    Pen_Frame.Dispose()
                    Pen_Content.Dispose()

                ElseIf TypeOf (obj) Is xr_universe_wormhole Then
                    ' Uses the same circle-and-cross shape as a jump beacon, but in blue instead
                    ' of orange.
                    Dim Hole As xr_universe_wormhole = obj
                    Dim X As Single = (Hole.Position.X - SX) / UserScale
                    Dim Y As Single = 0
                    If Map_VerticalAxis = VerticalAxis.z Then
                        Y = -(Hole.Position.Z - SZ) / UserScale
                    Else
                        Y = -(Hole.Position.Y - SY) / UserScale
                    End If
                    Dim HoleScale As Integer = gateScale
                    Dim Cursor As Rectangle = Nothing
                    Cursor.X = X - HoleScale
                    Cursor.Y = Y - HoleScale
                    Cursor.Width = HoleScale * 2
                    Cursor.Height = HoleScale * 2

                    Dim Pen_Frame As New Pen(Brushes.Blue, 3)
                    Dim Pen_Content As New Pen(Brushes.LightBlue, 1)

                    Dim CursorPoint_X As Integer = CInt(Cursor.X + Cursor.Width / 2)
                    Dim CursorPoint_Y As Integer = CInt(Cursor.Y + Cursor.Height / 2)
                    g.DrawLine(Pen_Frame, CursorPoint_X, Cursor.Y + 3, CursorPoint_X, Cursor.Y + Cursor.Height - 3)
                    g.DrawLine(Pen_Frame, Cursor.X + 3, CursorPoint_Y, Cursor.X + Cursor.Width - 3, CursorPoint_Y)
                    g.DrawLine(Pen_Content, CursorPoint_X, Cursor.Y + 3, CursorPoint_X, Cursor.Y + Cursor.Height - 3)
                    g.DrawLine(Pen_Content, Cursor.X + 3, CursorPoint_Y, Cursor.X + Cursor.Width - 3, CursorPoint_Y)
                    g.DrawEllipse(Pen_Frame, Cursor)
                    g.DrawEllipse(Pen_Content, Cursor)

                    Cursor.X += g.VisibleClipBounds.Width / 2
                    Cursor.Y += g.VisibleClipBounds.Height / 2

                    Map_Objects.Add(New map_object With {.CursorRect = Cursor, .Tag = Hole})
                    Pen_Frame.Dispose()
                    Pen_Content.Dispose()

                End If
            Next

            'Draw normal NPC stations
            For Each NPCStation As xr_universe_npc_station In Z_Zone.NPC_Stations
                Dim X As Single = (NPCStation.Position.X - SX) / UserScale
                Dim Y As Single = 0
                If Map_VerticalAxis = VerticalAxis.z Then
                    Y = -(NPCStation.Position.Z - SZ) / UserScale
                Else
                    Y = -(NPCStation.Position.Y - SY) / UserScale
                End If

                Dim Cursor As Rectangle = Nothing
                Cursor.X = X - gateScale
                Cursor.Y = Y - gateScale
                Cursor.Width = gateScale * 2
                Cursor.Height = gateScale * 2

                ' Stations are gray by default and turn red when the owning faction's relation to
                ' "player" is at or below relationEnemyForPlayer. Without an owner or a known
                ' faction they stay gray.
                Dim DrawColor As New SolidBrush(Color.LightGray)
                Dim Pen_Frame As New Pen(Brushes.Gray, 3)
                If Not NPCStation.Owner Is Nothing Then
                    Dim UserFaction As xr_universe_faction = XRU.Factions(NPCStation.Owner)
                    If Not UserFaction Is Nothing Then
                        If UserFaction.Relation("player") <= relationEnemyForPlayer Then
                            DrawColor.Color = Color.DarkRed
                            Pen_Frame.Color = Color.Red
                        End If
                    End If
                End If

                g.DrawRectangle(Pen_Frame, Cursor)
                g.FillRectangle(DrawColor, Cursor)
                Pen_Frame.Dispose()
                DrawColor.Dispose()

                ' A shipyard gets a black triangle pointing up, set 1 pixel inside the square.
                If NPCStation.Station IsNot Nothing AndAlso NPCStation.Station.IsShipyard Then
                    Dim Triangle(2) As Point
                    Triangle(0) = New Point(CInt(X), CInt(Y - gateScale + 1))
                    Triangle(1) = New Point(CInt(X - gateScale + 1), CInt(Y + gateScale - 1))
                    Triangle(2) = New Point(CInt(X + gateScale - 1), CInt(Y + gateScale - 1))
                    g.FillPolygon(Brushes.Black, Triangle)
                End If

                Dim T As String = xr.Get_Lang(NPCStation.Name)
                Dim UserOwner As xr_universe_faction = XRU.Factions(NPCStation.Owner)
                ' If the owner faction has a short name, the label becomes the localized short
                ' name followed by the station name with each space turned into a line break. For
                ' example, "Trade Station" is shown as "Trade" and "Station" on separate lines.
                If Not UserOwner Is Nothing Then If Not UserOwner.ShortName Is Nothing Then T = xr.Get_Lang(UserOwner.ShortName) & " " & Replace(T, " ", vbNewLine)

                ' A trailing "*" marks a station whose data has changed.
                If NPCStation.Station IsNot Nothing AndAlso NPCStation.Station.HasChanged Then T &= "*"

                Dim TextSize As SizeF = g.MeasureString(T, Draw_Font)
                Dim TextX As Integer = CInt(Cursor.X + Cursor.Width / 2)
                ' The text is centred both ways at TextY + 3, so its top edge sits at the marker
                ' centre + 6 + 3. That is 3 pixels below the square's bottom edge at centre + 6.
                Dim TextY As Integer = CInt(Cursor.Y + Cursor.Height / 2 + TextSize.Height / 2 + gateScale)

                Dim TextColor As Brush
                TextColor = Brushes.WhiteSmoke
                g.DrawString(T, Draw_Font, TextColor, TextX, TextY + 3, Draw_Format)

                ' AndAlso means Combo_Specialists.SelectedItem is only read when specialist search
                ' is on.
                If SearchSpecialist = True AndAlso NPCStation.HasSpecialist(Combo_Specialists.SelectedItem.Id) Then
                    Dim NewFont As Font = New Font(Universe_Map_Panel.Font, FontStyle.Bold)
                    TextSize = g.MeasureString("s", NewFont)
                    ' Draws a black backing box, then a cyan "s" centred on the square's top-left
                    ' corner.
                    g.FillRectangle(Brushes.Black, Cursor.Left - TextSize.Width, Cursor.Top - TextSize.Height, TextSize.Width, TextSize.Height)
                    g.DrawString("s", NewFont, Brushes.Cyan, Cursor.Left - TextSize.Width / 2, Cursor.Top - TextSize.Height / 2, Draw_Format)
                    NewFont.Dispose()
                End If


                Cursor.X += g.VisibleClipBounds.Width / 2
                Cursor.Y += g.VisibleClipBounds.Height / 2

                Map_Objects.Add(New map_object With {.CursorRect = Cursor, .Tag = NPCStation})

            Next

            'Draw Buildcons NPC Stations
            For Each SpaceCon As xr_universe_buildcon In Z_Zone.BuildconsNPC
                ' Build sites that do not carry an NPC station are skipped without a map object.
                Dim NPCStation As xr_universe_npc_station = SpaceCon.NPC_Station
                If IsNothing(NPCStation) Then Continue For
                Dim X As Single = (NPCStation.Position.X - SX) / UserScale
                Dim Y As Single = 0
                If Map_VerticalAxis = VerticalAxis.z Then
                    Y = -(NPCStation.Position.Z - SZ) / UserScale
                Else
                    Y = -(NPCStation.Position.Y - SY) / UserScale
                End If

                Dim Cursor As Rectangle = Nothing
                Cursor.X = X - gateScale
                Cursor.Y = Y - gateScale
                Cursor.Width = gateScale * 2
                Cursor.Height = gateScale * 2

                Dim DrawColor As New SolidBrush(Color.LightGray)
                Dim Pen_Frame As New Pen(Brushes.Gray, 3)
                If Not NPCStation.Owner Is Nothing Then
                    Dim UserFaction As xr_universe_faction = XRU.Factions(NPCStation.Owner)
                    If Not UserFaction Is Nothing Then
                        If UserFaction.Relation("player") <= relationEnemyForPlayer Then
                            DrawColor.Color = Color.DarkRed
                            Pen_Frame.Color = Color.Red
                        End If
                    End If
                End If

                g.DrawRectangle(Pen_Frame, Cursor)
                g.FillRectangle(DrawColor, Cursor)
                Pen_Frame.Dispose()
                DrawColor.Dispose()

                If NPCStation.Station IsNot Nothing AndAlso NPCStation.Station.IsShipyard Then
                    Dim Triangle(2) As Point
                    Triangle(0) = New Point(CInt(X), CInt(Y - gateScale + 1))
                    Triangle(1) = New Point(CInt(X - gateScale + 1), CInt(Y + gateScale - 1))
                    Triangle(2) = New Point(CInt(X + gateScale - 1), CInt(Y + gateScale - 1))
                    g.FillPolygon(Brushes.Black, Triangle)
                End If

                Dim T As String = xr.Get_Lang(NPCStation.Name)
                Dim UserOwner As xr_universe_faction = XRU.Factions(NPCStation.Owner)
                If Not UserOwner Is Nothing Then If Not UserOwner.ShortName Is Nothing Then T = xr.Get_Lang(UserOwner.ShortName) & " " & Replace(T, " ", vbNewLine)

                If Not NPCStation.Station Is Nothing AndAlso NPCStation.Station.HasChanged Then T &= "*"

                Dim TextSize As SizeF = g.MeasureString(T, Draw_Font)
                Dim TextX As Integer = CInt(Cursor.X + Cursor.Width / 2)
                Dim TextY As Integer = CInt(Cursor.Y + Cursor.Height / 2 + TextSize.Height / 2 + gateScale)

                Dim TextColor As Brush
                TextColor = Brushes.WhiteSmoke
                g.DrawString(T, Draw_Font, TextColor, TextX, TextY + 3, Draw_Format)

                ' Same marker as above, but drawn in YellowGreen with no black backing box.
                If SearchSpecialist = True AndAlso NPCStation.HasSpecialist(Combo_Specialists.SelectedItem.Id) Then
                    TextColor = Brushes.YellowGreen
                    Dim NewFont As Font = New Font(Universe_Map_Panel.Font, FontStyle.Bold)
                    TextSize = g.MeasureString("s", NewFont)
                    g.DrawString("s", NewFont, TextColor, Cursor.Left - TextSize.Width / 2, Cursor.Top - TextSize.Height / 2, Draw_Format)
                    NewFont.Dispose()
                End If

                Cursor.X += g.VisibleClipBounds.Width / 2
                Cursor.Y += g.VisibleClipBounds.Height / 2

                Map_Objects.Add(New map_object With {.CursorRect = Cursor, .Tag = NPCStation})

            Next

            'Draw Buildcons
            For Each Buildcon As xr_universe_buildcon In Z_Zone.Buildcons

                Dim X As Single = (Buildcon.Position.X - SX) / UserScale
                Dim Y As Single = 0
                If Map_VerticalAxis = VerticalAxis.z Then
                    Y = -(Buildcon.Position.Z - SZ) / UserScale
                Else
                    Y = -(Buildcon.Position.Y - SY) / UserScale
                End If

                Dim Cursor As Rectangle
                Dim FrameColor As Pen = Nothing
                Dim DrawColor As Brush = Nothing
                Dim TextColor As Brush = Nothing

                Dim UserStation As user_station = Nothing
                ' The user station on this build site is looked up by zone key and build site key.
                ' With no complex selected, every build site is drawn as empty.
                If Not SelectedComplex Is Nothing Then UserStation = SelectedComplex.GetStationByBuildcon(Z_Zone.Key, Buildcon.Key)

                If UserStation Is Nothing Then
                    ' An empty build site is a smaller 8 by 8 blue and cyan X. Its map object is
                    ' tagged with the build site, not a station.
                    Dim Scale As Integer = gateScale - 2
                    Cursor.X = X - Scale
                    Cursor.Y = Y - Scale
                    Cursor.Width = Scale * 2
                    Cursor.Height = Scale * 2

                    Dim Pen_Frame As New Pen(Brushes.Blue, 3)
                    Dim Pen_Content As New Pen(Brushes.Cyan, 1)
                    g.DrawLine(Pen_Frame, Cursor.X, Cursor.Y, Cursor.X + Cursor.Width, Cursor.Y + Cursor.Height)
                    g.DrawLine(Pen_Frame, Cursor.X, Cursor.Y + Cursor.Height, Cursor.X + Cursor.Width, Cursor.Y)
                    g.DrawLine(Pen_Content, Cursor.X, Cursor.Y, Cursor.X + Cursor.Width, Cursor.Y + Cursor.Height)
                    g.DrawLine(Pen_Content, Cursor.X, Cursor.Y + Cursor.Height, Cursor.X + Cursor.Width, Cursor.Y)
                    Pen_Frame.Dispose()
                    Pen_Content.Dispose()

                    Cursor.X += g.VisibleClipBounds.Width / 2
                    Cursor.Y += g.VisibleClipBounds.Height / 2

                    Map_Objects.Add(New map_object With {.CursorRect = Cursor, .Tag = Buildcon})
                    Continue For
                Else
                    Cursor.X = X - gateScale
                    Cursor.Y = Y - gateScale
                    Cursor.Width = gateScale * 2
                    Cursor.Height = gateScale * 2

                    FrameColor = Nothing
                    DrawColor = Nothing

                    ' A user station that exists is green; a planned one is blue with cyan fill
                    ' and text. Either way, the map object is tagged with the user station.
                    Select Case UserStation.Exists
                        Case True
                            FrameColor = New Pen(Brushes.Green, 3)
                            DrawColor = Brushes.LightGreen
                            TextColor = Brushes.LightGreen
                        Case False
                            FrameColor = New Pen(Brushes.Blue, 3)
                            DrawColor = Brushes.Cyan
                            TextColor = Brushes.Cyan
                    End Select

                    g.DrawRectangle(FrameColor, Cursor)
                    FrameColor.Dispose()
                    g.FillRectangle(DrawColor, Cursor)

                    If UserStation.IsShipyard Then
                        Dim Triangle(2) As Point
                        Triangle(0) = New Point(CInt(X), CInt(Y - gateScale + 1))
                        Triangle(1) = New Point(CInt(X - gateScale + 1), CInt(Y + gateScale - 1))
                        Triangle(2) = New Point(CInt(X + gateScale - 1), CInt(Y + gateScale - 1))
                        g.FillPolygon(Brushes.Black, Triangle)
                    End If

                    Dim T As String = xr.Get_Lang(UserStation.Name)
                    ' User station labels get no owner prefix; only spaces are turned into line
                    ' breaks.
                    T = Replace(T, " ", vbNewLine)
                    If UserStation.HasChanged = True Then T &= "*"
                    Dim TextSize As SizeF = g.MeasureString(T, Draw_Font)
                    Dim TextX As Integer = CInt(Cursor.X + Cursor.Width / 2)
                    Dim TextY As Integer = CInt(Cursor.Y + Cursor.Height / 2 + TextSize.Height / 2 + gateScale)
                    g.DrawString(T, Draw_Font, TextColor, TextX, TextY + 3, Draw_Format)

                    Cursor.X += g.VisibleClipBounds.Width / 2
                    Cursor.Y += g.VisibleClipBounds.Height / 2

                    Map_Objects.Add(New map_object With {.CursorRect = Cursor, .Tag = UserStation})
                    Continue For
                End If

            Next

            Draw_Font.Dispose()
            Draw_Format.Dispose()

        End If

        ' Runs whether or not the zone was found, so later drawing on this Graphics starts
        ' untransformed.
        g.ResetTransform()

    End Sub

    ''' <summary>
    ''' Draws the axes through the current origin, which Universe_DrawZone has already moved to the
    ''' panel centre. It labels the horizontal axis "x" and the vertical axis "z" or "y", following
    ''' VAxis.
    ''' </summary>
    Private Sub Universe_Map_DrawAxes(ByVal g As Graphics, ByVal MapWidth As Single, ByVal MapHeight As Single, ByVal VAxis As VerticalAxis)

        Dim DrawFont As New Font(Panel_UniverseWare.Font, FontStyle.Regular)
        Dim DrawBrush As Brush = Brushes.DimGray
        Dim DrawPen As New Pen(Brushes.DimGray, 1)

        ' The horizontal axis spans MapWidth, centred on the origin, and its label sits at the
        ' left end.
        g.DrawLine(DrawPen, -MapWidth / 2, 0, MapWidth / 2, 0)
        g.DrawString("x", DrawFont, DrawBrush, -MapWidth / 2, 0)

        Dim V_Axis As String
        If VAxis = VerticalAxis.z Then
            V_Axis = "z"
        Else
            V_Axis = "y"
        End If

        g.DrawLine(DrawPen, 0, -MapHeight / 2, 0, MapHeight / 2)
        ' The vertical axis label is placed 2 pixels right of the axis and 10 pixels below its top
        ' end.
        g.DrawString(V_Axis, DrawFont, DrawBrush, 2, -MapHeight / 2 + 10)
        DrawFont.Dispose()
        DrawPen.Dispose()

    End Sub

End Class
