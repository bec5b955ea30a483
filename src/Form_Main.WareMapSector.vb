' Renders the ware map of a single sector into a buffered graphics surface and rebuilds the list
' of clickable map objects in the same pass. The sector is found by key across all clusters of the
' active galaxy. Highways, then the resource regions holding the selected ware, then zones are
' drawn, all with one scale factor and placed around the sector centre, with the origin moved to
' the middle of the view plus the mouse pan offset. Each region and zone is also stored in
' WareMap_Objects with a hit rectangle shifted by half the visible area, and a zone entry can
' carry the trade text for the selected ware. The form's breadcrumb label, description label and
' back button are filled from the same sector data.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Partial Public Class Form_Main
  Inherits System.Windows.Forms.Form

#Region "MapWare"


  ''' <summary>
  ''' When no sector matches SectorKey, only the black clear and the transform reset run, so the
  ''' labels and WareMap_Objects keep whatever the previous call left in them.
  ''' </summary>
  Private Sub UniverseWare_DrawSector(ByVal e As BufferedGraphics, ByVal SectorKey As String)

    Dim Context As Graphics = e.Graphics
    Dim Galaxy As xr_universe_galaxy
    ' Without a selected universe the standard galaxy is mapped, so the method works before any
    ' universe has been chosen.
    If SelectedUniverse Is Nothing Then
      Galaxy = XR.StandartGalaxy
    Else
      Galaxy = SelectedUniverse.Galaxy
    End If

    Dim Cluster As xr_universe_cluster = Nothing
    Dim Sector As xr_universe_sector = Nothing
    Dim CN As String = ""
    Dim Found_Sector As Boolean = False
    ' Base radius in pixels for zone markers; it also sets the smallest drawn region circle and
    ' the spacing of text above and below markers.
    Dim SelectorRadiusMin As Integer = 6 'Selektor Größe

    Context.Clear(Color.Black)

    ' After Exit For, Cluster, Sector and CN still hold the matching cluster and sector, and later
    ' code reads them. The inner Exit For only leaves the sector loop, so the flag is checked
    ' again to leave the cluster loop.
    For Each Cluster In Galaxy.Clusters
      CN = Cluster.Name
      For Each Sector In Cluster.Sectors

        If Sector.Key = SectorKey Then
          Found_Sector = True
          Exit For
        End If

      Next
      If Found_Sector Then Exit For

    Next

    If Found_Sector Then

      Dim SectorSize As xr_universe_size = Sector.Size
      Dim SectorMaxSize As Double = 0
      Dim SectorSize_X As Double = SectorSize.Width
      Dim Fenster_H As Single
      Dim Fenster_V As Single
      Dim Map_Scale As Single
      Dim Scale_H As Single
      Dim Scale_V As Single

      Dim Sector_CenterX As Double
      Dim Sector_CenterY As Double
      Dim Sector_CenterZ As Double
      Dim DrawObject As map_object

      ' Keeps a 20 pixel margin so the sector does not touch the panel edges.
      Fenster_V = Context.VisibleClipBounds.Height - 20
      Fenster_H = Context.VisibleClipBounds.Width - 20
      ' Fills the %%1 placeholder of the localized text with a galaxy > cluster > sector path.
      Label_MapWare.Text = Replace(XR.Localize.Text("[4,10]"), "%%1", XR.Get_Lang(Galaxy.Name) & " > " & XR.Get_Lang(CN) & " > " & XR.Get_Lang(Sector.Name))
      ' The back button is labelled with the parent cluster, which is the level it returns to.
      With Button_MapWare_Back
        .Text = XR.Get_Lang(Cluster.Name)
        .Enabled = True
      End With
      ' With ware offers switched on, the description lists traders; otherwise it shows the count
      ' of empty build slots.
      If Check_WareOffers.Checked Then
        Label_MapWare_Description.Text = GetTradersText(Sector)
      Else
        Label_MapWare_Description.Text = Replace(XR.Localize.Text("[4,11]"), "%%1", CStr(Sector.EmptyBuildcons))
      End If
      Label_MapWare_Resources.Text = ""

      ' The larger of Length and Height is fitted to the window height, whichever axis is
      ' currently drawn vertically.
      If SectorSize.Length >= SectorSize.Height Then
        SectorMaxSize = SectorSize.Length
      Else
        SectorMaxSize = SectorSize.Height
      End If
      Map_Scale = 0
      ' Both ratios are in sector units per pixel, and the larger one wins so that both directions
      ' fit. Example: Width 400000 over 800 px gives 500, Length 240000 over 600 px gives 400, so
      ' Map_Scale is 500 times the user zoom.
      Scale_V = SectorMaxSize / Fenster_V
      Scale_H = SectorSize_X / Fenster_H
      If Scale_H > Scale_V Then
        Map_Scale = Scale_H * WareMap_UserScale
      Else
        Map_Scale = Scale_V * WareMap_UserScale
      End If
      ' A zero sector size or zero user zoom would give a zero divisor in every later position, so
      ' it falls back to 1.
      If Map_Scale = 0 Then Map_Scale = 1

      Context.CompositingQuality = CType(CompositingQuality.HighQuality, Drawing2D.CompositingQuality)
      Context.SmoothingMode = CType(SmoothingMode.AntiAlias, Drawing2D.SmoothingMode)
      ' Moves the origin to the view centre plus the pan offset, so all later positions are
      ' relative to the sector centre.
      Context.TranslateTransform(Context.VisibleClipBounds.Width / 2 + WareMap_MouseDx.DX, Context.VisibleClipBounds.Height / 2 + WareMap_MouseDx.DY)

      Call Universe_Map_DrawAxes(Context, Fenster_H, Fenster_V, WareMap_VerticalAxis)

      ' The centre is the size box corner plus half its extent on each axis, and every drawn
      ' position is measured from it.
      Sector_CenterX = SectorSize.X + (SectorSize.Width / 2)
      Sector_CenterY = SectorSize.Y + (SectorSize.Height / 2)
      Sector_CenterZ = SectorSize.Z + (SectorSize.Length / 2)
      ' Starts a fresh hit list, so objects from an earlier drawn sector can no longer be hit.
      WareMap_Objects = New Collection

      For Each Highway As xr_universe_highway In Sector.HighWays
        Dim Points() As PointF = Nothing
        Dim Punkt_N As Integer = -1
        ' One dark green pen per highway, disposed once the highway is drawn.
        Dim Linienstil As Pen = New Pen(Color.FromArgb(0, 50, 0), 3)

        ' Without an entry point the spline points are treated as absolute sector coordinates.
        If Highway.EntryPoint Is Nothing Then ' Ohne EingangsPunkt

          '-------------Absolut Koordinaten
          Dim lastX As Double = Sector_CenterX
          Dim lastY As Double = Sector_CenterY
          Dim lastZ As Double = Sector_CenterZ
          ' lastX, lastY and lastZ are never reassigned, so every point is placed relative to the
          ' sector centre. Y is negated because screen Y grows downward.
          For N As Integer = 1 To Highway.Splinetube.Count
            Dim Pos As xr_universe_position = Highway.Splinetube(N)
            Dim xP As Single = CSng((Pos.X - lastX) / Map_Scale)
            Dim yP As Single = 0
            ' The screen's vertical axis shows either Z (top view) or Y (side view) depending on
            ' WareMap_VerticalAxis.
            If WareMap_VerticalAxis = VerticalAxis.Z Then
              yP = -CSng((Pos.Z - lastZ) / Map_Scale)
            Else
              yP = -CSng((Pos.Y - lastY) / Map_Scale)
            End If

            Punkt_N += 1
            ReDim Preserve Points(Punkt_N)
            Points(Punkt_N) = New PointF(xP, yP)
          Next

          For N As Integer = 0 To Points.Count - 2
            Context.DrawLine(Linienstil, Points(N), Points(N + 1))
          Next

        Else
          '------------Relative Koordinaten
          Dim Zone As xr_universe_zone = Sector(Highway.EntryPoint.Zone)

          ' The offset moves spline points that are relative to the entry point onto the entry
          ' zone's position relative to the sector centre: Pos minus Offset equals Pos minus the
          ' entry's absolute position plus the zone position minus the centre.
          Dim Offset_X As Double = Highway.EntryPoint.AbsPosition.X - (Zone.Position.X - Sector_CenterX)
          Dim Offset_Y As Double = Highway.EntryPoint.AbsPosition.Y - (Zone.Position.Y - Sector_CenterY)
          Dim Offset_Z As Double = Highway.EntryPoint.AbsPosition.Z - (Zone.Position.Z - Sector_CenterZ)
          For N As Integer = 1 To Highway.Splinetube.Count
            Dim Pos As xr_universe_position
            ' The first spline point is replaced by the entry zone's own position, so the line
            ' starts exactly on that zone marker.
            If N = 1 Then
              Pos = CType(Highway.Splinetube(N), xr_universe_position)
              Dim Ziel As xr_universe_zone = Sector(Highway.EntryPoint.Zone) 'Abs Position des Zielpunktes
              ' When no zone matches the entry point's Zone value, the sector is looked up by the
              ' entry point's Key instead.
              If Ziel Is Nothing Then Ziel = Sector(Highway.EntryPoint.Key)
              Dim xP As Single = CSng((Ziel.Position.X - Sector_CenterX) / Map_Scale)
              Dim yP As Single = 0
              If WareMap_VerticalAxis = VerticalAxis.Z Then
                yP = -CSng((Ziel.Position.Z - Sector_CenterZ) / Map_Scale)
              Else
                yP = -CSng((Ziel.Position.Y - Sector_CenterY) / Map_Scale)
              End If
              '---Punkt 1
              Punkt_N += 1
              ReDim Preserve Points(Punkt_N)
              Points(Punkt_N) = New PointF(xP, yP)

            ElseIf N = Highway.Splinetube.Count Then

              ' The last spline point is likewise snapped to the exit zone, falling back to the
              ' exit point's Key.
              Pos = CType(Highway.Splinetube(N), xr_universe_position)
              Dim Ziel As xr_universe_zone = Sector(Highway.ExitPoint.Zone) 'Abs Position des Zielpunktes
              If Ziel Is Nothing Then Ziel = Sector(Highway.ExitPoint.Key)
              Dim xP As Single = CSng((Ziel.Position.X - Sector_CenterX) / Map_Scale)
              Dim yP As Single = 0
              If WareMap_VerticalAxis = VerticalAxis.Z Then
                yP = -CSng((Ziel.Position.Z - Sector_CenterZ) / Map_Scale)
              Else
                yP = -CSng((Ziel.Position.Y - Sector_CenterY) / Map_Scale)
              End If
              '---Punkt 2
              Punkt_N += 1
              ReDim Preserve Points(Punkt_N)
              Points(Punkt_N) = New PointF(xP, yP)
            Else
              ' Points between the first and last use the offset computed above.
              Pos = CType(Highway.Splinetube(N), xr_universe_position)
              Dim xP As Single = CSng((Pos.X - Offset_X) / Map_Scale)
              Dim yP As Single = 0
              If WareMap_VerticalAxis = VerticalAxis.Z Then
                yP = -CSng((Pos.Z - Offset_Z) / Map_Scale)
              Else
                yP = -CSng((Pos.Y - Offset_Y) / Map_Scale)
              End If
              Punkt_N += 1
              ReDim Preserve Points(Punkt_N)
              Points(Punkt_N) = New PointF(xP, yP)

            End If
          Next
        End If

        ' Joins consecutive points; a highway with a single point draws no segment.
        For N As Integer = 0 To Points.Count - 2
          Context.DrawLine(Linienstil, Points(N), Points(N + 1))
        Next
        Linienstil.Dispose()

      Next

      ' Resource regions belong to the cluster, so each is tested for nearness to this sector
      ' below.
      If Not IsNothing(Cluster.Regions) Then
        For Each Region As xr_universe_region In Cluster.Regions
          Dim Resources As Collection = Region.Resources
          If Not IsNothing(Resources) Then
            For Each Resource As xr_ware In Resources
              ' Only resources matching the selected ware cause a region to be drawn.
              If Resource.Id = SelectedWare.Id Then
                ' MinSize ends up as the largest of the sector's width, height and length. It
                ' serves as the tolerance for counting a region as near the sector.
                Dim MinSize As Double = Sector.Size.Width
                If Sector.Size.Height > MinSize Then MinSize = SectorSize.Height
                If SectorSize.Length > MinSize Then MinSize = SectorSize.Length

                ' Distance vector from the sector position to the region position.
                Dim x As Double = Region.Position.X - Sector.Position.X
                Dim y As Double = Region.Position.Y - Sector.Position.Y
                Dim z As Double = Region.Position.Z - Sector.Position.Z
                Dim DrawRegion As Boolean = False
                Dim RSize As xr_universe_size = Nothing
                Dim Radius As Double = 0


                ' A sphere counts when its centre lies within its radius plus the sector
                ' tolerance. Other shapes use half their largest extent as the radius.
                Select Case Region.BoundaryClass

                  Case "sphere"
                    If Math.Sqrt(x * x + y * y + z * z) <= Region.Radius + MinSize Then
                      DrawRegion = True
                    End If
                  Case Else
                    RSize = Region.Size
                    Radius = RSize.Width / 2


                    If RSize.Height / 2 > Radius Then Radius = RSize.Height / 2
                    If RSize.Length / 2 > Radius Then Radius = RSize.Length / 2
                    If Math.Sqrt(x * x + y * y + z * z) <= Radius + MinSize Then
                      DrawRegion = True
                    End If
                End Select

                ' Region.Resources is the collection being looped over, so its count is above zero
                ' at this point.
                If DrawRegion = True AndAlso Region.Resources.Count > 0 Then

                  Dim Res_LagePosition As New xr_universe_position ' Position relativ zum Sector
                  Res_LagePosition.X = Region.Position.X - Sector.Position.X
                  Res_LagePosition.Y = Region.Position.Y - Sector.Position.Y
                  Res_LagePosition.Z = Region.Position.Z - Sector.Position.Z

                  ' Converts to screen units relative to the sector centre, using the same axis
                  ' choice and Y flip as the highways.
                  Dim XP As Single = CSng((Res_LagePosition.X - Sector_CenterX) / Map_Scale)
                  Dim YP As Single = 0
                  If WareMap_VerticalAxis = VerticalAxis.Z Then
                    YP = -CSng((Res_LagePosition.Z - Sector_CenterZ) / Map_Scale)
                  Else
                    YP = -CSng((Res_LagePosition.Y - Sector_CenterY) / Map_Scale)
                  End If
                  Dim RegionRadius As Double = 0

                  Select Case Region.BoundaryClass

                    Case "sphere"

                      RegionRadius = Region.Radius / Map_Scale
                      ' Small regions are enlarged to stay visible and clickable. Example: a
                      ' radius of 3 px becomes 10 px, which is SelectorRadiusMin plus 4.
                      If RegionRadius < SelectorRadiusMin Then RegionRadius = SelectorRadiusMin + 4
                      Dim Box As Rectangle
                      Box.X = CInt(XP - RegionRadius)
                      Box.Y = CInt(YP - RegionRadius)
                      Box.Width = CInt(RegionRadius * 2)
                      Box.Height = CInt(RegionRadius * 2)

                      Dim RegionStil As Pen = New Pen(Brushes.Green, 2)
                      RegionStil.DashStyle = Drawing2D.DashStyle.Dot
                      Context.DrawEllipse(RegionStil, Box)
                      ' The drawn box is relative to the translated origin. Adding half the
                      ' visible size gives the rectangle stored for hit testing.
                      Box.X = CInt(Box.X + Context.VisibleClipBounds.Width / 2)
                      Box.Y = CInt(Box.Y + Context.VisibleClipBounds.Height / 2)

                      DrawObject = New map_object With {.CursorRect = Box, .Tag = Region}

                      WareMap_Objects.Add(DrawObject)

                    Case "cylinder"
                      ' In top view a cylinder is drawn as its circular cross section, with the
                      ' same minimum size as a sphere.
                      If WareMap_VerticalAxis = VerticalAxis.Z Then
                        RegionRadius = Region.Radius / Map_Scale
                        If RegionRadius < SelectorRadiusMin Then RegionRadius = SelectorRadiusMin + 4
                        Dim Box As Rectangle
                        Box.X = CInt(XP - RegionRadius)
                        Box.Y = CInt(YP - RegionRadius)
                        Box.Width = CInt(RegionRadius * 2)
                        Box.Height = CInt(RegionRadius * 2)

                        Dim RegionStil As Pen = New Pen(Brushes.Green, 2)
                        RegionStil.DashStyle = Drawing2D.DashStyle.Dot
                        Context.DrawEllipse(RegionStil, Box)
                        Box.X = CInt(Box.X + Context.VisibleClipBounds.Width / 2)
                        Box.Y = CInt(Box.Y + Context.VisibleClipBounds.Height / 2)

                        DrawObject = New map_object With {.CursorRect = Box, .Tag = Region}
                        WareMap_Objects.Add(DrawObject)
                      Else
                        ' In side view the cylinder is a rectangle two radii wide and Linear tall,
                        ' centred on the region point, with no minimum size.
                        Dim Box As Rectangle
                        Box.X = CInt((XP - (Region.Radius / Map_Scale)))
                        Box.Y = CInt((YP - ((Region.Linear / Map_Scale) / 2)))
                        Box.Width = CInt(((Region.Radius / Map_Scale) * 2))
                        Box.Height = CInt(((Region.Linear / Map_Scale)))

                        Dim RegionStil As Pen = New Pen(Brushes.Green, 2)
                        RegionStil.DashStyle = Drawing2D.DashStyle.Dot
                        Context.DrawRectangle(RegionStil, Box)
                        Box.X = CInt(Box.X + Context.VisibleClipBounds.Width / 2)
                        Box.Y = CInt(Box.Y + Context.VisibleClipBounds.Height / 2)

                        DrawObject = New map_object With {.CursorRect = Box, .Tag = Region}
                        WareMap_Objects.Add(DrawObject)
                      End If

                    ' Tube points are scaled and placed from the region's point. Box grows to the
                    ' bounding rectangle of all points and serves as the hit area.
                    Case "splinetube"

                      Dim Points() As PointF = Nothing
                      Dim Punkt_N As Integer = -1
                      Dim XP_Offset As Single = 0
                      Dim YP_Offset As Single = 0
                      Dim Box As New Rectangle
                      If Region.SplinetubesPoints.Count > 0 Then
                        For N As Integer = 1 To Region.SplinetubesPoints.Count
                          Dim Position As xr_universe_position = CType(Region.SplinetubesPoints.Item(N), xr_universe_position)
                          XP_Offset = CSng(Position.X / Map_Scale) + XP
                          If WareMap_VerticalAxis = VerticalAxis.Z Then
                            YP_Offset = -CSng(Position.Z / Map_Scale) + YP
                          Else
                            YP_Offset = -CSng(Position.Y / Map_Scale) + YP
                          End If

                          Punkt_N += 1
                          ReDim Preserve Points(Punkt_N)
                          Points(Punkt_N) = New PointF(XP_Offset, YP_Offset)
                          ' The first point sets the box corner with zero width and height, and
                          ' later points only widen it.
                          If N = 1 Then
                            Box.X = CInt(XP_Offset)
                            Box.Y = CInt(YP_Offset)

                          Else
                            ' When a point lies left of the box, X moves and the width must keep
                            ' the old right edge. Example: box X=10, W=5, point 4 gives X=4, W=11.
                            If Box.X > XP_Offset Then
                              Dim AltX As Single = Box.X
                              Box.X = CInt(XP_Offset)
                              Box.Width = CInt(AltX - Box.X) + Box.Width

                            Else
                              ' A point right of the box extends the width to reach it. Points
                              ' already inside leave the box unchanged.
                              If XP_Offset - Box.X > Box.Width Then Box.Width = CInt(XP_Offset - Box.X)
                            End If

                            ' The vertical extent grows by the same rule as X, upward when a point
                            ' lies above the box.
                            If Box.Y > YP_Offset Then
                              Dim AltY As Single = Box.Y
                              Box.Y = CInt(YP_Offset)
                              Box.Height = CInt(AltY - Box.Y) + Box.Height
                            Else
                              If YP_Offset - Box.Y > Box.Height Then Box.Height = CInt(YP_Offset - Box.Y)
                            End If
                          End If
                        Next

                      End If
                      Dim RegionStil As Pen = New Pen(Brushes.Green, 2)
                      RegionStil.DashStyle = Drawing2D.DashStyle.Dot
                      ' DrawLines needs at least two points, so a tube with zero or one point
                      ' draws nothing but still gets a hit entry.
                      If Points IsNot Nothing AndAlso Points.Length > 1 Then
                        Context.DrawLines(RegionStil, Points)
                      End If
                      Box.X = CInt(Box.X + Context.VisibleClipBounds.Width / 2)
                      Box.Y = CInt(Box.Y + Context.VisibleClipBounds.Height / 2)

                      DrawObject = New map_object With {.CursorRect = Box, .Tag = Region}
                      WareMap_Objects.Add(DrawObject)

                  End Select

                End If
              End If
            Next

          End If
        Next
      End If

      ' Centre alignment on both axes lets zone labels be placed by their midpoint.
      Dim StringFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
      Dim ZoneFont As New System.Drawing.Font(Panel_UniverseWare.Font, FontStyle.Regular)


      For Each Zone As xr_universe_zone In Sector.Zones

        ' Zone centre in screen units, using the same transform as highways and regions.
        Dim XP As Single = CSng((Zone.Position.X - Sector_CenterX) / Map_Scale)
        Dim YP As Single = 0
        If WareMap_VerticalAxis = VerticalAxis.Z Then
          YP = -CSng((Zone.Position.Z - Sector_CenterZ) / Map_Scale)
        Else
          YP = -CSng((Zone.Position.Y - Sector_CenterY) / Map_Scale)
        End If
        Dim ZoneName As String = XR.Get_Lang(Zone.Name)
        ' InStr returns 0 when there is no space, which is treated as False. Otherwise the first
        ' space becomes a line break: "North Gate" becomes "North" and "Gate" on two lines.
        If InStr(ZoneName, " ") Then
          Dim Leerstelle As Integer = InStr(ZoneName, " ")
          ZoneName = Strings.Left(ZoneName, Leerstelle - 1) & vbCrLf & Mid(ZoneName, Leerstelle + 1, Len(ZoneName))
        End If
        ' Marker box of 12 by 12 pixels centred on the zone.
        Dim Box As New Rectangle
        Box.X = CInt(XP - SelectorRadiusMin)
        Box.Y = CInt(YP - SelectorRadiusMin)
        Box.Width = SelectorRadiusMin * 2
        Box.Height = SelectorRadiusMin * 2
        Dim SolidBrush_Sektor As New SolidBrush(Color.Blue)
        Dim Pen_Sektor As New Pen(Brushes.Blue, 3)
        Dim Pen_Sektor_HG As New Pen(Brushes.Cyan, 1)

        ' Zones owned by a faction whose relation to "player" is at or below
        ' relationEnemyForPlayer are drawn in red tones instead of blue.
        If Zone.Owner IsNot Nothing Then
          Dim ZoneOwner As xr_universe_faction = CType(Galaxy.Factions(Zone.Owner), xr_universe_faction)
          If ZoneOwner IsNot Nothing Then
            Dim ZoneOwnerRelation As Integer = ZoneOwner.Relation("player")
            If ZoneOwnerRelation <= relationEnemyForPlayer Then
              SolidBrush_Sektor.Color = Color.DarkRed

              Pen_Sektor.Color = Color.DarkRed
              Pen_Sektor_HG.Color = Color.Red

            End If
          End If

        End If
        ' Fill first, then the thick outline, then a thin lighter outline on top of it.
        Context.FillEllipse(SolidBrush_Sektor, Box)
        Context.DrawEllipse(Pen_Sektor, Box)
        Context.DrawEllipse(Pen_Sektor_HG, Box)
        SolidBrush_Sektor.Dispose()
        Pen_Sektor.Dispose()
        Pen_Sektor_HG.Dispose()

        ' The label centre is half the text height plus SelectorRadiusMin below the zone centre,
        ' so its top edge sits on the bottom of the marker. Example: text 14 px high at zone Y 0
        ' is centred at 13 and its top is at 6.
        Dim Font_Groesse As SizeF = Context.MeasureString(ZoneName, ZoneFont)
        Dim boxt As Integer = CInt(Box.X + (Box.Width / 2))
        Dim boxb As Integer = CInt(Box.Y + (Box.Height / 2) + (Font_Groesse.Height / 2) + SelectorRadiusMin)
        Dim ZoneNameColor As Brush = Brushes.WhiteSmoke
        Context.DrawString(ZoneName, ZoneFont, ZoneNameColor, CSng(boxt), CSng(boxb), StringFormat)

        ' Zones with user stations get a yellow dot of radius 3 inside the marker.
        If Zone.HasUserStations Then

          Dim BaseRadius As Integer = SelectorRadiusMin - 3
          Dim ZoneBase As Rectangle = New Rectangle
          ZoneBase.X = CInt(XP - BaseRadius)
          ZoneBase.Y = CInt(YP - BaseRadius)
          ZoneBase.Width = BaseRadius * 2
          ZoneBase.Height = BaseRadius * 2
          Dim BaseSector As SolidBrush = New SolidBrush(Color.Yellow)
          Context.FillEllipse(BaseSector, ZoneBase)
          BaseSector.Dispose()


        End If

        ' Shifted by half the visible area like the region boxes. DrawObject remains this zone's
        ' entry so the trade text below can be attached to it.
        Box.X = CInt(Box.X + Context.VisibleClipBounds.Width / 2)
        Box.Y = CInt(Box.Y + Context.VisibleClipBounds.Height / 2)
        DrawObject = New map_object With {.CursorRect = Box, .Tag = Zone}
        WareMap_Objects.Add(DrawObject)


        ' Balances are computed for the hour picked in the time selector.
        Dim TimeHour As Integer = TimeSelector_Ware.CurrentTime

        Dim ZoneTrader As Collection = Nothing
        ' The offer filter from the combo box is applied only when ware offers are shown;
        ' otherwise an empty filter is passed.
        If Check_WareOffers.Checked Then

          ZoneTrader = user.Zone_Balance(Zone, TimeHour, user_interface.WithUserStations_Ware, user_interface.WithNPCStations_Ware, Check_WareReputation.Checked, user_interface.BalanceByOffers_Ware, Not Check_AllFabrics.Checked, CType(Combo_OfferFilter.SelectedItem, String))

        Else
          ZoneTrader = user.Zone_Balance(Zone, TimeHour, user_interface.WithUserStations_Ware, user_interface.WithNPCStations_Ware, Check_WareReputation.Checked, user_interface.BalanceByOffers_Ware, Not Check_AllFabrics.Checked, "")

        End If
        If Not IsNothing(ZoneTrader) Then
          For Each Offer As user_balance_item In ZoneTrader
            If Offer.Ware.Id = SelectedWare.Id Then ' Nur Waren zählen die vom Händler gehandelt werden
              Dim DebitText As String = Offer.DebitText
              Dim CreditText As String = Offer.CreditText
              Dim Espace As String = Offer.BalanceText
              Dim EspaceColor As Brush = Brushes.LightGray
              ' Positive balances are green and negative ones orange. A zero balance shows the
              ' text "0" in light gray.
              Select Case Offer.Balance

                Case Is > 0
                  EspaceColor = Brushes.LightGreen
                Case Is < 0
                  EspaceColor = Brushes.DarkOrange
                Case 0
                  Espace = "0"
              End Select

              Dim EspaceFont As New System.Drawing.Font(ZoneFont, FontStyle.Bold)
              Font_Groesse = Context.MeasureString(Espace, EspaceFont)
              ' The balance text is centred horizontally on the zone, with its bottom 2 px above
              ' the top of the marker.
              Dim XD As Integer = CInt(XP - (Font_Groesse.Width / 2))
              Dim YD As Integer = CInt(YP - SelectorRadiusMin - Font_Groesse.Height - 2)
              Context.DrawString(Espace, EspaceFont, EspaceColor, CSng(XD), CSng(YD))
              EspaceFont.Dispose()
              ' Fills %%1 and %%2 with the debit and credit text as the zone entry's Name. When
              ' several items match the ware, the last one's text remains.
              DrawObject.Name = Replace(Replace(XR.Localize.Text("[4,15]"), "%%1", DebitText), "%%2", CreditText)


            End If

          Next
        End If


      Next
      ' The shared zone font is disposed only after all zones and their balance fonts are drawn.
      ZoneFont.Dispose()

    End If

    ' Clears the pan and centre translation so later drawing on the same Graphics is not shifted.
    ' It runs whether or not the sector was found.
    Context.ResetTransform()

  End Sub

#End Region


End Class
