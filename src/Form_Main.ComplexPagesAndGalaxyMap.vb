' Runs the complex and station editing pages and draws the galaxy overview map. Selections in
' ComplexTree pick one of three balance panels (system, complex or station), fill Map_Currents
' with the cluster, sector and zone keys, set Map_View and repaint the map. Selections in
' StationTree route to a production view and a building view for a station, sequence, stage or
' component. SelectedComplex, SelectedStation and Button_Accept_Station are shared across these
' handlers. CanChangeValue is held False while controls are changed from code. Universe_DrawGalaxy
' paints clusters, jumpways and markers, and rebuilds Map_Objects with each cluster's rectangle.
Imports System.Math

Partial Public Class Form_Main
    Inherits System.Windows.Forms.Form

#Region "Declarations - Complex"

    ''' <summary>
    ''' Loads an existing station into the editor. The builder and station combo boxes are matched
    ''' by display text, so if two entries share a localized name, the first one wins. The editor
    ''' and tree get Station.Clone, while Button_Accept_Station keeps the instance that was passed
    ''' in. The accept button gets text "[3,34]" and is disabled, unlike Complex_CreateStation.
    ''' CanChangeValue stays False until the very end.
    ''' </summary>
    Private Sub Complex_SetSelectedStation(Station As user_station)

        CanChangeValue = False

        ' Builder key and localized name both come from the user's station data for this Id, not
        ' from the Station argument itself.
        Dim _xrsBuilder As String = user.Station_GetById(Station.Id).Builder
        Dim _xrsStation As String = xr.Get_Lang(user.Station_GetById(Station.Id).Name)
        Dim _Builder As String = ""

        ' If any lookup below throws, for example a builder key that xr.Builders lacks, the combo
        ' boxes stay wherever they got to and the method carries on with the selection part.
        Try

            _Builder = xr.Builders(_xrsBuilder).name

            ' Linear search by text. If nothing matches, SelectedIndex keeps its previous value.
            For i = 0 To ComboBox_Builders.Items.Count - 1

                If ComboBox_Builders.Items.Item(i) = _Builder Then

                    ComboBox_Builders.SelectedIndex = i

                    Exit For

                End If

            Next

            ' The station list is rebuilt from the chosen builder's build module before the
            ' station is searched for, so only that builder's stations can be matched.
            ComboBox_Station.Items.Clear()

            For Each _Station As xr_station In xr.Builders(_xrsBuilder).Buildmodule.Stations

                ComboBox_Station.Items.Add(xr.Get_Lang(_Station.Name))

            Next

            For i = 0 To ComboBox_Station.Items.Count - 1

                If ComboBox_Station.Items.Item(i) = _xrsStation Then

                    ComboBox_Station.SelectedIndex = i

                    Exit For

                End If

            Next

        Catch ex As Exception

        End Try

        Dim Selected As user_station = Station.Clone
        SelectedStation = Selected

        With Button_Accept

            .Text = xr.Localize.Text("[3,34]")
            .Enabled = False

        End With

        ' The stored instance is the argument, not the clone held in SelectedStation.
        Button_Accept_Station = Station

        StationTree_Set(Selected)

        CanChangeValue = True

    End Sub

    ''' <summary>
    ''' Starts a fresh station from a station Id and shows it in the tree. The accept button is
    ''' enabled with text "[3,33]". Button_Accept_Station is set to Nothing here, while the edit
    ''' path stores the station being edited.
    ''' </summary>
    Private Function Complex_CreateStation(StationId As String) As user_station
        SelectedStation = user.Station_New(StationId)
        StationTree_Set(SelectedStation)

        With Button_Accept
            .Text = xr.Localize.Text("[3,33]")
            .Enabled = True
        End With

        Button_Accept_Station = Nothing

        Return SelectedStation
    End Function

    ''' <summary>
    ''' Attaches a station to the current complex, creating one with Complex_New when none is
    ''' selected. The station's back-reference is set before it is added under Station.Key.
    ''' Production is re-initialised before the tree shows the station, and the complex is flagged
    ''' as changed.
    ''' </summary>
    Private Sub Complex_AddStation(Station As user_station)

        If IsNothing(SelectedComplex) Then Complex_New()

        Station.Complex = SelectedComplex
        SelectedComplex.Stations.Add(Station, Station.Key)
        SelectedComplex.InitializeProduction()
        ComplexTree.AddStation(Station)

        SelectedComplex.IsChanged = True

    End Sub

    ''' <summary>
    ''' Routes a ComplexTree selection by its runtime type. Universe items (galaxy, cluster, sector,
    ''' zone) show the system balance for that item and zoom the map to its level. A complex shows
    ''' its balance at galaxy level. A station shows its balance and zooms to its zone only when it
    ''' has a Buildcon. A Nothing sender just repaints the map and ware panels. Complex_SetButtons
    ''' runs in every case.
    ''' </summary>
    Private Sub ComplexTree_SelectedChanged(sender As Object) Handles ComplexTree.SelectedChanged

        ' The galaxy comes from the loaded universe, or xr.StandartGalaxy when none is loaded.
        ' Every connection-key lookup below uses it.
        Dim Galaxy As xr_universe_galaxy

        If SelectedUniverse Is Nothing Then

            Galaxy = xr.StandartGalaxy

        Else

            Galaxy = SelectedUniverse.Galaxy

        End If

        If Not IsNothing(sender) Then

            If TypeOf sender Is xr_universe_galaxy Then

                SelectedStation = Nothing
                System_Balance(ComplexTree.Complex, Galaxy)

                With Map_Currents

                    .ClusterKey = ""
                    .SectorKey = ""
                    .ZoneKey = ""

                End With

                Map_View = Map_Views.Galaxy

                Universe_Map_Panel_Paint(sender, Nothing)

            ElseIf TypeOf sender Is xr_universe_cluster Then

                ' sender is typed Object, so sender.Key is late-bound. The cluster is looked up
                ' again in the chosen galaxy by that key instead of using sender directly.
                Dim _Cluster As xr_universe_cluster = Galaxy.GetClusterByConnection(sender.Key)

                SelectedStation = Nothing
                System_Balance(ComplexTree.Complex, _Cluster)

                With Map_Currents

                    .ClusterKey = _Cluster.Key
                    .SectorKey = ""
                    .ZoneKey = ""

                End With

                Map_View = Map_Views.Cluster

                Universe_Map_Panel_Paint(sender, Nothing)

            ElseIf TypeOf sender Is xr_universe_sector Then

                Dim _Sector As xr_universe_sector = Galaxy.GetSectorByConnection(sender.Key)

                SelectedStation = Nothing
                System_Balance(ComplexTree.Complex, _Sector)

                With Map_Currents

                    ' Keys are filled from the top down to the selected level. For a sector,
                    ' ClusterKey is its parent cluster's key, SectorKey is its own key, and
                    ' ZoneKey stays empty.
                    .ClusterKey = _Sector.Cluster.Key
                    .SectorKey = _Sector.Key
                    .ZoneKey = ""

                End With

                Map_View = Map_Views.Sector

                Universe_Map_Panel_Paint(sender, Nothing)

            ElseIf TypeOf sender Is xr_universe_zone Then

                Dim _Zone As xr_universe_zone = Galaxy.GetZoneByConnection(sender.Key)

                SelectedStation = Nothing
                System_Balance(ComplexTree.Complex, _Zone)

                With Map_Currents

                    .ClusterKey = _Zone.Sector.Cluster.Key
                    .SectorKey = _Zone.Sector.Key
                    .ZoneKey = _Zone.Key

                End With

                Map_View = Map_Views.Zone

                Universe_Map_Panel_Paint(sender, Nothing)

            End If

            ' This is a separate If after the universe-type chain. It handles the user's own
            ' objects (complex or station) rather than map items.
            If TypeOf sender Is user_complex Then

                ' The complex balance is shown before SelectedComplex is replaced, using the
                ' sender directly.
                Complex_Balance(sender)

                SelectedStation = Nothing
                SelectedComplex = sender

                With Map_Currents

                    .ClusterKey = ""
                    .SectorKey = ""
                    .ZoneKey = ""

                End With

                Map_View = Map_Views.Galaxy

                Universe_Map_Panel_Paint(sender, Nothing)

            ElseIf TypeOf sender Is user_station Then

                Station_Balance(sender)

                SelectedStation = sender
                ' The station's own Complex becomes the selected complex, so choosing a station
                ' inside another complex switches SelectedComplex too.
                SelectedComplex = SelectedStation.Complex

                ' Cluster, Sector and Zone are read only when Buildcon is set. A station without
                ' one falls back to the galaxy view with all keys cleared.
                If Not IsNothing(SelectedStation.Buildcon) Then

                    With Map_Currents

                        .ClusterKey = SelectedStation.Cluster.Key
                        .SectorKey = SelectedStation.Sector.Key
                        .ZoneKey = SelectedStation.Zone.Key

                    End With

                    Map_View = Map_Views.Zone

                    Universe_Map_Panel_Paint(sender, Nothing)

                Else

                    With Map_Currents

                        .ClusterKey = ""
                        .SectorKey = ""
                        .ZoneKey = ""

                    End With

                    Map_View = Map_Views.Galaxy

                    Universe_Map_Panel_Paint(sender, Nothing)

                End If

            End If

        Else

            ' With nothing selected, both the map and the ware panel are repainted with no sender.
            Universe_Map_Panel_Paint(Nothing, Nothing)
            Panel_UniverseWare_Paint(Nothing, Nothing)

        End If

        Complex_SetButtons()

    End Sub

    ''' <summary>
    ''' Устанавливает текущий комплекс
    ''' </summary>
    ''' <param name="Complex">Комплекс, который необходимо сделать текущим</param>
    Private Sub Complex_Set(ByVal Complex As user_complex)

        ' The combo is synced with CanChangeValue off. If Complex is not in the list, IndexOf
        ' returns -1 and the combo selection is cleared.
        SelectedComplex = Complex

        'Подгоняем комбобокс к индексу текущего комплекса
        CanChangeValue = False
        Combo_Complex.SelectedIndex = Combo_Complex.Items.IndexOf(Complex)
        CanChangeValue = True

        With Me.ComplexTree

            ' The tree is hidden first and shown again only for a non-Nothing complex, so passing
            ' Nothing leaves it hidden.
            .Hide()

            If Not IsNothing(SelectedComplex) Then

                .Complex = SelectedComplex
                .Show()

            End If

        End With

    End Sub

    ''' <summary>
    ''' Отображает комплексный баланс, получаемый в <paramref name="Complex"/>
    ''' </summary>
    Private Sub Complex_Balance(ByVal Complex As user_complex)

        ' Only one balance panel is visible at a time: the system and station panels are hidden
        ' before the complex panel is shown.
        Me.SystemBalance.Hide()
        StationBalance.Hide()

        With Me.ComplexBalance

            .Hide()
            .Complex = Complex
            .Refresh()
            ' Removing before adding keeps exactly one WareSelected subscription, however often
            ' this method runs. RemoveHandler does nothing when the handler is not attached.
            RemoveHandler .WareSelected, AddressOf WareSelected
            AddHandler .WareSelected, AddressOf WareSelected
            .Show()

        End With


    End Sub

    ''' <summary>
    ''' Отображает баланс одной станции <paramref name="Station"/>
    ''' </summary>
    ''' <param name="Station">Станция, баланс которой надо отобразить</param>
    Private Sub Station_Balance(ByVal Station As user_station)

        Me.SystemBalance.Hide()
        ComplexBalance.Hide()

        ' When the panel already shows this station, it is only refreshed and shown, skipping
        ' reassignment and re-subscription.
        If Station.Equals(StationBalance.Station) = False Then

            With Me.StationBalance

                .Hide()
                .Station = Station
                .Refresh()
                RemoveHandler .WareSelected, AddressOf WareSelected
                AddHandler .WareSelected, AddressOf WareSelected
                .Show()

            End With

        Else

            StationBalance.Refresh()
            StationBalance.Show()

        End If

    End Sub

    ''' <summary>
    ''' Отбражает баланс системе
    ''' </summary>
    Private Sub System_Balance(ByVal Complex As user_complex, ByVal UniverseItem As Object)

        ComplexBalance.Hide()
        StationBalance.Hide()

        ' CheckReputation is copied from the checkbox at call time. UniverseItem is whichever
        ' galaxy, cluster, sector or zone the caller passes.
        With Me.SystemBalance

            .Hide()
            .CheckReputation = Check_Reputation.Checked
            .Complex = Complex
            .UniverseItem = UniverseItem
            .Show()

        End With

    End Sub

#End Region

#Region "Declarations - Station"

    ''' <summary>
    ''' Fills the description label from the station data found by Id. Setting the text also
    ''' triggers the label's resize logic through its TextChanged handler. The tree is then hidden,
    ''' given the station and shown again.
    ''' </summary>
    Private Sub StationTree_Set(ByVal Station As user_station)

        Dim xr_station As xr_station = user.Station_GetById(Station.Id)

        LabelStationDescription.Text = xr.Get_Lang(xr_station.Description)

        With Me.StationTree

            .Hide()
            .Station = Station
            .Show()

        End With

    End Sub

    ''' <summary>
    ''' Forwards text changes to the resize handler, so the label is re-laid out when its text
    ''' changes as well as when its size does.
    ''' </summary>
    Private Sub LabelStationDescription_TextChanged(sender As Object, e As System.EventArgs) Handles LabelStationDescription.TextChanged

        LabelStationDescription_Resize(sender, e)

    End Sub

    ''' <summary>
    ''' Dispatches a StationTree selection to the matching Set method. A Nothing sender, or any
    ''' other type, changes nothing.
    ''' </summary>
    Private Sub StationTree_SelectedChange(sender As Object) Handles StationTree.SelectedChanged

        If Not IsNothing(sender) Then

            If TypeOf sender Is user_station Then

                Dim Station As user_station = sender
                Station_Set(Station)

            ElseIf TypeOf sender Is user_sequence Then

                Dim Level As user_sequence = sender
                Sequence_Set(Level)

            ElseIf TypeOf sender Is user_stage Then

                Dim Stage As user_stage = sender
                Stage_Set(Stage)

            ElseIf TypeOf sender Is xr_component Then

                Dim Component As xr_component = sender
                Component_Set(Component)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Reacts to a product change only when the tree's current selection is a component with the
    ''' same Id. Changes for other components are ignored.
    ''' </summary>
    Private Sub StationTree_SelectedProductChanged(component As xr_component,
                                                   product As user_product) Handles StationTree.SelectedProductChanged

        If TypeOf Me.StationTree.SelectedItem Is xr_component AndAlso
           DirectCast(Me.StationTree.SelectedItem, xr_component).Id = component.Id Then
            Component_Set(component)
        End If

    End Sub

#Region "Station"

    ''' <summary>
    ''' Production is updated before building, for every level type.
    ''' </summary>
    Private Sub Station_Set(ByVal Station As user_station)

        Station_Production(Station)
        Station_Building(Station)

    End Sub

    ''' <summary>
    ''' Hides the level and component production views and the no-production label, then shows the
    ''' station-wide production panel. A Nothing station leaves all panels as they were.
    ''' </summary>
    Private Sub Station_Production(ByVal Station As user_station)

        If Not IsNothing(Station) Then

            LevelProduction.Hide()
            ComponentProduction.Hide()
            LabelNoProduction.Hide()

            With Me.StationProduction

                .Hide()
                .Station = Station
                RemoveHandler .WareSelected, AddressOf WareSelected
                AddHandler .WareSelected, AddressOf WareSelected
                .Show()

            End With

            Dim Energy_Consumer As Microsoft.VisualBasic.Collection = Nothing
            Dim Energy_Products As Microsoft.VisualBasic.Collection = Nothing
            Dim Wares_Consumer As Microsoft.VisualBasic.Collection = Nothing
            Dim Wares_Products As Microsoft.VisualBasic.Collection = Nothing

            Station.Balances(3600, Energy_Consumer, Energy_Products, Wares_Consumer, Wares_Products, True)

        End If

    End Sub

    ''' <summary>
    ''' The "for new" checkbox mirrors user.Building_ForNew only when the station has new stages.
    ''' Otherwise it is unchecked and disabled. StationBuild is first given the tree's station and
    ''' then the Station argument, so the argument is the final value.
    ''' </summary>
    Private Sub Station_Building(ByVal Station As user_station)

        If Not IsNothing(Station) Then

            CanChangeValue = False

            If Station.HasNewStages = True Then

                Check_Building_ForNew.Checked = user.Building_ForNew
                Check_Building_ForNew.Enabled = True

            Else

                Check_Building_ForNew.Checked = False
                Check_Building_ForNew.Enabled = False

            End If

            CanChangeValue = True

            LevelBuild.Hide()

            With Me.StationBuild

                .Hide()
                .Station = Me.StationTree.Station
                .ForNewOnly = Check_Building_ForNew.Checked
                .Station = Station
                RemoveHandler .WareSelected, AddressOf WareSelected
                AddHandler .WareSelected, AddressOf WareSelected
                .Show()

            End With

        End If

    End Sub

#End Region

#Region "Sequence"

    ''' <summary>
    ''' Same production-then-building pattern as Station_Set, applied to a sequence.
    ''' </summary>
    Private Sub Sequence_Set(ByVal Sequence As user_sequence)

        Sequence_Production(Sequence)
        Sequence_Building(Sequence)

    End Sub

    ''' <summary>
    ''' Products is called with the inverse of the "all fabrics" checkbox, so when the box is
    ''' unchecked it receives True. A Nothing result shows the label instead, with text chosen by
    ''' whether the sequence has a fabric.
    ''' </summary>
    Private Sub Sequence_Production(ByVal Sequence As user_sequence)

        StationProduction.Hide()
        ComponentProduction.Hide()

        If Not IsNothing(Sequence.Products(Not Check_AllFabrics_Station.Checked)) Then

            LabelNoProduction.Hide()

            With Me.LevelProduction

                .Hide()
                .Level = Sequence
                RemoveHandler .WareSelected, AddressOf WareSelected
                AddHandler .WareSelected, AddressOf WareSelected
                .Show()

            End With

        Else

            LevelProduction.Hide()

            With LabelNoProduction

                If Sequence.HasFabric Then

                    .Text = xr.Localize.Text("[1001,104]")

                Else

                    .Text = xr.Localize.Text("[1001,109]")

                End If

                .Show()

            End With

        End If

    End Sub

    ''' <summary>
    ''' Sets up the "for new" checkbox the same way as Station_Building, but for the sequence.
    ''' LevelBuild gets the tree's station as context and the sequence as Level.
    ''' </summary>
    Private Sub Sequence_Building(ByVal Sequence As user_sequence)

        CanChangeValue = False

        If Sequence.HasNewStages = True Then

            Check_Building_ForNew.Checked = user.Building_ForNew
            Check_Building_ForNew.Enabled = True

        Else

            Check_Building_ForNew.Checked = False
            Check_Building_ForNew.Enabled = False

        End If

        CanChangeValue = True

        StationBuild.Hide()

        With Me.LevelBuild

            .Hide()
            .Station = Me.StationTree.Station
            .ForNewOnly = Check_Building_ForNew.Checked
            .Level = Sequence
            RemoveHandler .WareSelected, AddressOf WareSelected
            AddHandler .WareSelected, AddressOf WareSelected
            .Show()

        End With

    End Sub

#End Region

#Region "Stage"

    Private Sub Stage_Set(ByVal Stage As user_stage)

        Stage_Production(Stage)
        Stage_Building(Stage)

    End Sub

    ''' <summary>
    ''' Picks between the level production view and an explanatory label for a single stage.
    ''' </summary>
    Private Sub Stage_Production(ByVal Stage As user_stage)

        StationProduction.Hide()
        ComponentProduction.Hide()

        ' And binds tighter than Or, so this reads as (used and has a fabric and none stopped) or
        ' the checkbox is checked. For example, an unused stage is still shown when the "all
        ' fabrics" box is ticked. And and Or do not short-circuit, so every property is read.
        If Stage.Used = True And Stage.HasFabric = True And Stage.HasStoppedFabrics = False Or Check_AllFabrics_Station.Checked = True Then

            LabelNoProduction.Hide()

            With Me.LevelProduction

                .Hide()
                .Level = Stage
                .Refresh()
                RemoveHandler .WareSelected, AddressOf WareSelected
                AddHandler .WareSelected, AddressOf WareSelected
                .Show()

            End With

        Else

            LevelProduction.Hide()

            With LabelNoProduction

                ' The message differs between a stage that has a fabric (unused or stopped) and
                ' one that has none.
                If Stage.HasFabric = True Then

                    .Text = xr.Localize.Text("[1001,105]")

                Else

                    .Text = xr.Localize.Text("[1001,106]")

                End If

                .Show()

            End With

        End If

    End Sub

    ''' <summary>
    ''' The "for new" option is forced off and disabled for a single stage, and ForNewOnly is always
    ''' False here.
    ''' </summary>
    Private Sub Stage_Building(ByVal Stage As user_stage)

        CanChangeValue = False
        Check_Building_ForNew.Checked = False
        Check_Building_ForNew.Enabled = False
        CanChangeValue = True

        StationBuild.Hide()

        With Me.LevelBuild

            .Hide()
            .Station = Me.StationTree.Station
            .ForNewOnly = False
            .Level = Stage
            .Refresh()
            RemoveHandler .WareSelected, AddressOf WareSelected
            AddHandler .WareSelected, AddressOf WareSelected
            .Show()

        End With

    End Sub

#End Region

#Region "Component"

    ''' <summary>
    ''' Shows the component's production, then its building view.
    ''' </summary>
    Private Sub Component_Set(ByVal Component As Object)

        Component_Production(Component)
        Сomponent_Building(Component)

    End Sub

    ''' <summary>
    ''' Component production takes SelectedStation (set from ComplexTree), not StationTree.Station.
    ''' The tree's selected product is assigned before the component itself.
    ''' </summary>
    Private Sub Component_Production(ByVal Component As Object)

        StationProduction.Hide()
        LevelProduction.Hide()
        LabelNoProduction.Hide()

        With Me.ComponentProduction

            .Hide()
            .Station = SelectedStation
            .SelectedProduct = Me.StationTree.SelectedProduct
            .Component = Component
            RemoveHandler .WareSelected, AddressOf WareSelected
            AddHandler .WareSelected, AddressOf WareSelected
            .Show()

        End With

    End Sub

    ''' <summary>
    ''' Same building setup as Stage_Building, but with the component passed as LevelBuild's Level.
    ''' </summary>
    Private Sub Сomponent_Building(ByVal Component As Object)

        CanChangeValue = False
        Check_Building_ForNew.Checked = False
        Check_Building_ForNew.Enabled = False
        CanChangeValue = True

        StationBuild.Hide()

        With Me.LevelBuild

            .Hide()
            .Station = Me.StationTree.Station
            .ForNewOnly = False
            .Level = Component
            .Refresh()
            RemoveHandler .WareSelected, AddressOf WareSelected
            AddHandler .WareSelected, AddressOf WareSelected
            .Show()

        End With

    End Sub

#End Region

#End Region

#Region "Declarations - Universe"

    ''' <summary>
    ''' Paints the galaxy view onto a buffered surface and updates the map's labels and buttons.
    ''' Coordinates are scaled so the galaxy fits the panel, minus a 20-pixel margin. The origin is
    ''' moved to the panel centre plus the drag offset, and the chosen vertical axis (Y or Z) is
    ''' projected. Jumpways are drawn first, then clusters with labels and markers. Map_Objects is
    ''' rebuilt with one entry per cluster.
    ''' </summary>
    Private Sub Universe_DrawGalaxy(ByVal e As BufferedGraphics)
        Dim g As Graphics = e.Graphics
        'Переменные только для галактики Кингдом энд
        Dim DrawJumpways As Boolean = False
        ' PointR is the cluster dot radius in pixels. It also sets the label offset and marker
        ' sizes.
        Dim PointR As Integer = 6
        Dim Galaxy As xr_universe_galaxy
        If SelectedUniverse Is Nothing Then
            Galaxy = xr.StandartGalaxy
            GroupSearchSpecialists.Enabled = False
        Else
            Galaxy = SelectedUniverse.Galaxy
            If SelectedUniverse.Galaxy.IsStandartGalaxy Then
                GroupSearchSpecialists.Enabled = False
            Else
                GroupSearchSpecialists.Enabled = True
                ' DrawJumpways only controls the specialist "s" markers further down. Jumpway
                ' lines are drawn whatever its value. It can be True only for a non-standard
                ' galaxy with the specialist search box ticked.
                DrawJumpways = Check_SearchSpecialist.Checked
            End If
        End If
        Dim Range As xr_universe_size = Galaxy.Size
        'Рассчитываем коэффициент уменьшения
        Dim MapRangeHeight As Double = 0
        Dim MapRangeLength As Double = Range.Width

        Dim MapControlHeight As Single = g.VisibleClipBounds.Height - 20
        Dim MapControlLength As Single = g.VisibleClipBounds.Width - 20
        g.Clear(Color.Black)
        Me.Label_Map.Text = Replace(xr.Localize.Text("[4,10]"), "%%1", xr.Get_Lang(Galaxy.Name))
        With Button_Map_Back
            .Text = xr.Localize.Text("[2,11]")
            .Enabled = False
        End With
        Me.Label_Map_Description.Text = Replace(xr.Localize.Text("[4,11]"), "%%1", CStr(Galaxy.EmptyBuildcons))
        Me.Label_Map_Resources.Text = ""
        ' Balance is disabled only when the galaxy has neither user stations nor NPC stations.
        If Galaxy.HasUserStations = False And Galaxy.NPCStationsCount = 0 Then
            Button_Balance.Enabled = False
        Else
            Button_Balance.Enabled = True
        End If
        ' The vertical extent is the larger of Length and Height, so one scale fits both the XY
        ' and XZ projections. Width is always the horizontal extent.
        If Range.Length >= Range.Height Then
            MapRangeHeight = Range.Length
        Else
            MapRangeHeight = Range.Height
        End If
        Dim RangeScale As Single = 0
        ' Units per pixel is the larger of the two ratios, so the whole range fits, multiplied by
        ' the user's zoom. Example: Width 200000, Length 100000, Height 50000 on a 520x420 panel
        ' gives 200000/500 = 400 and 100000/400 = 250, so 400 × Map_UserScale is used.
        Dim RangeScale_Height As Single = MapRangeHeight / MapControlHeight
        Dim RangeScale_Length As Single = MapRangeLength / MapControlLength
        If RangeScale_Length > RangeScale_Height Then
            RangeScale = RangeScale_Length * Map_UserScale
        Else
            RangeScale = RangeScale_Height * Map_UserScale
        End If
        Dim CenterX As Single
        Dim CenterY As Single
        Dim CenterZ As Single
        ' The centre of the range maps to the translated origin.
        CenterX = Range.X + Range.Width / 2
        CenterY = Range.Y + Range.Height / 2
        CenterZ = Range.Z + Range.Length / 2
        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' The origin becomes the visible centre shifted by the mouse-drag offset. All positions
        ' below are relative to it.
        g.TranslateTransform(g.VisibleClipBounds.Width / 2 + Map_MouseDx.DX, g.VisibleClipBounds.Height / 2 + Map_MouseDx.DY)
        Universe_Map_DrawAxes(g, MapControlLength, MapControlHeight, Map_VerticalAxis)
        'Рисуем джампвэи
        For Each JumpWay As xr_universe_jumpway In Galaxy.JumpWays
            ' points grows by one slot per destination through ReDim Preserve. No holds the last
            ' filled index and starts at -1.
            Dim points() As Point = Nothing
            Dim No As Integer = -1
            For Each dest As xr_universe_jumpway_destination In JumpWay.Destinations
                Dim destcluster As xr_universe_cluster = Galaxy.Clusters(dest.Cluster)
                ' Screen Y is negated because pixel Y grows downward. Single values are converted
                ' to Integer when the Point is built.
                Dim X1 As Single = (destcluster.Position.X - CenterX) / RangeScale
                Dim Y1 As Single = 0
                If Map_VerticalAxis = VerticalAxis.XZ Then
                    Y1 = -(destcluster.Position.Z - CenterZ) / RangeScale
                Else
                    Y1 = -(destcluster.Position.Y - CenterY) / RangeScale

                End If
                ReDim Preserve points(No + 1)
                points(No + 1) = New Point(X1, Y1)
                No += 1
            Next
            ' A thick dotted orange-red line is drawn under a thin orange line on the same points.
            Dim Pen1 As New Pen(Brushes.OrangeRed, 3)
            Dim Pen2 As New Pen(Brushes.Orange, 1)
            Pen1.DashStyle = Drawing2D.DashStyle.Dot
            g.DrawLines(Pen1, points)
            g.DrawLines(Pen2, points)
            Pen1.Dispose()
            Pen2.Dispose()
        Next
        'Рисуем кластеры
        Dim LabelFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
        Dim LabelFont As New Font(Me.Universe_Map_Panel.Font, FontStyle.Regular)

        ' Map_Objects is replaced on every paint, so it only holds the clusters of the latest
        ' drawing.
        Map_Objects = New Collection
        For Each Cluster As xr_universe_cluster In Galaxy.Clusters

            Dim X As Single = (Cluster.Position.X - CenterX) / RangeScale
            Dim Y As Single = 0
            If Map_VerticalAxis = VerticalAxis.XZ Then
                Y = -(Cluster.Position.Z - CenterZ) / RangeScale
            Else
                Y = -(Cluster.Position.Y - CenterY) / RangeScale

            End If
            Dim ClusterName As String = xr.Get_Lang(Cluster.Name)
            ' InStr returns a 1-based position, or 0 when there is no space. Only the first space
            ' is replaced with a line break, so "Alpha Beta Gamma" becomes "Alpha" over "Beta
            ' Gamma".
            If InStr(ClusterName, " ") Then
                Dim SpacePosition As Integer = InStr(ClusterName, " ")

                ClusterName = Microsoft.VisualBasic.Left(ClusterName, SpacePosition - 1) & vbNewLine & Mid(ClusterName, SpacePosition + 1, Len(ClusterName))

            End If

            ' A 12-by-12 box centred on the cluster point, because PointR is 6.
            Dim Square As New Rectangle
            Square.X = X - PointR
            Square.Y = Y - PointR
            Square.Width = PointR * 2
            Square.Height = PointR * 2
            Dim Brush As New SolidBrush(Color.Blue)
            Dim Pen1 As New Pen(Brushes.Blue, 3)
            Dim Pen2 As New Pen(Brushes.Cyan, 1)
            g.FillEllipse(Brush, Square)
            g.DrawEllipse(Pen1, Square)
            g.DrawEllipse(Pen2, Square)
            Brush.Dispose()
            Pen1.Dispose()
            Pen2.Dispose()
            'Написание имён кластеров
            Dim LabelSize As SizeF = g.MeasureString(ClusterName, LabelFont)
            Dim LabelX As Integer = Square.X + Square.Width / 2
            ' The label centre sits half the label's height plus PointR below the dot's centre, so
            ' multi-line names still clear the dot.
            Dim LabelY As Integer = Square.Y + Square.Height / 2 + LabelSize.Height / 2 + PointR
            Dim LabelBrush As Brush = Brushes.WhiteSmoke
            g.DrawString(ClusterName, LabelFont, LabelBrush, LabelX, LabelY, LabelFormat)
            'Если есть в кластере пользовательские, или НПС станции- они тоже отображаются
            'Пользовательские станции
            If Cluster.HasUserStations = True Then

                ' User stations get a yellow inner dot of radius 3 inside the cluster dot.
                Dim PointR2 As Integer = PointR - 3
                Dim Square2 As New Rectangle
                Square2.X = X - PointR2
                Square2.Y = Y - PointR2
                Square2.Width = PointR2 * 2
                Square2.Height = PointR2 * 2
                Dim Brush2 As New SolidBrush(Color.Yellow)
                g.FillEllipse(Brush2, Square2)
                Brush2.Dispose()
            End If
            'Если нужно - отображаем сферы поиска специалистов
            If DrawJumpways = True AndAlso Cluster.HasSpecialist(Combo_Specialists.SelectedItem.Id) Then
                Dim SpecialistFont As New Font(Me.Universe_Map_Panel.Font, FontStyle.Bold)
                Dim StrSize As SizeF = g.MeasureString("s", SpecialistFont)
                Dim StrFormat As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                ' A black box cut out at the dot's top-left corner holds a bold cyan "s".
                g.FillRectangle(Brushes.Black, Square.Left - StrSize.Width, Square.Top - StrSize.Height, StrSize.Width, StrSize.Height)
                g.DrawString("s", SpecialistFont, Brushes.Cyan, Square.Left - StrSize.Width / 2, Square.Top - StrSize.Height / 2, StrFormat)
                SpecialistFont.Dispose()
                StrFormat.Dispose()
            End If

            'Проверяем, есть ли в секторах кластера отмеченные станции, тоже их отображаем
            If Not IsNothing(Cluster.Sectors) Then
                For Each Sector As xr_universe_sector In Cluster.Sectors

                    If Not IsNothing(Sector.Zones) Then

                        For Each Zone As xr_universe_zone In Sector.Zones
                            If Not IsNothing(Zone.NPC_Stations) Then

                                For Each NPC_Station As xr_universe_npc_station In Zone.NPC_Stations

                                    ' InStr returns positions, and Or combines them bitwise. The
                                    ' result is nonzero, and so True, when either substring occurs
                                    ' in the Id.
                                    If InStr(NPC_Station.Id, "shipyard") Or InStr(NPC_Station.Id, "_ships_") Then

                                        ' Each matching NPC station draws the same triangle at the
                                        ' same spot to the upper right of the dot, so several
                                        ' shipyards in one cluster overlap.
                                        Dim cX As Single = X + PointR + 4
                                        Dim cY As Single = Y - PointR - 4

                                        Dim Triangle_T As New Point(cX, cY - PointR + 3)
                                        Dim Triangle_L As New Point(cX - PointR + 3, cY + PointR - 3)
                                        Dim Triangle_R As New Point(cX + PointR - 3, cY + PointR - 3)

                                        Dim Coordinates_Ship() As Point = {Triangle_T, Triangle_L, Triangle_R}
                                        Dim Pen As New Pen(Brushes.Black, 4)
                                        g.DrawPolygon(Pen, Coordinates_Ship)
                                        g.FillPolygon(Brushes.White, Coordinates_Ship)
                                        Pen.Dispose()

                                    End If

                                Next

                            End If

                        Next

                    End If

                Next

            End If


            ' Adding half the visible size undoes the centring part of the transform. The stored
            ' rectangle does not include the drag offset.
            Square.X = Square.X + g.VisibleClipBounds.Width / 2
            Square.Y = Square.Y + g.VisibleClipBounds.Height / 2
            Dim MapObject As New map_object With {.CursorRect = Square, .Tag = Cluster}
            Map_Objects.Add(MapObject)

        Next
        ' The transform is reset so later drawing on this Graphics is not shifted. The shared font
        ' and format are disposed after the loop.
        g.ResetTransform()
        LabelFormat.Dispose()
        LabelFont.Dispose()
    End Sub

#End Region

End Class
