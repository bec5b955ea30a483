' Draws the ware map on a panel, at galaxy level and at cluster level. The Paint handler builds an
' off-screen buffer and hands it to the draw routine chosen by Map_View. The back button and the
' specialist controls repaint by calling that handler directly. Each ware draw routine sizes its
' scale to the largest extent of the galaxy or cluster and moves the origin to the panel centre
' plus the pan offset in WareMap_MouseDx. It then draws links, nodes, names and the SelectedWare
' balance, and rebuilds WareMap_Objects with one cursor rectangle per drawn node. The routines
' share WareMap_UserScale, WareMap_VerticalAxis and the filter check boxes, which decide every
' position and balance.
Imports System.Math

Partial Public Class Form_Main
    Inherits System.Windows.Forms.Form


    '┌────────────────────────────────────────────────────────────────────────────┐
    '│ Finished // Objets WareMap                                                 │
    '└────────────────────────────────────────────────────────────────────────────┘


    Private Sub Universe_Map_Panel_Paint(sender As System.Object, e As PaintEventArgs) Handles Universe_Map_Panel.Paint
        ' Nothing is drawn until Initialized is true, so Paint events raised before that do
        ' nothing.
        If Initialized Then
            With Universe_Map_Panel
                UniverseContext = BufferedGraphicsManager.Current

                ' The handler never reads e. It creates its own Graphics on the panel and
                ' allocates a buffer the size of DisplayRectangle, which is why other handlers can
                ' repaint by passing Nothing for e.
                Dim PanelGraphics As Graphics = .CreateGraphics()
                UniverseBuffer = UniverseContext.Allocate(PanelGraphics, .DisplayRectangle)
                ' Only one level is drawn into the buffer, chosen by Map_View. For any other value
                ' no draw routine runs before Render.
                Select Case Map_View
                    Case Map_Views.Galaxy : Universe_DrawGalaxy(UniverseBuffer)
                    Case Map_Views.Cluster : Universe_DrawCluster(UniverseBuffer, Map_Currents.ClusterKey)
                    Case Map_Views.Sector : Universe_DrawSector(UniverseBuffer, Map_Currents.SectorKey)
                    Case Map_Views.Zone : Universe_DrawZone(UniverseBuffer, Map_Currents.ZoneKey)
                End Select

                ' Render copies the finished frame to the panel in one step, so the user never
                ' sees the shapes appear one by one.
                UniverseBuffer.Render(PanelGraphics)

                ' The buffer, the panel Graphics and the context are released on every paint, so
                ' each paint starts from a fresh allocation.
                UniverseBuffer.Dispose()
                PanelGraphics.Dispose()
                UniverseContext.Dispose()
                ' Gives the panel input focus after every paint.
                .Focus()
            End With
        End If
    End Sub

    Private Sub Button_View_Back_Click(sender As System.Object, e As EventArgs) Handles Button_Map_Back.Click
        ' The view state is reset before the level changes. Map_View then steps one numeric value
        ' back, so which level comes next depends on the values of Map_Views.
        Map_ResetView()
        Map_View -= 1
        Me.Universe_Map_Panel_Paint(sender, Nothing)
    End Sub

    Private Sub Check_SearchSpecialist_CheckedChanged(sender As Object, e As EventArgs) Handles Check_SearchSpecialist.CheckedChanged
        ' Toggling the specialist search repaints at once. e is passed as Nothing because the
        ' paint handler ignores it.
        Me.Universe_Map_Panel_Paint(sender, Nothing)
    End Sub

    Private Sub Combo_Specialists_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Combo_Specialists.SelectedIndexChanged
        ' A new specialist selection triggers the same immediate repaint.
        Me.Universe_Map_Panel_Paint(sender, Nothing)
    End Sub


    ''' <summary>
    ''' Draws the galaxy-level ware map into the buffer. It updates the labels and buttons, fits and
    ''' centres the view, and draws jump ways as dotted lines. Each cluster becomes a circle with
    ''' its name, a yellow chip when it has user stations, and its balance for SelectedWare drawn
    ''' above it. Finally WareMap_Objects is rebuilt with one entry per cluster.
    ''' </summary>
    Private Sub UniverseWare_DrawGalaxy(e As System.Drawing.BufferedGraphics)
        ' Half-size in pixels of every node circle. Labels, chips and balance text are all placed
        ' relative to it.
        Const DrawRadius As Integer = 6
        With e.Graphics
            '╔════════════════════════════════════════════════════════════════════════════╗
            '║ Définit le rayon de la carte                                               ║
            '╚════════════════════════════════════════════════════════════════════════════╝
            Dim Galaxy As xr_universe_galaxy
            ' Falls back to xr.StandartGalaxy when no universe is selected.
            If SelectedUniverse Is Nothing Then
                Galaxy = xr.StandartGalaxy
            Else
                Galaxy = SelectedUniverse.Galaxy
            End If

            Dim GalaxySize As xr_universe_size = Galaxy.Size
            Dim OriginRadius As Double = 0.0
            ' 20 px are taken from each client dimension. Once the view is centred, this leaves
            ' about 10 px of margin on each side for the outermost nodes.
            Dim ClientHeight As Single = .VisibleClipBounds.Height - 20.0!
            Dim ClientWidth As Single = .VisibleClipBounds.Width - 20.0!

            '╔════════════════════════════════════════════════════════════════════════════╗
            '║ Efface la carte                                                            ║
            '╚════════════════════════════════════════════════════════════════════════════╝
            .Clear(Color.Black)
            ' The title is localized text "[4,10]" with its %%1 placeholder replaced by the
            ' galaxy's localized name.
            Label_MapWare.Text = Replace(xr.Localize.Text("[4,10]"), "%%1", xr.Get_Lang(Galaxy.Name))
            ' The galaxy is the top level of this map, so the back button is disabled here. The
            ' cluster view labels it with the galaxy name and enables it.
            With Button_MapWare_Back
                .Text = xr.Localize.Text("[2,11]")
                .Enabled = False
            End With
            ' With offers checked, the description lists traders from GetTradersText. Otherwise it
            ' is "[4,11]" with %%1 replaced by the galaxy's EmptyBuildcons.
            If Check_WareOffers.Checked Then
                Label_MapWare_Description.Text = Me.GetTradersText(Galaxy)
            Else
                Label_MapWare_Description.Text = Replace(xr.Localize.Text("[4,11]"), "%%1", Galaxy.EmptyBuildcons)
            End If
            Label_MapWare_Resources.Text = ""

            ' The balance button is enabled when the galaxy has user stations or at least one NPC
            ' station.
            If Galaxy.HasUserStations = False And Galaxy.NPCStationsCount = 0 Then
                Button_Balance.Enabled = False
            Else
                Button_Balance.Enabled = True
            End If

            '╔════════════════════════════════════════════════════════════════════════════╗
            '║ Recherche de la plus grande dimension pour utiliser comme référence d'écha-║
            '║ llonnage                                                                   ║
            '╚════════════════════════════════════════════════════════════════════════════╝
            If GalaxySize.Length >= GalaxySize.Height Then
                ' The larger of Length and Height is used as the vertical extent, so the map fits
                ' the client height whether Y or Z is shown vertically.
                OriginRadius = GalaxySize.Length
            Else
                OriginRadius = GalaxySize.Height
            End If

            '╔════════════════════════════════════════════════════════════════════════════╗
            '║ Recherche du plus petit ratio ce qui permet de voir la globalité de la     ║
            '║ galaxie                                                                    ║
            '╚════════════════════════════════════════════════════════════════════════════╝
            Dim RelativeRadius As Single = 0.0!
            ' The larger pixel ratio wins, so both directions fit. Example: Width 2000, Length
            ' 1000, Height 500, client 600x400 after margins. RadiusH is 1000/400 = 2.5 and
            ' RadiusW is 2000/600 ≈ 3.33, so the scale is 3.33 × WareMap_UserScale. With UserScale
            ' 1, a cluster 1000 units right of the centre lands 300 px right.
            Dim RadiusH As Single = OriginRadius / ClientHeight
            Dim RadiusW As Single = GalaxySize.Width / ClientWidth
            If RadiusW > RadiusH Then
                RelativeRadius = RadiusW * WareMap_UserScale
            Else
                RelativeRadius = RadiusH * WareMap_UserScale
            End If
            ' The centre on each axis is the box minimum plus half its extent. Positions are drawn
            ' relative to it, so the galaxy centre lands on the panel centre.
            Dim GalaxyX As Single = GalaxySize.X + (GalaxySize.Width / 2.0)
            Dim GalaxyY As Single = GalaxySize.Y + (GalaxySize.Height / 2.0)
            Dim GalaxyZ As Single = GalaxySize.Z + (GalaxySize.Length / 2.0)

            '╔════════════════════════════════════════════════════════════════════════════╗
            '║ Modifie l'espace "dessin"                                                  ║
            '╚════════════════════════════════════════════════════════════════════════════╝
            .CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            .SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' Moves the origin to the panel centre plus the pan offset. Every projected coordinate
            ' below is relative to that origin.
            .TranslateTransform((.VisibleClipBounds.Width / 2.0!) + WareMap_MouseDx.DX, _
                                (.VisibleClipBounds.Height / 2.0!) + WareMap_MouseDx.DY)

            '╔════════════════════════════════════════════════════════════════════════════╗
            '║ Dessine les axes                                                           ║
            '╚════════════════════════════════════════════════════════════════════════════╝
            Me.Universe_Map_DrawAxes(e.Graphics, ClientWidth, ClientHeight, Me.WareMap_VerticalAxis)

            ' Centred on both axes, so the name is centred on (LabelPosX, LabelPosY).
            Dim CenteredStringGraphic As New StringFormat With {.Alignment = StringAlignment.Center, _
                                                                .LineAlignment = StringAlignment.Center}
            ' One regular font is shared by all labels in this call and disposed after the cluster
            ' loop.
            Dim LabelFont As New Font(Me.Panel_UniverseWare.Font, FontStyle.Regular)

            '╔════════════════════════════════════════════════════════════════════════════╗
            '║ Dessine les voies de communication                                         ║
            '╚════════════════════════════════════════════════════════════════════════════╝
            Me.WareMap_Objects = New Collection

            ' WareMap_Objects has just been replaced, so only nodes from this draw remain. Each
            ' jump way is one polyline through the centres of its destination clusters, in
            ' Destinations order, with each cluster looked up in Galaxy.Clusters by Way.Cluster.
            For Each PartWay As xr_universe_jumpway In Galaxy.JumpWays
                Dim LinkPosition() As Point = Nothing
                Dim NextPointIndex As Integer = -1

                For Each Way As xr_universe_jumpway_destination In PartWay.Destinations
                    Dim SectorCenter As xr_universe_cluster = Galaxy.Clusters(Way.Cluster)
                    Dim NewPoint As New PointF
                    NewPoint.X = (SectorCenter.Position.X - GalaxyX) / RelativeRadius

                    If Me.WareMap_VerticalAxis = VerticalAxis.Z Then
                        ' Screen Y grows downward, so the world value is negated to keep larger
                        ' values at the top. WareMap_VerticalAxis picks Z or Y for the vertical
                        ' direction.
                        NewPoint.Y = -(SectorCenter.Position.Z - GalaxyZ) / RelativeRadius
                    Else
                        NewPoint.Y = -(SectorCenter.Position.Y - GalaxyY) / RelativeRadius
                    End If
                    NextPointIndex += 1
                    ' The array grows by one element per destination, so n destinations give n
                    ' points.
                    ReDim Preserve LinkPosition(NextPointIndex)
                    ' Building a Point from Single values rounds to Integer, so lines snap to
                    ' whole pixels.
                    LinkPosition(NextPointIndex) = New Point(NewPoint.X, NewPoint.Y)
                Next

                Dim PgLine As New Pen(Brushes.Maroon, 3.0!) With {.DashStyle = Drawing2D.DashStyle.Dot}
                Dim PgLine2 As New Pen(Brushes.Sienna, 1.0!)

                ' DrawLines joins the points in order and needs at least two of them.
                .DrawLines(PgLine, LinkPosition)
                PgLine.Dispose()
                PgLine2.Dispose()
            Next

            '╔════════════════════════════════════════════════════════════════════════════╗
            '║ Dessine les secteurs                                                       ║
            '╚════════════════════════════════════════════════════════════════════════════╝
            For Each Cluster As xr_universe_cluster In Galaxy.Clusters
                ' Uses the same projection as the jump-way ends, so each circle sits where its
                ' ways meet.
                Dim NewX As Single = (Cluster.Position.X - GalaxyX) / RelativeRadius
                Dim NewY As Single = 0.0!
                If Me.WareMap_VerticalAxis = VerticalAxis.Z Then
                    NewY = -(Cluster.Position.Z - GalaxyZ) / RelativeRadius
                Else
                    NewY = -(Cluster.Position.Y - GalaxyY) / RelativeRadius
                End If
                Dim SectorName As String = xr.Get_Lang(Cluster.Name)
                ' InStr returns 0, read as False, when there is no space. Otherwise only the first
                ' space becomes a line break, e.g. "Alpha Beta Gamma" is drawn as "Alpha" over
                ' "Beta Gamma".
                If InStr(SectorName, " ") Then
                    Dim SpacePos As Integer = InStr(SectorName, " ")
                    SectorName = Strings.Left(SectorName, SpacePos - 1) & vbNewLine & Mid(SectorName, SpacePos + 1, Len(SectorName))
                End If
                ' A 12x12 square centred on the projected point bounds the circle.
                Dim DimRect As New Rectangle With {.X = NewX - DrawRadius, _
                                                   .Y = NewY - DrawRadius, _
                                                   .Width = DrawRadius * 2, _
                                                   .Height = DrawRadius * 2}

                Dim CenterBrush As New SolidBrush(Color.Blue)
                Dim CenterPen As New Pen(Brushes.Blue, 3.0!)
                Dim SidePen As New Pen(Brushes.Cyan, 1.0!)

                ' Fills the circle, then draws a thick blue outline and a thin cyan line over its
                ' middle to give a ringed edge.
                .FillEllipse(CenterBrush, DimRect)
                .DrawEllipse(CenterPen, DimRect)
                .DrawEllipse(SidePen, DimRect)
                CenterBrush.Dispose()
                CenterPen.Dispose()
                SidePen.Dispose()

                Dim TextSize As SizeF = .MeasureString(SectorName, LabelFont)
                Dim LabelPosX As Integer = DimRect.X + (DimRect.Width / 2.0!)
                ' With centred alignment, the text's top lands on the circle's bottom edge. For a
                ' 14 px label the centre is NewY+6+7, so the text spans NewY+6 to NewY+20.
                Dim LabelPosY As Integer = DimRect.Y + (DimRect.Height / 2.0!) + (TextSize.Height / 2.0!) + DrawRadius
                Dim LabelColor As Brush = Brushes.WhiteSmoke
                .DrawString(SectorName, LabelFont, LabelColor, LabelPosX, LabelPosY, CenteredStringGraphic)

                If Cluster.HasUserStations Then
                    ' A radius of 3 gives a 6 px yellow dot in the middle of the 12 px circle.
                    Dim ChipRadius As Integer = DrawRadius - 3
                    Dim ChipRect As New Rectangle With {.X = NewX - ChipRadius, _
                                                        .Y = NewY - ChipRadius, _
                                                        .Width = ChipRadius * 2, _
                                                        .Height = ChipRadius * 2}
                    Dim ChipBrush As New SolidBrush(Color.Yellow)
                    .FillEllipse(ChipBrush, ChipRect)
                    ChipBrush.Dispose()
                End If
                ' Adds only the centring part of the transform, not the pan offset, so CursorRect
                ' is stored in those shifted coordinates.
                DimRect.X += .VisibleClipBounds.Width / 2.0
                DimRect.Y += .VisibleClipBounds.Height / 2.0

                ' Pairs the cursor rectangle with the cluster object in Tag.
                Dim ObjItem As New map_object With {.CursorRect = DimRect, .Tag = Cluster}
                Me.WareMap_Objects.Add(ObjItem)

                '╔════════════════════════════════════════════════════════════════════════════╗
                '║ Dessine la balance                                                         ║
                '╚════════════════════════════════════════════════════════════════════════════╝
                Dim Time As Integer = Me.TimeSelector_Ware.CurrentTime
                Dim SectorBalance As Collection = Nothing
                ' Both calls pass the same settings. Only when offers are checked is the
                ' Combo_OfferFilter selection passed last; otherwise an empty string takes its
                ' place.
                If Check_WareOffers.Checked Then
                    SectorBalance = user.Cluster_Balance(Cluster, Time, WithUserStations_Ware, WithNPCStations_Ware, _
                                                         Check_WareReputation.Checked, BalanceByOffers_Ware, Not Check_AllFabrics.Checked, _
                                                         Combo_OfferFilter.SelectedItem)
                Else
                    SectorBalance = user.Cluster_Balance(Cluster, Time, WithUserStations_Ware, WithNPCStations_Ware, _
                                                         Check_WareReputation.Checked, BalanceByOffers_Ware, Not Check_AllFabrics.Checked, "")
                End If

                ' A Nothing result skips balance drawing for this cluster.
                If Not IsNothing(SectorBalance) Then
                    For Each Balance As user_balance_item In SectorBalance
                        ' Only the SelectedWare item is shown. If several items match, each is
                        ' drawn and the last one sets ObjItem.Name.
                        If Balance.Ware.Id = SelectedWare.Id Then
                            Dim DebitText As String = Balance.DebitText
                            Dim CreditText As String = Balance.CreditText
                            Dim BalanceText As String = Balance.BalanceText

                            Dim BalanceColor As Brush = Brushes.LightGray

                            ' The colour follows the sign: 5 draws light green, -5 dark orange,
                            ' and 0 light gray with the text forced to "0".
                            Select Case Balance.Balance
                                Case Is > 0 : BalanceColor = Brushes.LightGreen
                                Case Is < 0 : BalanceColor = Brushes.DarkOrange
                                Case 0 : BalanceText = "0"
                            End Select
                            Dim LabelFont2 As New Font(LabelFont, FontStyle.Bold)
                            Dim TextSize2 As SizeF = .MeasureString(BalanceText, LabelFont2)
                            ' The balance text is centred horizontally over the circle. Its top is
                            ' NewY - 6 - height - 2, so it ends 2 px above the circle's top edge.
                            Dim BalancePosX As Integer = NewX - (TextSize2.Width / 2.0)
                            Dim BalancePosY As Integer = NewY - DrawRadius - TextSize2.Height - 2

                            .DrawString(BalanceText, LabelFont2, BalanceColor, BalancePosX, BalancePosY)
                            LabelFont2.Dispose()
                            ' The node name is "[4,15]" with %%1 replaced by the debit text and
                            ' %%2 by the credit text.
                            ObjItem.Name = Replace(Replace(xr.Localize.Text("[4,15]"), "%%1", DebitText), "%%2", CreditText)
                        End If
                    Next
                End If
            Next
            LabelFont.Dispose()
            ' Clears the origin shift so later drawing on this Graphics does not inherit it.
            .ResetTransform()
        End With
    End Sub

    ''' <summary>
    ''' Draws one cluster's sectors the same way the galaxy view draws clusters. It adds sector
    ''' highways drawn as solid lines and colours sectors owned by hostile factions red.
    ''' WareMap_Objects gets one entry per sector.
    ''' </summary>
    Private Sub UniverseWare_DrawCluster(e As System.Drawing.BufferedGraphics, ClusterKey As String)
        With e.Graphics

            '╔════════════════════════════════════════════════════════════════════════════╗
            '║ Définit le rayon de la carte                                               ║
            '╚════════════════════════════════════════════════════════════════════════════╝
            Dim Galaxy As xr_universe_galaxy
            If SelectedUniverse Is Nothing Then
                Galaxy = xr.StandartGalaxy
            Else
                Galaxy = SelectedUniverse.Galaxy
            End If
            Dim SectorCenter As xr_universe_cluster = Nothing
            Dim SectorFound As Boolean = False
            Const DrawRadius As Integer = 6

            '╔════════════════════════════════════════════════════════════════════════════╗
            '║ Efface la carte                                                            ║
            '╚════════════════════════════════════════════════════════════════════════════╝
            .Clear(Color.Black)

            '╔════════════════════════════════════════════════════════════════════════════╗
            '║ Récupère les infirmations du secteur voulu                                 ║
            '╚════════════════════════════════════════════════════════════════════════════╝
            For Each CurrentCluster As xr_universe_cluster In Galaxy.Clusters
                ' Linear search by Key that stops at the first match. If nothing matches, only
                ' Clear and ResetTransform run, and the labels and WareMap_Objects keep their
                ' previous contents.
                If CurrentCluster.Key = ClusterKey Then
                    SectorCenter = CurrentCluster
                    SectorFound = True
                    Exit For
                End If
            Next

            If SectorFound Then
                Dim ClusterSize As xr_universe_size = SectorCenter.Size
                Dim OriginRadius As Double = 0.0
                Dim ClientHeight As Single = .VisibleClipBounds.Height - 20.0!
                Dim ClientWidth As Single = .VisibleClipBounds.Width - 20.0!

                ' The title shows the galaxy and then the cluster, separated by " > ".
                Label_MapWare.Text = Replace(xr.Localize.Text("[4,10]"), "%%1", xr.Get_Lang(Galaxy.Name) & " > " & xr.Get_Lang(SectorCenter.Name))
                ' The back button is labelled with the galaxy name and enabled while a cluster is
                ' shown.
                With Button_MapWare_Back
                    .Text = xr.Get_Lang(Galaxy.Name)
                    .Enabled = True
                End With
                If Check_WareOffers.Checked Then
                    Label_MapWare_Description.Text = Me.GetTradersText(SectorCenter)
                Else
                    Label_MapWare_Description.Text = Replace(xr.Localize.Text("[4,11]"), "%%1", SectorCenter.EmptyBuildcons)
                End If
                Label_MapWare_Resources.Text = ""

                '╔════════════════════════════════════════════════════════════════════════════╗
                '║ Recherche de la plus grande dimension pour utiliser comme référence d'écha-║
                '║ llonnage                                                                   ║
                '╚════════════════════════════════════════════════════════════════════════════╝
                If ClusterSize.Length >= ClusterSize.Height Then
                    ' Same fitting rule as the galaxy view, applied to the cluster's box.
                    OriginRadius = ClusterSize.Length
                Else
                    OriginRadius = ClusterSize.Height
                End If
                Dim RelativeRadius As Single = 0.0!
                Dim RadiusH As Single = OriginRadius / ClientHeight
                Dim RadiusW As Single = ClusterSize.Width / ClientWidth
                If RadiusW > RadiusH Then
                    RelativeRadius = RadiusW * WareMap_UserScale
                Else
                    RelativeRadius = RadiusH * WareMap_UserScale
                End If
                ' A zero-size box would give scale 0 and divide by zero below. Forcing 1 maps one
                ' world unit to one pixel.
                If RelativeRadius = 0.0! Then RelativeRadius = 1.0!

                '╔════════════════════════════════════════════════════════════════════════════╗
                '║ Recherche du plus petit ratio ce qui permet de voir la globalité de la ga- ║
                '║ laxie                                                                      ║
                '╚════════════════════════════════════════════════════════════════════════════╝
                Dim GalaxyX As Double = ClusterSize.X + (ClusterSize.Width / 2.0)
                Dim GalaxyY As Double = ClusterSize.Y + (ClusterSize.Height / 2.0)
                Dim GalaxyZ As Double = ClusterSize.Z + (ClusterSize.Length / 2.0)

                '╔════════════════════════════════════════════════════════════════════════════╗
                '║ Modifie l'espace "dessin"                                                  ║
                '╚════════════════════════════════════════════════════════════════════════════╝
                .CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                .SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                .TranslateTransform((.VisibleClipBounds.Width / 2.0!) + WareMap_MouseDx.DX, _
                                    (.VisibleClipBounds.Height / 2.0!) + WareMap_MouseDx.DY)

                '╔════════════════════════════════════════════════════════════════════════════╗
                '║ Dessine les axes                                                           ║
                '╚════════════════════════════════════════════════════════════════════════════╝
                Me.Universe_Map_DrawAxes(e.Graphics, ClientWidth, ClientHeight, Me.WareMap_VerticalAxis)

                Dim CenteredStringGraphic As New StringFormat With {.Alignment = StringAlignment.Center, _
                                                                    .LineAlignment = StringAlignment.Center}
                Dim LabelFont As New Font(Me.Panel_UniverseWare.Font, FontStyle.Regular)

                '╔════════════════════════════════════════════════════════════════════════════╗
                '║ Dessine les voies de communication                                         ║
                '╚════════════════════════════════════════════════════════════════════════════╝
                Me.WareMap_Objects = New Collection

                ' Each sector highway is a polyline. It starts at the entry sector's centre, ends
                ' at the exit sector's centre, and passes through the spline points in between.
                For Each PartWay As xr_universe_sechighway In SectorCenter.SecHighWays
                    Dim LinkPosition() As Point = Nothing
                    Dim NextPointIndex As Integer = -1

                    Dim NewPoint As New PointF
                    Dim ClusterOfWay As xr_universe_sector = SectorCenter(PartWay.EntryPoint.Sector)
                    ' Spline points are read relative to the entry point's absolute position and
                    ' placed around the entry sector. Example: entry abs X 500, sector X 200,
                    ' centre 100, scale 2 give GalaxyWayX = 400, so a spline X of 540 maps to
                    ' (540-400)/2 = 70 px.
                    Dim GalaxyWayX As Double = PartWay.EntryPoint.AbsPosition.X - (ClusterOfWay.Position.X - GalaxyX)
                    Dim GalaxyWayY As Double = PartWay.EntryPoint.AbsPosition.Y - (ClusterOfWay.Position.Y - GalaxyY)
                    Dim GalaxyWayZ As Double = PartWay.EntryPoint.AbsPosition.Z - (ClusterOfWay.Position.Z - GalaxyZ)

                    ' Splinetube is indexed from 1. The first and last branches use sector centres
                    ' instead of the spline coordinates, so a count of 1 yields only the entry
                    ' point.
                    For PCount As Integer = 1 To PartWay.Splinetube.Count
                        If PCount = 1 Then
                            Dim Point As xr_universe_position = PartWay.Splinetube.Item(PCount)

                            ' Entry and exit sectors are looked up through the cluster's default
                            ' indexer by their Sector value.
                            Dim Astroport As xr_universe_sector = SectorCenter(PartWay.EntryPoint.Sector)
                            NewPoint.X = (Astroport.Position.X - GalaxyX) / RelativeRadius

                            If Me.WareMap_VerticalAxis = VerticalAxis.Z Then
                                NewPoint.Y = -(Astroport.Position.Z - GalaxyZ) / RelativeRadius
                            Else
                                NewPoint.Y = -(Astroport.Position.Y - GalaxyY) / RelativeRadius
                            End If
                            NextPointIndex += 1
                            ReDim Preserve LinkPosition(NextPointIndex)
                            LinkPosition(NextPointIndex) = New Point(NewPoint.X, NewPoint.Y)
                        ElseIf PCount = PartWay.Splinetube.Count Then
                            Dim Point As xr_universe_position = PartWay.Splinetube.Item(PCount)

                            Dim Astroport As xr_universe_sector = SectorCenter(PartWay.ExitPoint.Sector)
                            NewPoint.X = (Astroport.Position.X - GalaxyX) / RelativeRadius

                            If Me.WareMap_VerticalAxis = VerticalAxis.Z Then
                                NewPoint.Y = -(Astroport.Position.Z - GalaxyZ) / RelativeRadius
                            Else
                                NewPoint.Y = -(Astroport.Position.Y - GalaxyY) / RelativeRadius
                            End If
                            NextPointIndex += 1
                            ReDim Preserve LinkPosition(NextPointIndex)
                            LinkPosition(NextPointIndex) = New Point(NewPoint.X, NewPoint.Y)
                        Else
                            Dim Point As xr_universe_position = PartWay.Splinetube.Item(PCount)

                            NewPoint.X = (Point.X - GalaxyWayX) / RelativeRadius

                            If Me.WareMap_VerticalAxis = VerticalAxis.Z Then
                                NewPoint.Y = -(Point.Z - GalaxyWayZ) / RelativeRadius
                            Else
                                NewPoint.Y = -(Point.Y - GalaxyWayY) / RelativeRadius
                            End If
                            NextPointIndex += 1
                            ReDim Preserve LinkPosition(NextPointIndex)
                            LinkPosition(NextPointIndex) = New Point(NewPoint.X, NewPoint.Y)
                        End If
                    Next
                    Dim PgLine As New Pen(Brushes.Navy, 3.0!)

                    ' Draws the points as consecutive segments. With a single point the loop runs
                    ' zero times and nothing is drawn.
                    For SecLine As Integer = 0 To LinkPosition.Count - 2
                        .DrawLine(PgLine, LinkPosition(SecLine), LinkPosition(SecLine + 1))
                    Next
                    PgLine.Dispose()
                Next

                '╔════════════════════════════════════════════════════════════════════════════╗
                '║ Dessine les secteurs                                                       ║
                '╚════════════════════════════════════════════════════════════════════════════╝
                For Each CurrentSector As xr_universe_sector In SectorCenter.Sectors
                    Dim NewX As Single = (CurrentSector.Position.X - GalaxyX) / RelativeRadius
                    Dim NewY As Single = 0.0!
                    If Me.WareMap_VerticalAxis = VerticalAxis.Z Then
                        NewY = -(CurrentSector.Position.Z - GalaxyZ) / RelativeRadius
                    Else
                        NewY = -(CurrentSector.Position.Y - GalaxyY) / RelativeRadius
                    End If
                    Dim SectorName As String = xr.Get_Lang(CurrentSector.Name)
                    If InStr(SectorName, " ") Then
                        Dim SpacePos As Integer = InStr(SectorName, " ")
                        SectorName = Strings.Left(SectorName, SpacePos - 1) & vbNewLine & Mid(SectorName, SpacePos + 1, Len(SectorName))
                    End If
                    Dim DimRect As New Rectangle With {.X = NewX - DrawRadius, _
                                                       .Y = NewY - DrawRadius, _
                                                       .Width = DrawRadius * 2, _
                                                       .Height = DrawRadius * 2}

                    Dim CenterBrush As New SolidBrush(Color.Blue)
                    Dim CenterPen As New Pen(Brushes.Blue, 3.0!)
                    Dim SidePen As New Pen(Brushes.Cyan, 1.0!)

                    ' A sector is drawn dark red and red instead of blue and cyan when it has an
                    ' owner and that faction's relation to "player" is at or below
                    ' relationEnemyForPlayer. Unowned sectors and owners with no faction keep the
                    ' default colours.
                    If CurrentSector.Owner IsNot Nothing Then
                        Dim Faction As xr_universe_faction = Galaxy.Factions.Item(CurrentSector.Owner)
                        If Faction IsNot Nothing Then
                            If Faction.Relation("player") <= relationEnemyForPlayer Then
                                CenterBrush.Color = Color.DarkRed
                                CenterPen.Color = Color.DarkRed
                                SidePen.Color = Color.Red
                            End If
                        End If
                    End If
                    .FillEllipse(CenterBrush, DimRect)
                    .DrawEllipse(CenterPen, DimRect)
                    .DrawEllipse(SidePen, DimRect)
                    CenterBrush.Dispose()
                    CenterPen.Dispose()
                    SidePen.Dispose()

                    Dim TextSize As SizeF = .MeasureString(SectorName, LabelFont)
                    Dim LabelPosX As Integer = DimRect.X + (DimRect.Width / 2.0!)
                    Dim LabelPosY As Integer = DimRect.Y + (DimRect.Height / 2.0!) + (TextSize.Height / 2.0!) + DrawRadius
                    Dim LabelColor As Brush = Brushes.WhiteSmoke
                    .DrawString(SectorName, LabelFont, LabelColor, LabelPosX, LabelPosY, CenteredStringGraphic)

                    If CurrentSector.HasUserStations Then
                        Dim ChipRadius As Integer = DrawRadius - 3
                        Dim ChipRect As New Rectangle With {.X = NewX - ChipRadius, _
                                                            .Y = NewY - ChipRadius, _
                                                            .Width = ChipRadius * 2, _
                                                            .Height = ChipRadius * 2}
                        Dim ChipBrush As New SolidBrush(Color.Yellow)
                        .FillEllipse(ChipBrush, ChipRect)
                        ChipBrush.Dispose()
                    End If

                    ' Same shift as in the galaxy view: the centring part only, without the pan
                    ' offset.
                    DimRect.X += .VisibleClipBounds.Width / 2.0
                    DimRect.Y += .VisibleClipBounds.Height / 2.0

                    Dim ObjItem As New map_object With {.CursorRect = DimRect, .Tag = CurrentSector}
                    Me.WareMap_Objects.Add(ObjItem)

                    '╔════════════════════════════════════════════════════════════════════════════╗
                    '║ Dessine la balance                                                         ║
                    '╚════════════════════════════════════════════════════════════════════════════╝
                    Dim Time As Integer = Me.TimeSelector_Ware.CurrentTime
                    Dim SectorBalance As Collection = Nothing
                    If Check_WareOffers.Checked Then
                        ' Same balance settings and filter rule as the galaxy view, but per sector
                        ' through Sector_Balance.
                        SectorBalance = user.Sector_Balance(CurrentSector, Time, WithUserStations_Ware, WithNPCStations_Ware, _
                                                            Check_WareReputation.Checked, BalanceByOffers_Ware, Not Check_AllFabrics.Checked, Combo_OfferFilter.SelectedItem)
                    Else
                        SectorBalance = user.Sector_Balance(CurrentSector, Time, WithUserStations_Ware, WithNPCStations_Ware, _
                                                            Check_WareReputation.Checked, BalanceByOffers_Ware, Not Check_AllFabrics.Checked, "")
                    End If

                    If Not IsNothing(SectorBalance) Then
                        For Each Balance As user_balance_item In SectorBalance
                            ' Only the SelectedWare item is drawn; with several matches the last
                            ' one sets ObjItem.Name.
                            If Balance.Ware.Id = SelectedWare.Id Then
                                Dim DebitText As String = Balance.DebitText
                                Dim CreditText As String = Balance.CreditText
                                Dim BalanceText As String = Balance.BalanceText

                                Dim BalanceColor As Brush = Brushes.LightGray

                                Select Case Balance.Balance
                                    Case Is > 0 : BalanceColor = Brushes.LightGreen
                                    Case Is < 0 : BalanceColor = Brushes.DarkOrange
                                    Case 0 : BalanceText = "0"
                                End Select
                                Dim LabelFont2 As New Font(LabelFont, FontStyle.Bold)
                                Dim TextSize2 As SizeF = .MeasureString(BalanceText, LabelFont2)
                                Dim BalancePosX As Integer = NewX - (TextSize2.Width / 2.0)
                                Dim BalancePosY As Integer = NewY - DrawRadius - TextSize2.Height - 2

                                .DrawString(BalanceText, LabelFont2, BalanceColor, BalancePosX, BalancePosY)
                                LabelFont2.Dispose()
                                ObjItem.Name = Replace(Replace(xr.Localize.Text("[4,15]"), "%%1", DebitText), "%%2", CreditText)
                            End If
                        Next
                    End If
                Next
                LabelFont.Dispose()
            End If
            ' Runs whether or not the cluster was found; when it was not, no transform was
            ' applied.
            .ResetTransform()
        End With
    End Sub


End Class
