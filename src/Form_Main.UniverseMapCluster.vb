' Draws one cluster of the universe map onto a buffered graphics surface. It finds the cluster by
' key in the selected galaxy, or in the standard galaxy when no universe is selected, and updates
' the map labels and buttons. It then scales cluster coordinates so the cluster fits the panel and
' draws the highway routes as arrowed polylines. Last, it draws each sector as a marked circle and
' stores its rectangle, with the sector as tag, in a fresh Map_Objects collection. The origin is
' moved to the panel centre plus the mouse pan offset, and this translation is reset at the end.
Imports System.Drawing.Drawing2D

Partial Public Class Form_Main
    Inherits Form

#Region "In-game universe declarations"

#End Region

#Region "Universe map declarations"
    ''' <summary>
    ''' ClusterKey is matched against each cluster's Key. If nothing matches, the surface is only
    ''' cleared to black and the transform reset, so the map stays blank.
    ''' </summary>
    Private Sub Universe_DrawCluster(ByVal e As BufferedGraphics, ByVal ClusterKey As String)

        Dim G As Graphics = e.Graphics
        Dim bShowSpecialists As Boolean = False
        Dim U As xr_universe_galaxy

        ' The specialist search group is enabled only for a selected, non-standard galaxy, and
        ' bShowSpecialists can become True only on that branch.
        If SelectedUniverse Is Nothing Then
            U = xr.StandartGalaxy
            GroupSearchSpecialists.Enabled = False
        Else
            U = SelectedUniverse.Galaxy
            If SelectedUniverse.Galaxy.IsStandartGalaxy Then
                GroupSearchSpecialists.Enabled = False
            Else
                GroupSearchSpecialists.Enabled = True
                bShowSpecialists = Check_SearchSpecialist.Checked
            End If
        End If

        Dim _ThisCluster As xr_universe_cluster = Nothing
        Dim _ClusterSelected As Boolean = False

        ' Sector circle radius in pixels (diameter 12). The same value also offsets the label and
        ' sizes the shipyard triangle.
        Dim _Step As Integer = 6

        G.Clear(Color.Black)

        ' The first cluster with a matching key wins, and the loop stops there.
        For Each CL As xr_universe_cluster In U.Clusters
            If CL.Key = ClusterKey Then
                _ClusterSelected = True
                _ThisCluster = CL
                Exit For
            End If
        Next

        If _ClusterSelected Then

            Dim _Size As xr_universe_size = _ThisCluster.Size
            Dim _ClusterLength As Double = 0
            Dim _ClusterWidth As Double = _Size.Width

            ' Leaves a 20-pixel margin inside the visible drawing area.
            Dim _CHeight As Single = G.VisibleClipBounds.Height - 20
            Dim _CWidth As Single = G.VisibleClipBounds.Width - 20

            Label_Map.Text = Replace(xr.Localize.Text("[4,10]"), "%%1", xr.Get_Lang(U.Name) & " > " & xr.Get_Lang(_ThisCluster.Name))

            With Button_Map_Back
                .Text = xr.Get_Lang(U.Name)
                .Enabled = True
            End With

            Label_Map_Description.Text = Replace(xr.Localize.Text("[4,11]"), "%%1", CStr(_ThisCluster.EmptyBuildcons))
            Label_Map_Resources.Text = ""

            ' Balance stays enabled when the cluster has user stations or at least one NPC
            ' station.
            If _ThisCluster.HasUserStations = False And _ThisCluster.NPCStationsCount = 0 Then
                Button_Balance.Enabled = False
            Else
                Button_Balance.Enabled = True
            End If

            ' The larger of Length and Height is fitted against panel height, while Width is
            ' fitted against panel width.
            If _Size.Length >= _Size.Height Then
                _ClusterLength = _Size.Length
            Else
                _ClusterLength = _Size.Height
            End If

            Dim _Scale As Single
            Dim _cScaleX As Single
            Dim _cScaleY As Single

            _Scale = 0
            ' Scale is world units per pixel, and the larger ratio is kept so both dimensions fit.
            ' Example: length 100000 over 500 px gives 200, width 60000 over 600 px gives 100, so
            ' 200 times Map_UserScale is used.
            _cScaleX = _ClusterLength / _CHeight
            _cScaleY = _ClusterWidth / _CWidth

            If _cScaleY > _cScaleX Then
                _Scale = _cScaleY * Map_UserScale
            Else
                _Scale = _cScaleX * Map_UserScale
            End If
            ' A zero scale (zero-size cluster or zero user scale) falls back to 1, so the
            ' divisions below never divide by zero.
            If _Scale = 0 Then _Scale = 1

            G.CompositingQuality = CompositingQuality.HighQuality
            G.SmoothingMode = SmoothingMode.AntiAlias

            ' After this, drawing coordinates are relative to the panel centre shifted by the pan
            ' offset, and the cluster centre maps to that point.
            G.TranslateTransform(G.VisibleClipBounds.Width / 2 + Map_MouseDx.DX, G.VisibleClipBounds.Height / 2 + Map_MouseDx.DY)
            Universe_Map_DrawAxes(G, _CWidth, _CHeight, Me.Map_VerticalAxis)

            'Center of map is the center of a cluster
            Dim _centerx As Double = _Size.X + _Size.Width / 2
            Dim _centery As Double = _Size.Y + _Size.Height / 2
            Dim _centerz As Double = _Size.Z + _Size.Length / 2

            'Вывод путей
            For Each SHw As xr_universe_sechighway In _ThisCluster.SecHighWays
                ' The point array grows by one per spline point through ReDim Preserve, giving one
                ' screen point per spline entry.
                Dim pPoints As Point() = Nothing
                Dim pIndex As Integer = -1

                Dim entrySector As xr_universe_sector = _ThisCluster(SHw.EntryPoint.Sector)
                ' Offsets spline positions so they sit relative to the entry sector's map
                ' position. Example: entry absolute X 1000, sector X 5000, centre 3000 gives _txp
                ' = -1000, so spline X 1500 maps to 2500 units from centre.
                Dim _txp As Double = SHw.EntryPoint.AbsPosition.X - (entrySector.Position.X - _centerx)
                Dim _typ As Double = SHw.EntryPoint.AbsPosition.Y - (entrySector.Position.Y - _centery)
                Dim _tzp As Double = SHw.EntryPoint.AbsPosition.Z - (entrySector.Position.Z - _centerz)

                ' Splinetube is read 1-based. The first point is snapped to the entry sector's
                ' centre and the last to the exit sector's centre. Only the points between them
                ' use the actual spline positions.
                For i As Integer = 1 To SHw.Splinetube.Count
                    If i = 1 Then
                        Dim splinepos As xr_universe_position = CType(SHw.Splinetube.Item(i), xr_universe_position)
                        Dim sector As xr_universe_sector = _ThisCluster(SHw.EntryPoint.Sector)
                        Dim Px_ As Single = (sector.Position.X - _centerx) / _Scale
                        Dim Pz_ As Single = 0
                        ' The chosen vertical world axis is negated because screen Y grows
                        ' downward.
                        If Me.Map_VerticalAxis = VerticalAxis.Z Then
                            Pz_ = -(sector.Position.Z - _centerz) / _Scale
                        Else
                            Pz_ = -(sector.Position.Y - _centery) / _Scale
                        End If

                        pIndex = pIndex + 1
                        ReDim Preserve pPoints(pIndex)
                        pPoints(pIndex) = New Point(CInt(Px_), CInt(Pz_))

                    ElseIf i = SHw.Splinetube.Count Then
                        Dim splinepos As xr_universe_position = CType(SHw.Splinetube.Item(i), xr_universe_position)
                        Dim sector As xr_universe_sector = _ThisCluster(SHw.ExitPoint.Sector)
                        Dim Px_ As Single = (sector.Position.X - _centerx) / _Scale
                        Dim Pz_ As Single = 0
                        If Me.Map_VerticalAxis = VerticalAxis.Z Then
                            Pz_ = -(sector.Position.Z - _centerz) / _Scale
                        Else
                            Pz_ = -(sector.Position.Y - _centery) / _Scale
                        End If

                        pIndex = pIndex + 1
                        ReDim Preserve pPoints(pIndex)
                        pPoints(pIndex) = New Point(CInt(Px_), CInt(Pz_))
                    Else
                        Dim splinepos As xr_universe_position = CType(SHw.Splinetube.Item(i), xr_universe_position)
                        Dim Px_ As Single = (splinepos.X - _txp) / _Scale
                        Dim Pz_ As Single = 0
                        If Me.Map_VerticalAxis = VerticalAxis.Z Then
                            Pz_ = -(splinepos.Z - _tzp) / _Scale
                        Else
                            Pz_ = -(splinepos.Y - _typ) / _Scale
                        End If

                        pIndex = pIndex + 1
                        ReDim Preserve pPoints(pIndex)
                        pPoints(pIndex) = New Point(CInt(Px_), CInt(Pz_))
                    End If
                Next i

                ' Each segment is drawn as a thick blue line with a thin light-blue line over it.
                ' pn2 starts True and flips after each segment, so the first, third and later odd
                ' segments end in an arrowhead pointing toward the exit.
                Dim pn As Pen = New Pen(Brushes.Blue, 3)
                Dim pn2 As Boolean = True

                For j As Integer = 0 To pPoints.Count - 2
                    G.DrawLine(pn, pPoints(j), pPoints(j + 1))

                    Dim Dpn As Pen = New Pen(Brushes.LightBlue, 1)
                    If pn2 Then
                        Dim AdjCap As CustomLineCap = New AdjustableArrowCap(3, 3)
                        Dpn.CustomEndCap = AdjCap
                        AdjCap.Dispose()
                    End If
                    pn2 = Not pn2

                    G.DrawLine(Dpn, pPoints(j), pPoints(j + 1))
                    Dpn.Dispose()

                Next j
                pn.Dispose()
            Next SHw

            Dim format As New StringFormat
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center

            Dim MapFont As Font = New Font(Me.Universe_Map_Panel.Font, FontStyle.Regular)

            ' Map_Objects is replaced on every draw, so it only ever holds the sectors of the
            ' cluster drawn last.
            Map_Objects = New Collection

            For Each s As xr_universe_sector In _ThisCluster.Sectors

                Dim _sX As Single = (s.Position.X - _centerx) / _Scale
                Dim _SY As Single = 0
                If Me.Map_VerticalAxis = VerticalAxis.Z Then
                    _SY = -(s.Position.Z - _centerz) / _Scale
                Else
                    _SY = -(s.Position.Y - _centery) / _Scale
                End If
                Dim _Secname As String = xr.Get_Lang(s.Name)

                ' Only the first space becomes a line break, so "A B C" becomes "A" above "B C".
                If InStr(_Secname, " ") <> 0 Then
                    Dim _SpacePos As Integer = InStr(_Secname, " ")
                    _Secname = Strings.Left(_Secname, _SpacePos - 1) & vbCrLf & Mid(_Secname, _SpacePos + 1, Len(_Secname))
                End If

                Dim RectSector As Rectangle = New Rectangle
                RectSector.X = CInt(_sX - _Step)
                RectSector.Y = CInt(_SY - _Step)
                RectSector.Width = _Step * 2
                RectSector.Height = _Step * 2

                Dim SectorBrush As SolidBrush = New SolidBrush(Color.Blue)
                Dim rPen As Pen = New Pen(Brushes.Blue, 3)
                Dim rPenOwner As Pen = New Pen(Brushes.Cyan, 1)

                ' The owner key looks up a faction in U.Factions. A relation to "player" at or
                ' below relationEnemyForPlayer turns the sector dark red with a red outline.
                ' Otherwise it stays blue with a cyan outline.
                If s.Owner IsNot Nothing Then
                    Dim fct As xr_universe_faction = CType(U.Factions.Item(s.Owner), xr_universe_faction)
                    If fct Is Nothing = False Then
                        If fct.Relation("player") <= relationEnemyForPlayer Then
                            SectorBrush.Color = Color.DarkRed
                            rPen.Color = Color.DarkRed
                            rPenOwner.Color = Color.Red
                        End If
                    End If
                End If

                G.FillEllipse(SectorBrush, RectSector)
                G.DrawEllipse(rPen, RectSector)
                G.DrawEllipse(rPenOwner, RectSector)
                SectorBrush.Dispose()
                rPen.Dispose()
                rPenOwner.Dispose()

                Dim _TextSize As SizeF = G.MeasureString(_Secname, MapFont)
                Dim _TextPointX As Integer = CInt(RectSector.X + RectSector.Width / 2)
                ' The label is centred horizontally on the circle. Vertically it is placed half
                ' its own height plus _Step below the circle centre, so it clears the circle.
                Dim _TextPointY As Integer = CInt(RectSector.Y + (RectSector.Height / 2) + (_TextSize.Height / 2) + _Step)

                Dim TextBrush As Brush = Brushes.WhiteSmoke

                G.DrawString(_Secname, MapFont, TextBrush, _TextPointX, _TextPointY, format)

                ' User stations add a yellow dot of radius _Step - 3 (3 px) inside the sector
                ' circle.
                If s.HasUserStations Then
                    Dim _StationCircleStep As Integer = _Step - 3
                    Dim RectStation As Rectangle = New Rectangle
                    RectStation.X = CInt(_sX - _StationCircleStep)
                    RectStation.Y = CInt(_SY - (_StationCircleStep))
                    RectStation.Width = _StationCircleStep * 2
                    RectStation.Height = _StationCircleStep * 2
                    Dim YellowStation As SolidBrush = New SolidBrush(Color.Yellow)
                    G.FillEllipse(YellowStation, RectStation)
                    YellowStation.Dispose()
                End If

                ' This uses AndAlso, so HasSpecialist and
                ' Combo_Specialists.SelectedItem.Id are evaluated only when bShowSpecialists is
                ' True and an item is selected.
                If bShowSpecialists AndAlso Combo_Specialists.SelectedItem IsNot Nothing AndAlso s.HasSpecialist(CStr(Combo_Specialists.SelectedItem.Id)) Then
                    Dim DataFont As Font = New Font(Me.Universe_Map_Panel.Font, FontStyle.Bold)
                    Dim TextSize As SizeF = G.MeasureString("s", DataFont)
                    Dim numberFormat As New StringFormat
                    numberFormat.Alignment = StringAlignment.Center
                    numberFormat.LineAlignment = StringAlignment.Center

                    ' A black box holding a cyan "s" is drawn just outside the circle's top-left
                    ' corner. Its bottom-right corner touches the circle's bounding rectangle.
                    G.FillRectangle(Brushes.Black, RectSector.Left - TextSize.Width, RectSector.Top - TextSize.Height, TextSize.Width, TextSize.Height)
                    G.DrawString("s", DataFont, Brushes.Cyan, RectSector.Left - TextSize.Width / 2, RectSector.Top - TextSize.Height / 2, numberFormat)

                    DataFont.Dispose()
                End If

                ' The shipyard triangle sits up and to the right of the circle. With _Step 6, its
                ' centre is 10 px right of and 10 px above the sector centre, its apex is 3 px
                ' above that, and its base is 3 px below, spanning 6 px. The 4-px black outline is
                ' drawn first and the white fill over it, leaving a dark border.
                If s.HasShipyards Then
                    Dim Ox As Single = _sX + _Step + 4
                    Dim Oy As Single = _SY - _Step - 4
                    Dim O1 As Point = New Point(CInt(Ox), CInt(Oy - _Step + 3))
                    Dim O2 As Point = New Point(CInt(Ox - _Step + 3), CInt(Oy + _Step - 3))
                    Dim O3 As Point = New Point(CInt(Ox + _Step - 3), CInt(Oy + _Step - 3))
                    Dim O As Point() = New Point() {O1, O2, O3}
                    Dim OBlack As Pen = New Pen(Brushes.Black, 4)
                    G.DrawPolygon(OBlack, O)
                    OBlack.Dispose()
                    G.FillPolygon(Brushes.White, O)

                End If

                ' Shifts the rectangle by half the visible width and height, so the stored
                ' CursorRect is not in the translated drawing coordinates used above.
                RectSector.X = CInt(RectSector.X + G.VisibleClipBounds.Width / 2)
                RectSector.Y = CInt(RectSector.Y + G.VisibleClipBounds.Height / 2)

                Dim SectorObject As map_object = New map_object()
                SectorObject.CursorRect = RectSector
                SectorObject.Tag = s

                Map_Objects.Add(SectorObject)

            Next s
            format.Dispose()
            MapFont.Dispose()

        End If

        ' Runs whether or not a cluster was found, undoing the translation applied for drawing.
        G.ResetTransform()
    End Sub

#End Region

End Class
