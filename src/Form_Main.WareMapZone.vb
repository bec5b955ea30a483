' Draws a close-up map of a single zone for the ware view and handles mouse clicks on that map
' panel. The draw routine finds the zone by key, fits its bounding box to the panel, and draws
' three layers: NPC stations, NPC stations under construction, and the player's build spots. For
' each marker it stores a hit rectangle and the source object in WareMap_Objects. The click
' handlers read that collection back, after removing the pan offset in WareMap_MouseDx, to drill
' into a deeper view, open a station dialog, or reset the view, so they only match what was last
' painted. WareMap_ResetView restores the default pan and zoom that the draw routine uses.
Imports System.Drawing.Drawing2D

Partial Public Class Form_Main
	Inherits System.Windows.Forms.Form

#Region "Ware map"

	''' <summary>
	''' Renders the zone whose Key equals ZoneKey onto the buffered surface. When no zone matches,
	''' it only clears the surface to black and resets the transform, leaving the labels and
	''' WareMap_Objects as they were.
	''' </summary>
	Private Sub UniverseWare_DrawZone(e As BufferedGraphics, ByVal ZoneKey As String)
		Dim Graph As Graphics = e.Graphics
		'se conocemos la zona, dibujamos sus componentes
		'obtenemos el tamaño de la zona
		Dim MapGalaxy As xr_universe_galaxy
		' With no universe selected, the map falls back to the standard galaxy, so the search
		' below always has a galaxy to walk.
		If SelectedUniverse Is Nothing Then
			MapGalaxy = xr.StandartGalaxy
		Else
			MapGalaxy = SelectedUniverse.Galaxy
		End If
		Dim MapCluster As xr_universe_cluster = Nothing
		Dim MapClusterName As String = ""
		Dim MapSector As xr_universe_sector = Nothing
		Dim MapSectorName As String = ""
		Dim MapZone As xr_universe_zone = Nothing
		' ZoneFound drives the three nested exits, because Exit For leaves only the innermost
		' loop. The loops reuse variables declared above, so after a match they still hold the
		' first matching cluster, sector and zone for the header text.
		Dim ZoneFound As Boolean = False
		Dim PointSize As Integer = 6
		Graph.Clear(Color.Black)
		'localizamos la zona
		For Each MapCluster In MapGalaxy.Clusters
			MapClusterName = MapCluster.Name
			For Each MapSector In MapCluster.Sectors
				MapSectorName = MapSector.Name
				For Each MapZone In MapSector.Zones
					If MapZone.Key = ZoneKey Then
						ZoneFound = True
						Exit For
					End If
				Next
				If ZoneFound Then Exit For
			Next
			If ZoneFound Then Exit For
		Next
		If ZoneFound Then
			'el tamaño de la zona
			Dim MapZoneSize As xr_universe_size = MapZone.Size
			'determinamos la escala de visualizacion ...
			Dim MaxMapLength As Double = 0
			' Width is the horizontal extent. The larger of Length and Height becomes the vertical
			' extent, so one scale fits the box whichever vertical axis is shown.
			Dim MaxMapWidth As Double = MapZoneSize.Width
			'y el desplazamiento del origen de coordenadas
			Dim CenterX, CenterY, CenterZ As Double
			'   determinamos el área del panel en la cual dibujar
			Dim panelH As Single = Graph.VisibleClipBounds.Height - 20
			' The drawable area is the visible clip minus a 20-pixel margin in each direction.
			Dim panelW As Single = Graph.VisibleClipBounds.Width - 20

			'solo escribimos la cabecera, descripción y recursos del sector
			Label_MapWare.Text = Replace(Localize.Text("[4,10]"), "%%1", Get_Lang(MapGalaxy.Name) & " > " & Get_Lang(MapClusterName) & " > " & Get_Lang(MapSectorName) & " > " & Get_Lang(MapZone.Name))
			With Button_MapWare_Back
				' The back button is enabled and labeled with the parent sector's name.
				.Text = Get_Lang(MapSector.Name)
				.Enabled = True
			End With
			Label_MapWare_Description.Text = ""
			Label_MapWare_Resources.Text = ""

			If MapZoneSize.Length >= MapZoneSize.Height Then
				MaxMapLength = MapZoneSize.Length
			Else
				MaxMapLength = MapZoneSize.Height
			End If
			Dim scaleX, scaleZ, scale As Double
			scale = 0
			' Scale is world units per pixel. The larger ratio wins so the box fits both ways, and
			' it is then multiplied by the user zoom. For example, width 100000 and vertical
			' extent 60000 on a 780x580 area give 128.2 and 103.4, so scale is 128.2 × 1.7 ≈ 218,
			' and the zone spans about 459 of the 780 pixels.
			scaleZ = MaxMapLength / panelH
			scaleX = MaxMapWidth / panelW
			If scaleX > scaleZ Then
				scale = scaleX * WareMap_UserScale
			Else
				scale = scaleZ * WareMap_UserScale
			End If
			' A zero scale can come from an empty zone box or a zero user zoom. Falling back to 1
			' keeps the position divisions below from dividing by zero.
			If scale = 0 Then scale = 1
			'activamos el Antialiasing
			Graph.CompositingQuality = CompositingQuality.HighQuality
			Graph.SmoothingMode = SmoothingMode.AntiAlias
			'desplazamos el origen de coordenadas al centro del panel
			Graph.TranslateTransform(Graph.VisibleClipBounds.Width / 2! + WareMap_MouseDx.DX, Graph.VisibleClipBounds.Height / 2! + WareMap_MouseDx.DY)
			'dibujamos los ejes
			Universe_Map_DrawAxes(Graph, panelW, panelH, WareMap_VerticalAxis)
			'preparamos el cuerpo de los puntos
			CenterX = MapZoneSize.X + MapZoneSize.Width / 2
			' These are the zone box's center in world coordinates. Subtracting them below puts
			' the zone's middle at the translated origin, which is the panel center plus the pan
			' offset.
			CenterY = MapZoneSize.Y + MapZoneSize.Height / 2
			CenterZ = MapZoneSize.Z + MapZoneSize.Length / 2
			' Labels are centered on their anchor point both horizontally and vertically.
			Dim numFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
			Dim myFont As New Font(Panel_UniverseWare.Font, System.Drawing.FontStyle.Regular)

			'dibujamos las estaciones de la zona
			WareMap_Objects = New Collection
			' WareMap_Objects is rebuilt on every paint of a found zone, in drawing order: NPC
			' stations, then NPC construction sites, then player build spots.
			For Each station As xr_universe_npc_station In MapZone.NPC_Stations
				' World X maps to screen X. The vertical coordinate is Z or Y depending on
				' WareMap_VerticalAxis and is negated because screen Y grows downward. For
				' example, X = CenterX + 21800 with scale 218 lands 100 pixels right of the
				' origin.
				Dim wX As Single = CSng((station.Position.X - CenterX) / scale)
				Dim wY As Single
				If WareMap_VerticalAxis = VerticalAxis.Axis_Z Then
					wY = CSng(-(station.Position.Z - CenterZ) / scale)
				Else
					wY = CSng(-(station.Position.Y - CenterY) / scale)
				End If
				Dim wStationRect As New Rectangle()
				With wStationRect
					' The marker is a 12x12 square centered on the projected point, and the Single
					' values are converted to Integer on assignment.
					.X = wX - PointSize
					.Y = wY - PointSize
					.Width = PointSize * 2
					.Height = PointSize * 2
				End With
				'dibujamos la estacion
				Dim RectBrush As New SolidBrush(Color.LightGray)
				Dim myPen As New System.Drawing.Pen(Brushes.Gray, 3)
				' Stations whose owner's relation to "player" is at or below
				' relationEnemyForPlayer are drawn in red instead of gray.
				If station.Owner IsNot Nothing Then
					Dim NPC_Faction As xr_universe_faction = MapGalaxy.Factions.Item(station.Owner)
					If (NPC_Faction IsNot Nothing) AndAlso (NPC_Faction.Relation("player") <= relationEnemyForPlayer) Then
						RectBrush.Color = Color.DarkRed
						myPen.Color = Color.Red
					End If
				End If
				' The 3-pixel outline is drawn first, so the fill covers its inner part and leaves
				' a thinner border outside the square.
				Graph.DrawRectangle(myPen, wStationRect)
				Graph.FillRectangle(RectBrush, wStationRect)
				RectBrush.Dispose()
				myPen.Dispose()
				'si es un astillero dibujamos el logo
				If (station.Station IsNot Nothing) Then
					If station.Station.IsShipyard Then
						' The shipyard logo is a black triangle inset one pixel inside the square,
						' with its apex at top center and its base along the bottom.
						Dim P1 As New System.Drawing.Point(Math.Round(wX), Math.Round(wY - PointSize + 1))
						Dim P2 As New System.Drawing.Point(Math.Round(wX - PointSize + 1), Math.Round(wY + PointSize - 1))
						Dim P3 As New System.Drawing.Point(Math.Round(wX + PointSize - 1), Math.Round(wY + PointSize - 1))
						Dim LogoPoints As Point() = {P1, P2, P3}
						Graph.FillPolygon(Brushes.Black, LogoPoints)
					End If
				End If
				'dibujamos las etiquetas
				'   el nombre de la estación
				Dim Texto As String = Get_Lang(station.Name)
				' When the owner faction has a short name, it prefixes the label and spaces in the
				' station name become line breaks, so multi-word names stack. A trailing asterisk
				' marks a station whose data HasChanged.
				Dim nFaction As xr_universe_faction = MapGalaxy.Factions.Item(station.Owner)
				If (nFaction IsNot Nothing) AndAlso (nFaction.ShortName IsNot Nothing) Then
					Texto = Get_Lang(nFaction.ShortName) & " " & Replace(Texto, " ", vbCrLf)
				End If
				If (station.Station IsNot Nothing) AndAlso station.Station.HasChanged Then
					Texto &= "*"
				End If
				Dim TextSize As SizeF = Graph.MeasureString(Texto, myFont)
				Dim wTextX As Integer = wStationRect.X + (wStationRect.Width / 2)
				' The text's vertical center is placed half its height plus PointSize below the
				' marker center, and 3 more pixels are added at draw time. With centered
				' alignment, the text top sits 3 pixels below the square's bottom edge.
				Dim wTextY As Integer = wStationRect.Y + (wStationRect.Height / 2) + (TextSize.Height / 2) + PointSize
				Dim TextBrush As Brush = Brushes.WhiteSmoke
				Graph.DrawString(Texto, myFont, TextBrush, wTextX, wTextY + 3, numFormat)
				'registramos el mapobject
				wStationRect.X += Graph.VisibleClipBounds.Width / 2!
				wStationRect.Y += Graph.VisibleClipBounds.Height / 2!
				' The hit rectangle is shifted by half the panel but not by the pan offset. The
				' click handlers subtract the pan from the mouse point to land in the same
				' coordinates. Tag keeps the station for the double-click dialog.
				Dim myMapObj As New map_object With {.CursorRect = wStationRect, .Tag = station}
				WareMap_Objects.Add(myMapObj)
				'verificamos si debemos dibujar los valores
				If Check_WareReputation.Checked AndAlso station.Owner IsNot Nothing Then
					' With the reputation box checked, hostile stations keep their marker and hit
					' area but skip the balance figure, because Continue For jumps to the next
					' station.
					Dim NPC_Faction As xr_universe_faction = MapGalaxy.Factions.Item(station.Owner)
					If (NPC_Faction IsNot Nothing) AndAlso (NPC_Faction.Relation("player") <= relationEnemyForPlayer) Then
						Continue For
					End If
				End If
				' The balance for the selected ware comes either from the offers filtered by the
				' combo's text, or from Balance_New at the time chosen in TimeSelector_Ware, with
				' the all-fabrics checkbox inverted as its third argument.
				If user_interface.WithNPCStations_Ware AndAlso station.Station IsNot Nothing Then
					Dim CurrentTime As Integer = Me.TimeSelector_Ware.CurrentTime
					Dim WareBalance As Collection = Nothing
					If user_interface.BalanceByOffers_Ware Then
						WareBalance = station.Station.Balance_Offers(CStr(Combo_OfferFilter.SelectedItem))
					Else
						WareBalance = station.Station.Balance_New(CurrentTime, False, Not Check_AllFabrics.Checked)
					End If
					If Not IsNothing(WareBalance) Then
						For Each WareItem As user_balance_item In WareBalance
							' Only items for SelectedWare are drawn. If several items match, each
							' draws its figure and the last one's texts end up in Name.
							If WareItem.Ware.Id = SelectedWare.Id Then
								Dim DebitTitle As String = WareItem.DebitText
								Dim CreditTitle As String = WareItem.CreditText
								Dim BalanceTitle As String = WareItem.BalanceText
								Dim BalanceBrush As Brush = Brushes.LightGray
								' A positive balance is shown in green, a negative one in orange,
								' and zero stays gray with its text replaced by "0".
								Select Case WareItem.Balance
									Case Is > 0 : BalanceBrush = Brushes.LightGreen
									Case Is < 0 : BalanceBrush = Brushes.DarkOrange
									Case 0 : BalanceTitle = "0"
								End Select
								Dim ValueFont As New Font(myFont, FontStyle.Bold)
								Dim ValueSize As SizeF = Graph.MeasureString(BalanceTitle, ValueFont)
								Dim valueX As Integer = wX - ValueSize.Width / 2
								' The figure is centered horizontally over the marker, and its
								' bottom sits 2 pixels above the square's top edge.
								Dim valueY As Integer = wY - PointSize - ValueSize.Height - 2
								Graph.DrawString(BalanceTitle, ValueFont, BalanceBrush, valueX, valueY)
								ValueFont.Dispose()
								' Name receives the localized template with %%1 as the debit text
								' and %%2 as the credit text. Markers without a matching ware item
								' keep no Name.
								myMapObj.Name = Replace(Replace(Localize.Text("[4,15]"), "%%1", DebitTitle), "%%2", CreditTitle)
							End If
						Next
					End If
				End If
			Next
			'dibujamos las estaciones en construccion
			For Each buildcon As xr_universe_buildcon In MapZone.BuildconsNPC
				' Construction sites without an NPC station are skipped. The rest are drawn,
				' labeled, registered and given balances exactly as the built NPC stations above.
				Dim station As xr_universe_npc_station = buildcon.NPC_Station
				If Not IsNothing(station) Then
					Dim wX As Single = CSng((station.Position.X - CenterX) / scale)
					Dim wY As Single
					If WareMap_VerticalAxis = VerticalAxis.Axis_Z Then
						wY = CSng(-(station.Position.Z - CenterZ) / scale)
					Else
						wY = CSng(-(station.Position.Y - CenterY) / scale)
					End If
					Dim wStationRect As New Rectangle()
					With wStationRect
						.X = wX - PointSize
						.Y = wY - PointSize
						.Width = PointSize * 2
						.Height = PointSize * 2
					End With
					'dibujamos la estacion
					Dim RectBrush As New SolidBrush(Color.LightGray)
					Dim myPen As New System.Drawing.Pen(Brushes.Gray, 3)
					If station.Owner IsNot Nothing Then
						Dim bFaction As xr_universe_faction = MapGalaxy.Factions.Item(station.Owner)
						If (bFaction IsNot Nothing) AndAlso (bFaction.Relation("player") <= relationEnemyForPlayer) Then
							RectBrush.Color = Color.DarkRed
							myPen.Color = Color.Red
						End If
					End If
					Graph.DrawRectangle(myPen, wStationRect)
					Graph.FillRectangle(RectBrush, wStationRect)
					RectBrush.Dispose()
					myPen.Dispose()
					'si es un astillero dibujamos el logo
					If (station.Station IsNot Nothing) Then
						If station.Station.IsShipyard Then
							Dim P1 As New System.Drawing.Point(Math.Round(wX), Math.Round(wY - PointSize + 1))
							Dim P2 As New System.Drawing.Point(Math.Round(wX - PointSize + 1), Math.Round(wY + PointSize - 1))
							Dim P3 As New System.Drawing.Point(Math.Round(wX + PointSize - 1), Math.Round(wY + PointSize - 1))
							Dim LogoPoints As Point() = {P1, P2, P3}
							Graph.FillPolygon(Brushes.Black, LogoPoints)
						End If
					End If
					'dibujamos las etiquetas
					'   el nombre de la estación
					Dim Texto As String = Get_Lang(station.Name)
					Dim nFaction As xr_universe_faction = MapGalaxy.Factions.Item(station.Owner)
					If (nFaction IsNot Nothing) AndAlso (nFaction.ShortName IsNot Nothing) Then
						Texto = Get_Lang(nFaction.ShortName) & " " & Replace(Texto, " ", vbCrLf)
					End If
					If (station.Station IsNot Nothing) AndAlso station.Station.HasChanged Then
						Texto &= "*"
					End If
					Dim TextSize As SizeF = Graph.MeasureString(Texto, myFont)
					Dim wTextX As Integer = wStationRect.X + (wStationRect.Width / 2)
					Dim wTextY As Integer = wStationRect.Y + (wStationRect.Height / 2) + (TextSize.Height / 2) + PointSize
					Dim TextBrush As Brush = Brushes.WhiteSmoke
					Graph.DrawString(Texto, myFont, TextBrush, wTextX, wTextY + 3, numFormat)
					'registramos el mapobject
					wStationRect.X += Graph.VisibleClipBounds.Width / 2!
					wStationRect.Y += Graph.VisibleClipBounds.Height / 2!
					Dim myMapObj As New map_object With {.CursorRect = wStationRect, .Tag = station}
					WareMap_Objects.Add(myMapObj)
					'verificamos si debemos dibujar los valores
					If Check_WareReputation.Checked AndAlso station.Owner IsNot Nothing Then
						Dim bFaction As xr_universe_faction = MapGalaxy.Factions.Item(station.Owner)
						If (bFaction IsNot Nothing) AndAlso (bFaction.Relation("player") <= relationEnemyForPlayer) Then
							Continue For
						End If
					End If
					If user_interface.WithNPCStations_Ware AndAlso station.Station IsNot Nothing Then
						Dim CurrentTime As Integer = Me.TimeSelector_Ware.CurrentTime
						Dim WareBalance As Collection = Nothing
						If user_interface.BalanceByOffers_Ware Then
							WareBalance = station.Station.Balance_Offers(CStr(Combo_OfferFilter.SelectedItem))
						Else
							WareBalance = station.Station.Balance_New(CurrentTime, False, Not Check_AllFabrics.Checked)
						End If
						If Not IsNothing(WareBalance) Then
							For Each WareItem As user_balance_item In WareBalance
								If WareItem.Ware.Id = SelectedWare.Id Then
									Dim DebitTitle As String = WareItem.DebitText
									Dim CreditTitle As String = WareItem.CreditText
									Dim BalanceTitle As String = WareItem.BalanceText
									Dim BalanceBrush As Brush = Brushes.LightGray
									Select Case WareItem.Balance
										Case Is > 0 : BalanceBrush = Brushes.LightGreen
										Case Is < 0 : BalanceBrush = Brushes.DarkOrange
										Case 0 : BalanceTitle = "0"
									End Select
									Dim ValueFont As New Font(myFont, FontStyle.Bold)
									Dim ValueSize As SizeF = Graph.MeasureString(BalanceTitle, ValueFont)
									Dim valueX As Integer = wX - ValueSize.Width / 2
									Dim valueY As Integer = wY - PointSize - ValueSize.Height - 2
									Graph.DrawString(BalanceTitle, ValueFont, BalanceBrush, valueX, valueY)
									ValueFont.Dispose()
									myMapObj.Name = Replace(Replace(Localize.Text("[4,15]"), "%%1", DebitTitle), "%%2", CreditTitle)
								End If
							Next
						End If
					End If
				End If
			Next
			'dibujamos los marcadores de las estaciones del jugador existentes
			For Each buildcon As xr_universe_buildcon In MapZone.Buildcons
				' Each player build spot is looked up in SelectedComplex by zone key and buildcon
				' key. A match draws a full station marker, while no match, or no complex, draws a
				' small cross.
				Dim wX As Single = CSng((buildcon.Position.X - CenterX) / scale)
				Dim wY As Single
				If WareMap_VerticalAxis = VerticalAxis.Axis_Z Then
					wY = CSng(-(buildcon.Position.Z - CenterZ) / scale)
				Else
					wY = CSng(-(buildcon.Position.Y - CenterY) / scale)
				End If
				Dim wStationRect As Rectangle
				'verificamos si se trata de una estación actualmente existente
				Dim ThisStation As user_station = Nothing
				If Me.SelectedComplex IsNot Nothing Then
					ThisStation = SelectedComplex.GetStationByBuildcon(MapZone.Key, buildcon.Key)
				End If
				If ThisStation Is Nothing Then
					'no existe la estación
					Dim w2PointSize As Integer = PointSize - 2
					' An unused spot is an 8x8 cross drawn twice, first with a 3-pixel blue pen
					' and then with a 1-pixel cyan pen on top, giving a cyan line edged in blue.
					' It is registered with the buildcon as Tag and has no label or balance.
					wStationRect = New Rectangle() With {.X = wX - w2PointSize, .Y = wY - w2PointSize, .Width = w2PointSize * 2, .Height = w2PointSize * 2}
					'creamos la estación
					Dim RectPen As New System.Drawing.Pen(Brushes.Blue, 3)
					Dim RectPen2 As New System.Drawing.Pen(Brushes.Cyan, 1)
					Graph.DrawLine(RectPen, wStationRect.X, wStationRect.Y, wStationRect.X + wStationRect.Width, wStationRect.Y + wStationRect.Height)
					Graph.DrawLine(RectPen, wStationRect.X, wStationRect.Y + wStationRect.Height, wStationRect.X + wStationRect.Width, wStationRect.Y)

					Graph.DrawLine(RectPen2, wStationRect.X, wStationRect.Y, wStationRect.X + wStationRect.Width, wStationRect.Y + wStationRect.Height)
					Graph.DrawLine(RectPen2, wStationRect.X, wStationRect.Y + wStationRect.Height, wStationRect.X + wStationRect.Width, wStationRect.Y)
					RectPen.Dispose()
					RectPen2.Dispose()

					wStationRect.X += Graph.VisibleClipBounds.Width / 2!
					wStationRect.Y += Graph.VisibleClipBounds.Height / 2!
					Dim myMapObj As New map_object With {.CursorRect = wStationRect, .Tag = buildcon}
					WareMap_Objects.Add(myMapObj)
				Else
					'la estación existe, dibujamos esto y sus valores actuales
					wStationRect = New Rectangle() With {.X = wX - PointSize, .Y = wY - PointSize, .Width = PointSize * 2, .Height = PointSize * 2}
					'creamos la estación
					Dim RectPen As System.Drawing.Pen = Nothing
					Dim RectBrush, TextBrush As Brush
					RectBrush = Nothing : TextBrush = Nothing
					' Exists selects the colors: False gives a blue outline with cyan fill and
					' text, and True gives green with light-green fill and text.
					Select Case ThisStation.Exists
						Case False
							RectPen = New System.Drawing.Pen(Brushes.Blue, 3)
							RectBrush = Brushes.Cyan
							TextBrush = Brushes.Cyan
						Case True
							RectPen = New System.Drawing.Pen(Brushes.Green, 3)
							RectBrush = Brushes.LightGreen
							TextBrush = Brushes.LightGreen
					End Select
					Graph.DrawRectangle(RectPen, wStationRect)
					RectPen.Dispose()
					Graph.FillRectangle(RectBrush, wStationRect)
					'si es un astillero dibujamos el logo
					If (ThisStation.IsShipyard) Then
						Dim P1 As New System.Drawing.Point(Math.Round(wX), Math.Round(wY - PointSize + 1))
						Dim P2 As New System.Drawing.Point(Math.Round(wX - PointSize + 1), Math.Round(wY + PointSize - 1))
						Dim P3 As New System.Drawing.Point(Math.Round(wX + PointSize - 1), Math.Round(wY + PointSize - 1))
						Dim LogoPoints As Point() = {P1, P2, P3}
						Graph.FillPolygon(Brushes.Black, LogoPoints)
					End If
					'dibujamos las etiquetas
					'   el nombre de la estación
					Dim Texto As String = Get_Lang(ThisStation.Name)
					' Player station labels have no faction prefix and always break spaces into
					' lines.
					Texto = Replace(Texto, " ", vbCrLf)
					If (ThisStation.HasChanged) Then
						Texto &= "*"
					End If
					Dim TextSize As SizeF = Graph.MeasureString(Texto, myFont)
					Dim wTextX As Integer = wStationRect.X + (wStationRect.Width / 2)
					Dim wTextY As Integer = wStationRect.Y + (wStationRect.Height / 2) + (TextSize.Height / 2) + PointSize
					Graph.DrawString(Texto, myFont, TextBrush, wTextX, wTextY + 3, numFormat)
					'registramos el mapobject
					wStationRect.X += Graph.VisibleClipBounds.Width / 2!
					wStationRect.Y += Graph.VisibleClipBounds.Height / 2!
					Dim myMapObj As New map_object With {.CursorRect = wStationRect, .Tag = ThisStation}
					WareMap_Objects.Add(myMapObj)
					'verificamos si el jugador posee fábricas
					If user_interface.WithUserStations_Ware Then
						'dibujamos los valores
						Dim CurrentTime As Integer = Me.TimeSelector_Ware.CurrentTime
						' Player stations show the balance whenever WithUserStations_Ware is set.
						' The reputation filter does not apply to them, and the balance source
						' follows the same offers-or-time choice as NPC stations.
						Dim WareBalance As Collection = Nothing
						If user_interface.BalanceByOffers_Ware Then
							WareBalance = ThisStation.Balance_Offers(CStr(Combo_OfferFilter.SelectedItem))
						Else
							WareBalance = ThisStation.Balance_New(CurrentTime, False, Not Check_AllFabrics.Checked)
						End If
						If Not IsNothing(WareBalance) Then
							For Each WareItem As user_balance_item In WareBalance
								If WareItem.Ware.Id = SelectedWare.Id Then
									Dim DebitTitle As String = WareItem.DebitText
									Dim CreditTitle As String = WareItem.CreditText
									Dim BalanceTitle As String = WareItem.BalanceText
									Dim BalanceBrush As Brush = Brushes.LightGray
									Select Case WareItem.Balance
										Case Is > 0 : BalanceBrush = Brushes.LightGreen
										Case Is < 0 : BalanceBrush = Brushes.DarkOrange
										Case 0 : BalanceTitle = "0"
									End Select
									Dim ValueFont As New Font(myFont, FontStyle.Bold)
									Dim ValueSize As SizeF = Graph.MeasureString(BalanceTitle, ValueFont)
									Dim valueX As Integer = wX - ValueSize.Width / 2
									Dim valueY As Integer = wY - PointSize - ValueSize.Height - 2
									Graph.DrawString(BalanceTitle, ValueFont, BalanceBrush, valueX, valueY)
									ValueFont.Dispose()
									myMapObj.Name = Replace(Replace(Localize.Text("[4,15]"), "%%1", DebitTitle), "%%2", CreditTitle)
								End If
							Next
						End If
					End If
				End If
			Next
			' The font and string format exist only in the found branch, so they are disposed here
			' rather than after the If.
			myFont.Dispose()
			numFormat.Dispose()
		End If
		' The transform is reset on both paths so later drawing on the same Graphics is not
		' shifted by this map's translation.
		Graph.ResetTransform()
	End Sub

	''' <summary>
	''' A right click toggles the vertical axis between Z and Y and repaints. A left click on a
	''' marker drills down from galaxy to cluster, cluster to sector, or sector to zone, resetting
	''' pan and zoom and calling the paint handler directly.
	''' </summary>
	Private Sub Panel_UniverseWare_MouseClick(sender As Object, e As MouseEventArgs) Handles Panel_UniverseWare.MouseClick
		'verificamos si se hizo click en el panel de los cuadrantes
		If e.Button = Windows.Forms.MouseButtons.Right Then
			If WareMap_VerticalAxis = VerticalAxis.Axis_Z Then
				WareMap_VerticalAxis = VerticalAxis.Axis_Y
			Else
				WareMap_VerticalAxis = VerticalAxis.Axis_Z
			End If
			Panel_UniverseWare.Refresh()
			Exit Sub
		End If
		'desplazamos a la vista requerida más cercana
		If e.Button = Windows.Forms.MouseButtons.Left Then
			For Each MyMapObj As map_object In WareMap_Objects
				' Subtracting the pan offset from the mouse point puts it in the same coordinates
				' as the stored hit rectangles.
				If MyMapObj.CursorRect.Contains(New Point(e.X - WareMap_MouseDx.DX, e.Y - WareMap_MouseDx.DY)) Then
					'el objeto posee tags, podemos usarlos para determinar la acción posterior
					Select Case WareMap_View
						Case Map_Views.Galaxy
							With WareMap_Currents
								.ClusterKey = MyMapObj.Tag.Key
								.SectorKey = ""
								.ZoneKey = ""
							End With
							WareMap_ResetView()
							WareMap_View = Map_Views.Cluster
							Panel_UniverseWare_Paint(sender, Nothing)
						Case Map_Views.Cluster
							With WareMap_Currents
								.SectorKey = MyMapObj.Tag.Key
								.ZoneKey = ""
							End With
							WareMap_ResetView()
							WareMap_View = Map_Views.Sector
							Panel_UniverseWare_Paint(sender, Nothing)
						Case Map_Views.Sector
							With WareMap_Currents
								' In sector view, only markers whose Tag is a zone lead into zone
								' view, and other markers there do nothing.
								If TypeOf (MyMapObj.Tag) Is xr_universe_zone Then
									.ZoneKey = MyMapObj.Tag.key
									WareMap_ResetView()
									WareMap_View = Map_Views.Zone
									Panel_UniverseWare_Paint(sender, Nothing)
								End If
							End With
						Case Map_Views.Zone
					End Select
				End If
			Next
			' The header label and back button are refreshed so the text set during the repaint
			' shows at once.
			Label_MapWare.Refresh()
			Button_MapWare_Back.Refresh()
		End If
	End Sub

	''' <summary>
	''' In zone view, double-clicking an NPC station that has Station data, or a player station,
	''' opens Form_Station modally on the default form instance. Any other double click, including
	''' one on empty space or in another view, resets pan and zoom and repaints.
	''' </summary>
	Private Sub Panel_UniverseWare_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Panel_UniverseWare.MouseDoubleClick
		Dim bDone As Boolean = False
		If e.Button = Windows.Forms.MouseButtons.Left Then
			'desplazamos a la vista de estaciones
			For Each MyMapObj As map_object In WareMap_Objects
				If MyMapObj.CursorRect.Contains(New Point(e.X - WareMap_MouseDx.DX, e.Y - WareMap_MouseDx.DY)) Then
					'el objeto posee tags, podemos usarlos para determinar la acción posterior
					Select Case WareMap_View
						Case Map_Views.Galaxy
						Case Map_Views.Cluster
						Case Map_Views.Sector
						Case Map_Views.Zone
							'verificamos si se trata de una estación NPC o edificio
							If TypeOf (MyMapObj.Tag) Is xr_universe_npc_station Then
								Dim myStationObj As xr_universe_npc_station = MyMapObj.Tag
								If Not IsNothing(myStationObj.Station) Then
									'desplazamos a la estación
									Dim myForm As Form_Station = My.Forms.Form_Station
									myForm.Station = myStationObj
									myForm.ShowDialog()
									bDone = True
								End If
							End If
							If TypeOf (MyMapObj.Tag) Is user_station Then
								Dim myStationObj As user_station = MyMapObj.Tag
								If Not IsNothing(myStationObj) Then
									'desplazamos a la estación
									Dim myForm As Form_Station = My.Forms.Form_Station
									myForm.Station = myStationObj
									myForm.ShowDialog()
									bDone = True
								End If
							End If
					End Select
				End If
			Next
		End If
		'verificamos si debemos volver a la vista de galaxia
		If Not bDone Then
			Me.WareMap_ResetView()
			Panel_UniverseWare_Paint(Nothing, Nothing)
		End If
	End Sub

	''' <summary>
	''' This sets both pan pairs to zero and the zoom factor to 1.7. Because the scale is multiplied
	''' by this factor, the zone then fills about 1/1.7, roughly 59%, of the panel's limiting
	''' dimension.
	''' </summary>
	Private Sub WareMap_ResetView()
		WareMap_MouseDx.PX = 0
		WareMap_MouseDx.PY = 0
		WareMap_MouseDx.DX = 0
		WareMap_MouseDx.DY = 0
		WareMap_UserScale = 1.7!
	End Sub

#End Region

End Class
