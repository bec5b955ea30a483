' Draws one sector of the universe map into a buffered graphics surface and updates the map's
' labels and buttons to match it. The sector is looked up by key across the clusters of the
' selected galaxy, or of the standard galaxy if no universe is selected. A single scale factor and
' the sector's centre turn world coordinates into pixels around a panned centre origin. Resource
' regions, highways and the sector's zones are drawn in that order. Every region and zone also
' gets a hit rectangle in Map_Objects, which is rebuilt on each call.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class Form_Main
    Inherits System.Windows.Forms.Form

#Region "Universum"

#Region "Drawing"
    ''' <summary>
    ''' Renders the sector whose Key equals SectorKey. If no sector matches, the surface is only
    ''' cleared to black and the transform is reset.
    ''' </summary>
    Private Sub Universe_DrawSector(ByVal e As BufferedGraphics, ByVal SectorKey As String)
        Dim g As Graphics = e.Graphics

        ' Becomes true only for a non-standard galaxy while the specialist checkbox is ticked; it
        ' later decides whether zones get the specialist marker.
        Dim DisplaySearchSpecialist As Boolean = False
        Dim Galaxy As xr_universe_galaxy

        If SelectedUniverse Is Nothing Then
            Galaxy = xr.StandartGalaxy
            Me.GroupSearchSpecialists.Enabled = False
        Else
            Galaxy = SelectedUniverse.Galaxy
            If SelectedUniverse.Galaxy.IsStandartGalaxy Then
                Me.GroupSearchSpecialists.Enabled = False
            Else
                Me.GroupSearchSpecialists.Enabled = True
                DisplaySearchSpecialist = Check_SearchSpecialist.Checked
            End If
        End If

        'Sektor heraussuchen
        Dim Cluster As xr_universe_cluster = Nothing
        Dim Sector As xr_universe_sector = Nothing
        ' Cluster and Sector are the For Each loop variables, so they still hold the matching
        ' items after the early exits below.
        Dim ClusterName As String = ""
        Dim SectorFound As Boolean = False
        ' Smallest drawn radius in pixels, and also half the size of a zone circle. Regions
        ' smaller than this are enlarged to 10 pixels.
        Dim MinSizeZone As Integer = 6

        ' The background is cleared before the search, so an unknown key still leaves a black map.
        g.Clear(Color.Black)

        For Each Cluster In Galaxy.Clusters
            ClusterName = Cluster.Name
            For Each Sector In Cluster.Sectors
                ' Exit For leaves only this inner loop, so SectorFound is needed to stop the outer
                ' cluster loop as well.
                If Sector.Key = SectorKey Then
                    SectorFound = True
                    Exit For
                End If
            Next
            If SectorFound Then
                'Jaa: RICHTIGES Cluster haben!
                Exit For
            End If
        Next

        ' Nothing below runs without a match, so Sector and Cluster are known to be the found pair
        ' from here on.
        If SectorFound Then

            Dim SectorSize As xr_universe_size = Sector.Size
            Dim MaxSize As Double = 0
            Dim sw As Double = SectorSize.Width

            ' A 20 pixel margin is kept off the visible area when fitting the sector.
            Dim DrawHeight As Single = g.VisibleClipBounds.Height - 20
            Dim DrawWidth As Single = g.VisibleClipBounds.Width - 20

            'Text aktualisieren
            Label_Map.Text = Replace(xr.Localize.Text("[4,10]"), "%%1", xr.Get_Lang(Galaxy.Name) & " > " & xr.Get_Lang(ClusterName) & " > " & xr.Get_Lang(Sector.Name))
            With Button_Map_Back
                .Text = xr.Get_Lang(ClusterName)
                .Enabled = True
            End With

            ' The sector's EmptyBuildcons value is placed into the localized description template.
            Me.Label_Map_Description.Text = Replace(xr.Localize.Text("[4,11]"), "%%1", Sector.EmptyBuildcons)

            Me.Label_Map_Resources.Text = ""

            ' Balancing needs at least one user station or NPC station in the sector, otherwise
            ' the button is disabled.
            If Sector.HasUserStations = False And Sector.NPCStationsCount = 0 Then
                Me.Button_Balance.Enabled = False
            Else
                Me.Button_Balance.Enabled = True
            End If

            'Ermittelt die maximale Größe
            If SectorSize.Length >= SectorSize.Height Then
                MaxSize = SectorSize.Length
            Else
                MaxSize = SectorSize.Height
            End If

            Dim ASW As Single = 0
            ' ASW is world units per pixel, taken from whichever fit is tighter. Length or height
            ' is fitted to the draw height, and width to the draw width. Example: width 200000 on
            ' 800 px gives 250; length 300000 on 580 px gives about 517; with Map_UserScale 1, ASW
            ' is about 517.
            Dim MaxSizeBox As Single = MaxSize / DrawHeight
            Dim WidthBox As Single = sw / DrawWidth
            If WidthBox > MaxSizeBox Then
                ASW = WidthBox * Map_UserScale
            Else
                ASW = MaxSizeBox * Map_UserScale
            End If

            ' A zero-sized sector or a zero user scale would give 0, and every division by ASW
            ' below would then be infinite.
            If ASW = 0 Then ASW = 1


            g.CompositingQuality = CompositingQuality.HighQuality
            g.SmoothingMode = SmoothingMode.AntiAlias

            ' The origin moves to the middle of the visible area plus the pan offset, so drawn
            ' coordinates below are relative to the centre.
            g.TranslateTransform((g.VisibleClipBounds.Width / 2) + Map_MouseDx.DX, (g.VisibleClipBounds.Height / 2) + Map_MouseDx.DY)

            'Achsen zeichnen
            Universe_Map_DrawAxes(g, DrawWidth, DrawHeight, Map_VerticalAxis)

            'Offset Korrektur KlickPos <-> DrawPos
            Dim OffSetX As Double = SectorSize.X + SectorSize.Width / 2
            ' Together with OffSetX, these give the centre of the sector's bounding box.
            ' Subtracting them makes that centre land on the origin.
            Dim OffSetY As Double = SectorSize.Y + SectorSize.Height / 2
            Dim OffSetZ As Double = SectorSize.Z + SectorSize.Length / 2

            ' Hit-test list for this draw. Entries are added in drawing order: regions first, then
            ' zones.
            Map_Objects = New Collection

            'Zonen suchen und zeichnen
            If Not IsNothing(Cluster.Regions) Then
                ' Regions belong to the cluster, so each one is tested for closeness to this
                ' sector before it is drawn.
                Dim Zone As xr_universe_region
                For Each Zone In Cluster.Regions
                    'Und gucken das wir sie im RICHTIGEN Sektor zeichnen
                    'Für fast akuraten Picturebox Ausschnitt Size ermitteln
                    'Zonenbereich
                    Dim MaxSectorSize As Double = Sector.Size.Width
                    ' MaxSectorSize is the largest full extent of the sector, used as a generous
                    ' margin in the distance tests.
                    If Sector.Size.Height > MaxSectorSize Then MaxSectorSize = SectorSize.Height
                    If SectorSize.Length > MaxSectorSize Then MaxSectorSize = SectorSize.Length

                    ' The region's offset from the sector position. Its length is compared against
                    ' the region's reach plus MaxSectorSize.
                    Dim RelativX As Double = Zone.Position.X - Sector.Position.X
                    Dim RelativY As Double = Zone.Position.Y - Sector.Position.Y
                    Dim RelativZ As Double = Zone.Position.Z - Sector.Position.Z

                    Dim DrawThis As Boolean = False
                    Dim ZoneSize As xr_universe_size = Nothing
                    Dim ZoneSizeMaxDistance As Double = 0

                    ' Dangerous regions are outlined in dark red, all others in gray.
                    Dim RingRandFarbe As Color = Color.Gray
                    If Zone.Danger Then
                        RingRandFarbe = Color.DarkRed
                    End If
                    Select Case Zone.BoundaryClass
                        Case "sphere"

                            ' Example: a sphere of radius 50 lying 120 units from the sector
                            ' position in a sector whose largest side is 100 gives 120 <= 150, so
                            ' it is drawn.
                            If Sqrt(RelativX * RelativX + RelativY * RelativY + RelativZ * RelativZ) <= Zone.Radius + MaxSectorSize Then
                                DrawThis = True
                            End If
                        Case Else
                            ' Non-sphere regions use half of their largest size extent as their
                            ' reach.
                            ZoneSize = Zone.Size
                            ZoneSizeMaxDistance = ZoneSize.Width / 2
                            If ZoneSize.Height / 2 > ZoneSizeMaxDistance Then ZoneSizeMaxDistance = ZoneSize.Height / 2
                            If ZoneSize.Length / 2 > ZoneSizeMaxDistance Then ZoneSizeMaxDistance = ZoneSize.Length / 2

                            If Sqrt(RelativX * RelativX + RelativY * RelativY + RelativZ * RelativZ) <= ZoneSizeMaxDistance + MaxSectorSize Then
                                DrawThis = True
                            End If
                    End Select
                    ' Regions without resources are skipped even when they are close.
                    If DrawThis = True AndAlso Zone.Resources.Count > 0 Then

                        Dim ZonePos As New xr_universe_position
                        ZonePos.X = Zone.Position.X - Sector.Position.X
                        ZonePos.Y = Zone.Position.Y - Sector.Position.Y
                        ZonePos.Z = Zone.Position.Z - Sector.Position.Z

                        ' Same mapping as for zones: subtract the sector centre, divide by ASW,
                        ' and negate the vertical axis because screen Y grows downward. In XZ
                        ' view, Z serves as the vertical.
                        Dim DrawCenterX As Single = (ZonePos.X - OffSetX) / ASW
                        Dim DrawCenterY As Single = 0
                        If Map_VerticalAxis = VerticalAxis.XZ Then
                            DrawCenterY = -(ZonePos.Z - OffSetZ) / ASW
                        Else
                            DrawCenterY = -(ZonePos.Y - OffSetY) / ASW
                        End If

                        Dim R As Double = 0

                        Select Case Zone.BoundaryClass
                            Case "sphere"
                                R = Zone.Radius / ASW
                                ' Example: radius 2000 with ASW 500 gives 4 px, which is below 6,
                                ' so R becomes 10 and a 20 px circle is drawn.
                                If R < MinSizeZone Then R = MinSizeZone + 4
                                Dim ZoneRect As New Rectangle
                                'Rectangle in Pictureboxgröße ermitteln
                                ZoneRect.X = DrawCenterX - R
                                ZoneRect.Y = DrawCenterY - R
                                ' Rectangle holds integers, so the Single and Double values are
                                ' rounded to whole pixels here.
                                ZoneRect.Width = R * 2
                                ZoneRect.Height = R * 2
                                Dim stift As New Pen(RingRandFarbe, 2)
                                stift.DashStyle = Drawing2D.DashStyle.Dot
                                g.DrawEllipse(stift, ZoneRect)
                                stift.Dispose()
                                ' Hit rectangles are moved by half the visible size, so they are
                                ' measured from the top-left of the surface rather than from the
                                ' centred origin.
                                ZoneRect.X += CSng(g.VisibleClipBounds.Width) / 2
                                ZoneRect.Y += CSng(g.VisibleClipBounds.Height) / 2

                                Dim ZoneObj As New map_object
                                ZoneObj.CursorRect = ZoneRect
                                ZoneObj.Tag = Zone
                                Map_Objects.Add(ZoneObj)

                            Case "box"
                                ' Boxes are drawn with their top-left corner at the region
                                ' position, not centred on it. Their size comes from Zone.X and
                                ' either Zone.Z or Zone.Y.
                                Dim ZoneWidth As Single = Zone.X / ASW
                                Dim ZoneHeight As Single = 0
                                If Map_VerticalAxis = VerticalAxis.XZ Then
                                    ZoneHeight = Zone.Z / ASW
                                Else
                                    ZoneHeight = Zone.Y / ASW
                                End If
                                Dim ZoneRect As New Rectangle
                                'Rectangle in Pictureboxgröße ermitteln
                                ZoneRect.X = DrawCenterX
                                ZoneRect.Y = DrawCenterY
                                ZoneRect.Width = ZoneWidth
                                ZoneRect.Height = ZoneHeight
                                Dim stift As New Pen(RingRandFarbe, 2)
                                stift.DashStyle = Drawing2D.DashStyle.Dot
                                g.DrawRectangle(stift, ZoneRect)
                                stift.Dispose()
                                ZoneRect.X += CSng(g.VisibleClipBounds.Width) / 2
                                ZoneRect.Y += CSng(g.VisibleClipBounds.Height) / 2

                                Dim ZoneObj As New map_object
                                ZoneObj.CursorRect = ZoneRect
                                ZoneObj.Tag = Zone
                                Map_Objects.Add(ZoneObj)

                            Case "cylinder"
                                ' Seen from above in XZ view, a cylinder is a circle with the same
                                ' minimum size as a sphere.
                                If Map_VerticalAxis = VerticalAxis.XZ Then
                                    R = Zone.Radius / ASW
                                    If R < MinSizeZone Then R = MinSizeZone + 4
                                    Dim ZoneRect As New Rectangle
                                    'Rectangle in Pictureboxgröße ermitteln
                                    ZoneRect.X = DrawCenterX - R
                                    ZoneRect.Y = DrawCenterY - R
                                    ZoneRect.Width = R * 2
                                    ZoneRect.Height = R * 2
                                    Dim stift As New Pen(RingRandFarbe, 2)
                                    stift.DashStyle = Drawing2D.DashStyle.Dot
                                    g.DrawEllipse(stift, ZoneRect)
                                    stift.Dispose()
                                    ZoneRect.X += CSng(g.VisibleClipBounds.Width) / 2
                                    ZoneRect.Y += CSng(g.VisibleClipBounds.Height) / 2

                                    Dim ZoneObj As New map_object
                                    ZoneObj.CursorRect = ZoneRect
                                    ZoneObj.Tag = Zone
                                    Map_Objects.Add(ZoneObj)
                                Else
                                    Dim ZoneRect As New Rectangle
                                    'Rectangle in Pictureboxgröße ermitteln
                                    ZoneRect.X = DrawCenterX - Zone.Radius / ASW
                                    ' In the side view, the rectangle is centred on the region,
                                    ' twice the radius wide and Linear tall.
                                    ZoneRect.Y = DrawCenterY - Zone.Linear / ASW / 2
                                    ZoneRect.Width = Zone.Radius / ASW * 2
                                    ZoneRect.Height = Zone.Linear / ASW
                                    Dim stift As New Pen(RingRandFarbe, 2)
                                    stift.DashStyle = Drawing2D.DashStyle.Dot
                                    g.DrawRectangle(stift, ZoneRect)
                                    stift.Dispose()
                                    ZoneRect.X += CSng(g.VisibleClipBounds.Width) / 2
                                    ZoneRect.Y += CSng(g.VisibleClipBounds.Height) / 2

                                    Dim ZoneObj As New map_object
                                    ZoneObj.CursorRect = ZoneRect
                                    ZoneObj.Tag = Zone
                                    Map_Objects.Add(ZoneObj)
                                End If
                            Case "splinetube"
                                ' TubePoints grows by one slot per point. ADrawBox collects the
                                ' pixel bounds of all points and becomes the hit rectangle.
                                Dim TubePoints() As PointF = Nothing
                                Dim TubeObnJ As Integer = -1

                                Dim DrawTubeX As Single = 0
                                Dim DrawTubeY As Single = 0
                                Dim ADrawBox As New Rectangle

                                ' With no points, nothing is drawn, but an empty hit rectangle at
                                ' the origin is still added below.
                                If Zone.SplinetubesPoints.Count > 0 Then
                                    'Tube Existiert mindestens ein POINT =)

                                    Dim TubeObnCount As Integer = Zone.SplinetubesPoints.Count
                                    Dim TubeObnC As Integer
                                    ' Spline points sit in a 1-based collection and are offsets
                                    ' from the region's draw centre.
                                    For TubeObnC = 1 To TubeObnCount
                                        With DirectCast(Zone.SplinetubesPoints.Item(TubeObnC), xr_universe_position)

                                            DrawTubeX = CSng(.X / ASW) + DrawCenterX
                                            If Map_VerticalAxis = VerticalAxis.XZ Then
                                                DrawTubeY = -.Z / ASW + DrawCenterY
                                            Else
                                                DrawTubeY = -.Y / ASW + DrawCenterY
                                            End If

                                            TubeObnJ += 1
                                            ReDim Preserve TubePoints(TubeObnJ)
                                            TubePoints(TubeObnJ) = New PointF(DrawTubeX, DrawTubeY)
                                            ' The first point starts the bounds. Each later point
                                            ' widens them to the left or top, or extends the width
                                            ' or height to the right or bottom.
                                            If TubeObnC = 1 Then
                                                ADrawBox.X = DrawTubeX
                                                ADrawBox.Y = DrawTubeY
                                            Else
                                                ' Example: bounds X 10 with width 0 and a point at X
                                                ' 4 give X 4, width 6. A later point at X 20 gives
                                                ' width 16.
                                                If ADrawBox.X > DrawTubeX Then
                                                    Dim XPlus As Single = ADrawBox.X
                                                    ADrawBox.X = DrawTubeX
                                                    ADrawBox.Width += XPlus - ADrawBox.X
                                                Else
                                                    If DrawTubeX - ADrawBox.X > ADrawBox.Width Then ADrawBox.Width = DrawTubeX - ADrawBox.X
                                                End If

                                                If ADrawBox.Y > DrawTubeY Then
                                                    Dim YPlus As Single = ADrawBox.Y
                                                    ADrawBox.Y = DrawTubeY
                                                    ADrawBox.Height += YPlus - ADrawBox.Y
                                                Else
                                                    If DrawTubeY - ADrawBox.Y > ADrawBox.Height Then ADrawBox.Height = DrawTubeY - ADrawBox.Y
                                                End If
                                            End If
                                        End With
                                    Next

                                End If

                                Dim stift As New Pen(RingRandFarbe, 2)
                                stift.DashStyle = Drawing2D.DashStyle.Dot
                                ' DrawLines needs at least two points, so a tube with a single
                                ' point is not drawn.
                                If TubePoints IsNot Nothing AndAlso TubePoints.Length > 1 Then g.DrawLines(stift, TubePoints)
                                stift.Dispose()
                                ADrawBox.X += CSng(g.VisibleClipBounds.Width) / 2
                                ADrawBox.Y += CSng(g.VisibleClipBounds.Height) / 2

                                Dim ZoneObj As New map_object
                                ZoneObj.CursorRect = ADrawBox
                                ZoneObj.Tag = Zone
                                Map_Objects.Add(ZoneObj)

                        End Select
                    End If
                Next
            End If


            'Ziehen der Verbindungslinien
            For Each ConUni_Highway As xr_universe_highway In Sector.HighWays
                ' Screen points of the current highway, grown one slot at a time as in the tube
                ' code above.
                Dim ObenConUni_PoinIntArray() As PointF = Nothing
                Dim ConObenUni_PoinIntJ As Integer = -1

                ' Without an entry point, the spline points are taken as coordinates in the same
                ' frame as the zones and mapped directly.
                If ConUni_Highway.EntryPoint Is Nothing Then

                    'steht IM SEKTOR
                    Dim ConObenUni_PolyCount As Integer = ConUni_Highway.Splinetube.Count
                    Dim ConObenUni_PolyC As Integer
                    For ConObenUni_PolyC = 1 To ConObenUni_PolyCount
                        With DirectCast(ConUni_Highway.Splinetube.Item(ConObenUni_PolyC), xr_universe_position)
                            Dim DrawTubeX As Single = CSng((.X - OffSetX) / ASW)
                            Dim DrawTubeY As Single = 0
                            If Map_VerticalAxis = VerticalAxis.XZ Then
                                DrawTubeY = -(.Z - OffSetZ) / ASW
                            Else
                                DrawTubeY = -(.Y - OffSetY) / ASW
                            End If

                            ConObenUni_PoinIntJ += 1
                            ReDim Preserve ObenConUni_PoinIntArray(ConObenUni_PoinIntJ)
                            ObenConUni_PoinIntArray(ConObenUni_PoinIntJ) = New PointF(DrawTubeX, DrawTubeY)
                        End With
                    Next
                    ' Each segment is drawn as a thick green line with a thin light green line
                    ' over it.
                    Dim Stift As New Pen(Brushes.Green, 3)
                    Dim Collor As Boolean = True
                    Dim ConObenUni_PoinIntArrayI As Integer
                    For ConObenUni_PoinIntArrayI = 0 To ObenConUni_PoinIntArray.Count - 2
                        g.DrawLine(Stift, ObenConUni_PoinIntArray(ConObenUni_PoinIntArrayI), ObenConUni_PoinIntArray(ConObenUni_PoinIntArrayI + 1))
                        Dim DrawStift As New Pen(Brushes.LightGreen, 1)
                        ' Every other segment, starting with the first, gets an arrowhead at its
                        ' end to show the direction of travel.
                        If Collor = True Then
                            Dim ArrowCap As New AdjustableArrowCap(3, 3)
                            DrawStift.CustomEndCap = ArrowCap
                            ArrowCap.Dispose()
                        End If
                        Collor = Not Collor
                        g.DrawLine(DrawStift, ObenConUni_PoinIntArray(ConObenUni_PoinIntArrayI), ObenConUni_PoinIntArray(ConObenUni_PoinIntArrayI + 1))
                        DrawStift.Dispose()
                    Next
                    Stift.Dispose()


                Else
                    'Entry X liegt NICHT im Cluster
                    Dim Zone As xr_universe_zone = Sector(ConUni_Highway.EntryPoint.Zone)

                    ' Shift from the absolute entry position to the entry zone's drawn frame.
                    ' Example: absolute X 1000, zone X 400, OffSetX 100 gives 700, so a point at X
                    ' 1500 maps to 800/ASW, 500 units beyond the zone.
                    Dim OffSetAbsX_Entry As Double = ConUni_Highway.EntryPoint.AbsPosition.X - (Zone.Position.X - OffSetX)
                    Dim OffSetAbsY_Entry As Double = ConUni_Highway.EntryPoint.AbsPosition.Y - (Zone.Position.Y - OffSetY)
                    Dim OffSetAbsZ_Entry As Double = ConUni_Highway.EntryPoint.AbsPosition.Z - (Zone.Position.Z - OffSetZ)


                    'zeichnen
                    Dim ConObenUni_PolyCount As Integer = ConUni_Highway.Splinetube.Count
                    Dim ConObenUni_PolyC As Integer
                    For ConObenUni_PolyC = 1 To ConObenUni_PolyCount
                        Dim ConObenUni_Point As xr_universe_position
                        Dim DrawTubeX As Single = 0
                        Dim DrawTubeY As Single = 0

                        ' The first point is pinned to the entry zone's position. With a single
                        ' point, only this branch runs.
                        If ConObenUni_PolyC = 1 Then
                            'Eintritt
                            ConObenUni_Point = DirectCast(ConUni_Highway.Splinetube.Item(ConObenUni_PolyC), xr_universe_position)
                            'Zonenkody
                            Dim EntryZone As xr_universe_zone = Sector(ConUni_Highway.EntryPoint.Zone)
                            ' If looking up the entry by Zone yields nothing, the entry point's
                            ' own Key is tried as the zone key.
                            If EntryZone Is Nothing Then EntryZone = Sector(ConUni_Highway.EntryPoint.Key)

                            DrawTubeX = CSng((EntryZone.Position.X - OffSetX) / ASW)
                            If Map_VerticalAxis = VerticalAxis.XZ Then
                                DrawTubeY = -(EntryZone.Position.Z - OffSetZ) / ASW
                            Else
                                DrawTubeY = -(EntryZone.Position.Y - OffSetY) / ASW
                            End If

                        ElseIf ConObenUni_PolyC = ConUni_Highway.Splinetube.Count Then
                            'Raus
                            ConObenUni_Point = DirectCast(ConUni_Highway.Splinetube.Item(ConObenUni_PolyC), xr_universe_position)
                            'Zonenkody
                            Dim ExitZone As xr_universe_zone = Sector(ConUni_Highway.ExitPoint.Zone)
                            ' The last point is pinned to the exit zone, found the same way by
                            ' Zone and then by Key.
                            If ExitZone Is Nothing Then ExitZone = Sector(ConUni_Highway.ExitPoint.Key)

                            DrawTubeX = CSng((ExitZone.Position.X - OffSetX) / ASW)
                            If Map_VerticalAxis = VerticalAxis.XZ Then
                                DrawTubeY = -(ExitZone.Position.Z - OffSetZ) / ASW
                            Else
                                DrawTubeY = -(ExitZone.Position.Y - OffSetY) / ASW
                            End If


                        Else
                            ConObenUni_Point = DirectCast(ConUni_Highway.Splinetube.Item(ConObenUni_PolyC), xr_universe_position)
                            ' Inner points use the entry shift computed above, so the tube keeps
                            ' its shape relative to the entry zone.
                            DrawTubeX = CSng((ConObenUni_Point.X - OffSetAbsX_Entry) / ASW)
                            If Map_VerticalAxis = VerticalAxis.XZ Then
                                DrawTubeY = -(ConObenUni_Point.Z - OffSetAbsZ_Entry) / ASW
                            Else
                                DrawTubeY = -(ConObenUni_Point.Y - OffSetAbsY_Entry) / ASW
                            End If
                        End If
                        ConObenUni_PoinIntJ += 1
                        ReDim Preserve ObenConUni_PoinIntArray(ConObenUni_PoinIntJ)
                        ObenConUni_PoinIntArray(ConObenUni_PoinIntJ) = New PointF(DrawTubeX, DrawTubeY)
                    Next
                    Dim Stift As New Pen(Brushes.Green, 3)
                    Dim Collor As Boolean = True
                    Dim ConObenUni_PoinIntArrayI As Integer
                    ' Same two-pen segment drawing with alternating arrowheads as for highways
                    ' inside the sector.
                    For ConObenUni_PoinIntArrayI = 0 To ObenConUni_PoinIntArray.Count - 2
                        g.DrawLine(Stift, ObenConUni_PoinIntArray(ConObenUni_PoinIntArrayI), ObenConUni_PoinIntArray(ConObenUni_PoinIntArrayI + 1))
                        Dim DrawStift As New Pen(Brushes.LightGreen, 1)
                        If Collor = True Then
                            Dim ArrowCap As New AdjustableArrowCap(3, 3)
                            DrawStift.CustomEndCap = ArrowCap
                            ArrowCap.Dispose()
                        End If
                        Collor = Not Collor
                        g.DrawLine(DrawStift, ObenConUni_PoinIntArray(ConObenUni_PoinIntArrayI), ObenConUni_PoinIntArray(ConObenUni_PoinIntArrayI + 1))
                        DrawStift.Dispose()
                    Next
                    Stift.Dispose()
                End If

            Next

            ' Centred string format and a regular copy of the panel font, shared by all zone
            ' labels and disposed after the loop.
            Dim Formatierung As New StringFormat()
            Formatierung.Alignment = StringAlignment.Center
            Formatierung.LineAlignment = StringAlignment.Center

            Dim SystemFont As New Font(Universe_Map_Panel.Font, System.Drawing.FontStyle.Regular)

            ' Each zone of the sector is drawn as a 12 px circle with a label, optional markers
            ' and a hit rectangle.
            For Each Planet As xr_universe_zone In Sector.Zones

                Dim DrawPlanetX As Single = CSng((Planet.Position.X - OffSetX) / ASW)
                Dim DrawPlanetY As Single = 0
                If Map_VerticalAxis = VerticalAxis.XZ Then
                    DrawPlanetY = -(Planet.Position.Z - OffSetZ) / ASW
                Else
                    DrawPlanetY = -(Planet.Position.Y - OffSetY) / ASW
                End If


                Dim Name As String = xr.Get_Lang(Planet.Name)
                ' InStr returns 0 when there is no space. Only the first space becomes a line
                ' break, so a label wraps to at most two lines at that point.
                If InStr(Name, " ") Then
                    Dim RechnerSpace As Integer = InStr(Name, " ")
                    Name = Strings.Left(Name, RechnerSpace - 1) & vbCrLf & Mid(Name, RechnerSpace + 1, Len(Name))
                End If


                Dim PlanetRectangle As New Rectangle
                PlanetRectangle.X = DrawPlanetX - MinSizeZone
                PlanetRectangle.Y = DrawPlanetY - MinSizeZone
                PlanetRectangle.Width = MinSizeZone * 2
                PlanetRectangle.Height = MinSizeZone * 2

                Dim SphereBrush As New System.Drawing.SolidBrush(Drawing.Color.Blue)
                Dim Stift As New Pen(Brushes.Blue, 3)
                Dim Stift2 As New Pen(Brushes.Cyan, 1)
                ' Zones owned by a faction whose relation to "player" is at or below
                ' relationEnemyForPlayer are drawn in red tones instead of blue and cyan.
                If Planet.Owner Is Nothing = False Then
                    Dim factie As xr_universe_faction = Galaxy.Factions(Planet.Owner)
                    If factie Is Nothing = False Then
                        If factie.Relation("player") <= relationEnemyForPlayer Then
                            SphereBrush.Color = Drawing.Color.DarkRed
                            Stift.Color = Drawing.Color.DarkRed
                            Stift2.Color = Drawing.Color.Red
                        End If
                    End If
                End If

                g.FillEllipse(SphereBrush, PlanetRectangle)
                g.DrawEllipse(Stift, PlanetRectangle)
                g.DrawEllipse(Stift2, PlanetRectangle)
                SphereBrush.Dispose()
                Stift.Dispose()
                Stift2.Dispose()


                Dim textsize As SizeF = g.MeasureString(Name, SystemFont)
                Dim mX As Integer = CInt(PlanetRectangle.X + PlanetRectangle.Width / 2)
                ' The label is centred horizontally on the circle, and vertically half its height
                ' plus 6 px below the circle's centre.
                Dim mY As Integer = CInt(PlanetRectangle.Y + PlanetRectangle.Height / 2 + textsize.Height / 2 + MinSizeZone)
                'Display the text
                Dim NameBrush As Brush = Brushes.WhiteSmoke

                g.DrawString(Name, SystemFont, NameBrush, mX, mY, Formatierung)

                ' Zones with user stations get a yellow inner disc of radius 3.
                If Planet.HasUserStations Then
                    Dim MSL As Integer = MinSizeZone - 3

                    Dim PlanetRectangle2 As New Rectangle
                    PlanetRectangle2.X = DrawPlanetX - MSL
                    PlanetRectangle2.Y = DrawPlanetY - MSL
                    PlanetRectangle2.Width = MSL * 2
                    PlanetRectangle2.Height = MSL * 2
                    Dim SphereBrush2 As New SolidBrush(Color.Yellow)
                    g.FillEllipse(SphereBrush2, PlanetRectangle2)
                End If

                ' The "s" marker sits on a black box just outside the circle's top-left corner. It
                ' is drawn only for the specialist picked in the combo box.
                If DisplaySearchSpecialist AndAlso Planet.HasSpecialist(Combo_Specialists.SelectedItem.Id) Then
                    Dim MA As New Font(Universe_Map_Panel.Font, FontStyle.Bold)
                    Dim Size As SizeF = g.MeasureString("s", MA)
                    Dim F As New StringFormat()
                    F.Alignment = StringAlignment.Center
                    F.LineAlignment = StringAlignment.Center
                    g.FillRectangle(Brushes.Black, PlanetRectangle.Left - Size.Width, PlanetRectangle.Top - Size.Height, Size.Width, Size.Height)
                    g.DrawString("s", MA, Brushes.Cyan, PlanetRectangle.Left - Size.Width / 2, PlanetRectangle.Top - Size.Height / 2, F)
                    MA.Dispose()
                End If

                ' The hit rectangle is moved by half the visible size, as for regions. Only the
                ' circle is covered, not the label or markers.
                PlanetRectangle.X += CSng(g.VisibleClipBounds.Width) / 2
                PlanetRectangle.Y += CSng(g.VisibleClipBounds.Height) / 2
                Dim ZoneObj As New map_object
                ZoneObj.CursorRect = PlanetRectangle
                ZoneObj.Tag = Planet
                Map_Objects.Add(ZoneObj)

                If Planet.HasShipyards Then
                    Dim DrawXA As Single = DrawPlanetX + MinSizeZone + 4
                    Dim DrawYA As Single = DrawPlanetY - MinSizeZone - 4

                    ' Shipyard triangle centred 10 px right of and above the zone centre: apex 3
                    ' px up, base corners 3 px left and right and 3 px down.
                    Dim DrawSpitze As New Point(DrawXA, DrawYA - MinSizeZone + 3)
                    Dim DrawLeftOben As New Point(DrawXA - MinSizeZone + 3, DrawYA + MinSizeZone - 3)
                    Dim DrawRightUnten As New Point(DrawXA + MinSizeZone - 3, DrawYA + MinSizeZone - 3)
                    Dim DrawDreieck() As Point = {DrawSpitze, DrawLeftOben, DrawRightUnten}
                    ' The 4 px black outline is drawn first and the white fill then covers its
                    ' inner half, leaving a thin dark border.
                    Dim StiftA As New Pen(Brushes.Black, 4)
                    g.DrawPolygon(StiftA, DrawDreieck)
                    g.FillPolygon(Brushes.White, DrawDreieck)
                End If
            Next
            SystemFont.Dispose()
            Formatierung.Dispose()
        End If
        ' Reset in every case, so later drawing on the same surface is not shifted by the centring
        ' and pan translation.
        g.ResetTransform()
    End Sub

#End Region

#End Region

End Class
