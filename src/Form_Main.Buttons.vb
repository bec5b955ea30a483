' Handles the main form's button clicks and universe-combo events, plus the trader summary text,
' all working on the form's shared selection state: SelectedComplex, SelectedStation,
' SelectedUniverse and StationClipboard. Complexes and universes are added to, replaced in or
' removed from Combo_Complex and Combo_Universe. Selecting an item in a combo drives the rest of
' the form through its SelectedIndexChanged handling. CanChangeValue is set False around combo
' removals and reinsertions and restored right after, so Combo_Universe_SelectedIndexChanged
' returns at once for those changes. Station copy, cut and paste go through clones, and modal
' dialogs receive their input through fields set before ShowDialog.
Imports XRB.xr

Partial Public Class Form_Main
    Inherits System.Windows.Forms.Form

#Region "Header"

    ''' <summary>
    ''' Builds one sentence about the traders of Place for SelectedWare. Place is Object, so every
    ''' property is late-bound and must exist on whatever is passed. For example, with TradersNPC 5,
    ''' TradersNPC(id) 2, TradersNPC_Ware(id) 3 and no user ware traders, the result is the
    ''' localized [7,82] text followed by " (2/5): 3.".
    ''' </summary>
    Public Function GetTradersText(ByVal Place As Object) As String
        Dim Max_Traders_Station As Long = Place.TradersNPC
        Dim Cur_Traders_Station As Long = Place.TradersNPC(SelectedWare.ID)
        Dim Max_Traders_NPC As Long = Place.TradersNPC_Ware(SelectedWare.ID)
        Dim All_Traders_User As Long = Place.TradersUser
        Dim Cur_Traders_NPC As Long = Place.TradersUser(SelectedWare.ID)
        Dim Max_Traders_User As Long = Place.TradersUser_Ware(SelectedWare.ID)
        Dim Cur_Traders As String = ""

        ' Each part is added only when its per-ware maximum is above zero, so a ware with no
        ' traders of either kind gets the fixed [7,84] text instead.
        If Max_Traders_NPC > 0 Then
            Cur_Traders &= xr.Localize.Text("[7,82]") & " (" & Cur_Traders_Station & "/" & Max_Traders_Station & "): " & Max_Traders_NPC
        End If

        If Max_Traders_User > 0 Then
            ' The comma is added only when the NPC part came first, so a user-only result has no
            ' leading separator.
            If Len(Cur_Traders) <> 0 Then Cur_Traders &= ", "
            Cur_Traders &= xr.Localize.Text("[7,83]") & " (" & Cur_Traders_NPC & "/" & All_Traders_User & "): " & Max_Traders_User
        End If

        If Len(Cur_Traders) <> 0 Then
            Cur_Traders &= "."
        Else
            Cur_Traders = xr.Localize.Text("[7,84].")
        End If

        Return Cur_Traders
    End Function

#End Region

#Region "RBOC"
    Private Sub Button_NewComplex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_NewComplex.Click
        Complex_New()
    End Sub
    ''' <summary>
    ''' Nothing changes unless the dialog returns OK and hands back a complex.
    ''' </summary>
    Private Sub Button_LoadComplex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LoadComplex.Click
        If Form_LoadingComplex.ShowDialog() = DialogResult.OK Then
            Dim this_complex As user_complex = Form_LoadingComplex.complex
            If this_complex Is Nothing Then Exit Sub
            If this_complex.ImportSettings.UpdatingUniverse Then
                ' Uses the complex's own galaxy when it has one and StandartGalaxy otherwise.
                ' Adding and selecting the new universe runs Combo_Universe_SelectedIndexChanged,
                ' so the form switches to it before the complex is shown.
                Dim this_universe As New user_universe(If(this_complex.Galaxy, StandartGalaxy))
                this_universe.HasChanged = False
                this_universe.Name = xr.Localize.Text("[4,27]")
                this_universe.Galaxy.IsStandartGalaxy = False
                With Combo_Universe
                    .Items.Add(this_universe)
                    .SelectedIndex = .Items.IndexOf(this_universe)
                End With
            End If
            Add_Complex(this_complex)
            Complex_Set(this_complex)
            Complex_SetButtons()
            ' The galaxy reference on the complex is cleared only after the universe above has
            ' been built from it.
            this_complex.Galaxy = Nothing
        End If
    End Sub
    Private Sub Button_CloseComplex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_CloseComplex.Click
        If IsNothing(SelectedComplex) Then Exit Sub
        If SelectedComplex.IsChanged Then

            ' Yes saves before closing, Cancel leaves the complex open, and any other result
            ' closes it without saving.
            Select Case MsgBox( _
             Replace(xr.Localize.Text("[1001,100]") & vbNewLine & _
             xr.Localize.Text("[1001,200]"), "%%1", SelectedComplex.Name), _
             MsgBoxStyle.Exclamation + MsgBoxStyle.AbortRetryIgnore + _
             MsgBoxStyle.OkCancel)
                Case MsgBoxResult.Yes
                    Complex_Save(SelectedComplex)
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        With Combo_Complex
            Dim this_index As Integer = .Items.IndexOf(SelectedComplex)
            ' CanChangeValue is False only around the removal. The later SelectedIndex change runs
            ' with it True, so the new selection is fully applied.
            CanChangeValue = False
            .Items.RemoveAt(this_index)
            CanChangeValue = True
            ' Both references are cleared before another item is selected, so nothing still points
            ' at the closed complex.
            SelectedComplex = Nothing
            ComplexTree.Complex = Nothing
            ' The last remaining complex becomes selected. With none left, the tree handler is
            ' called with Nothing to bring the form into its no-selection state.
            If .Items.Count > 0 Then
                .SelectedIndex = .Items.Count - 1
            Else
                ComplexTree_SelectedChanged(Nothing)
            End If
        End With
    End Sub
    Private Sub Button_SaveComplex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_SaveComplex.Click
        Complex_Save(SelectedComplex)
        Complex_SetButtons()
    End Sub
    Private Sub Button_SaveAsComplex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_SaveAsComplex.Click
        Complex_SaveAs(SelectedComplex)
    End Sub
    Private Sub Button_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Import.Click
        ' The position is read before the dialog, because the imported complex may be a different
        ' object and must take the old one's place in the list.
        Dim this_index As Integer = Combo_Complex.Items.IndexOf(SelectedComplex)
        Form_Import.complex = Me.SelectedComplex
        If Form_Import.ShowDialog() = DialogResult.OK Then
            CanChangeValue = False
            ' The item is swapped while CanChangeValue is False, and selection only follows the
            ' explicit SelectedIndex at the end.
            Combo_Complex.Items.RemoveAt(this_index)
            Combo_Complex.Items.Insert(this_index, Form_Import.complex)
            CanChangeValue = True

            If Form_Import.complex.ImportSettings.UpdatingUniverse Then
                ' Unlike loading, the imported complex's Galaxy is used directly, with no
                ' StandartGalaxy fallback.
                Dim this_universe As New user_universe(Form_Import.complex.Galaxy)
                this_universe.HasChanged = False
                this_universe.Name = xr.Localize.Text("[4,27]")
                this_universe.Galaxy.IsStandartGalaxy = False
                With Combo_Universe
                    .Items.Add(this_universe)
                    .SelectedIndex = .Items.IndexOf(this_universe)
                End With
            End If

            ' The complex is reselected at its old position after any new universe has been
            ' selected, so it is shown against that universe.
            Combo_Complex.SelectedIndex = this_index
        End If
    End Sub
#End Region

#Region "Stations"
    Private Sub Button_Station_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Station_New.Click
        ' Clearing the selection and the tree before switching to the second tab opens the station
        ' page on a new station.
        Me.SelectedStation = Nothing
        StationTree.Station = Nothing
        TabMain.SelectedIndex = 1
    End Sub
    Private Sub Button_Station_Property_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Station_Property.Click
        ' Only a station picked in ComplexTree replaces the current selection. Anything else keeps
        ' the existing SelectedStation.
        Dim SelectedItem As Object = ComplexTree.SelectedItem
        If Not IsNothing(SelectedItem) Then
            If TypeOf SelectedItem Is user_station Then
                Complex_SetSelectedStation(SelectedItem)
            End If
        End If
        TabMain.SelectedIndex = 1
        ' Called explicitly so the station page refreshes even when the selection did not change.
        SelectedStation_Changed(SelectedStation)
    End Sub
    Private Sub Button_Station_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Station_Delete.Click
        Complex_RemoveStation(Me.SelectedComplex, Me.SelectedStation)
    End Sub
    Private Sub Button_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Copy.Click
        StationClipboard = Nothing
        ' The clipboard holds a clone, so later edits to the source station do not alter what gets
        ' pasted.
        StationClipboard = SelectedStation.Clone
        Complex_SetButtons()
    End Sub
    Private Sub Button_Cut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cut.Click
        StationClipboard = Nothing
        ' The clone is taken before removal, because the station is gone from the complex
        ' afterwards.
        StationClipboard = SelectedStation.Clone
        Complex_RemoveStation(Me.SelectedComplex, Me.SelectedStation)
        Complex_SetButtons()
    End Sub
    Private Sub Button_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Paste.Click

        ' Cloning again on each paste keeps the clipboard reusable for repeated pastes.
        Dim this As user_station = StationClipboard.Clone
        ' The key is rebuilt from the current date and time plus the millisecond, so each pasted
        ' copy gets its own key instead of the copied station's.
        this.Key = Date.Now & "." & Date.Now.Millisecond

        If Not IsNothing(this.Buildcon) Then
            ' If another station in the same zone already uses the same buildcon key, the copy is
            ' pasted without a build spot, so one spot is not claimed twice.
            For Each station As user_station In SelectedComplex.Stations
                If (Not IsNothing(station.Buildcon)) _
                AndAlso station.Zone.Id = this.Zone.Id AndAlso _
                station.Buildcon.Key = this.Buildcon.Key Then
                    this.Buildcon = Nothing
                    Exit For
                End If
            Next
            If Not IsNothing(this.Buildcon) Then
                ' Otherwise the buildcon is looked up again by cluster, sector, zone and buildcon
                ' key in StandartGalaxy. The pasted station then points to that instance rather
                ' than to the one carried by the clone, or to none when the spot is gone (a cut
                ' station's user build spot).
                Dim this_buildcon As xr_universe_buildcon = StandartGalaxy.Clusters(this.Buildcon.Zone.Sector.Cluster.Key) _
                    .Sectors(this.Buildcon.Zone.Sector.Key) _
                    .Zones(this.Buildcon.Zone.Key) _
                    .Buildcon(this.Buildcon.Key)
                this.Buildcon = this_buildcon
            End If
        End If

        ' The station is added first, and only then selected in the tree.
        Complex_AddStation(this)
        ComplexTree.SelectedItem = this
    End Sub
    Private Sub Button_StagesAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_StagesAll.Click
        Dim this_sequence As user_sequence
        ' For each sequence, the station link is cleared, and each stage's Sequence link is
        ' cleared while its Used flag is set, then restored. Initialize(True) then runs on the
        ' sequence before it is reattached to the station.
        For Each this_sequence In SelectedStation.Sequences
            this_sequence.Station = Nothing
            For Each this_stage As user_stage In this_sequence.Stages
                this_stage.Sequence = Nothing
                If Not this_stage.Used Then this_stage.Used = True
                this_stage.Sequence = this_sequence
            Next
            this_sequence.Initialize(True)
            this_sequence.Station = SelectedStation
        Next
        ' ForceInits runs here, while the A1 button ends with Initialize instead.
        SelectedStation.ForceInits()
        SelectedStation.HasChanged = True
    End Sub
    Private Sub Button_StageA1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_StageA1.Click
        Dim this_sequence As user_sequence
        For Each this_sequence In SelectedStation.Sequences
            this_sequence.Station = Nothing
            For Each this_stage As user_stage In this_sequence.Stages
                this_stage.Sequence = Nothing
                ' Only stage 1 of sequence "A" stays used. For example, B stage 1 and A stage 2
                ' both become unused.
                If this_sequence.ID = "A" And this_stage.Index = 1 Then
                    If Not this_stage.Used Then this_stage.Used = True
                Else
                    If this_stage.Used Then this_stage.Used = False
                End If
                this_stage.Sequence = this_sequence
            Next
            this_sequence.Initialize(True)
            this_sequence.Station = SelectedStation
        Next
        SelectedStation.Initialize()
        SelectedStation.HasChanged = True
    End Sub
    Private Sub Button_PrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_PrintPreview.Click
        Form_Print.ShowDialog()
    End Sub
    ''' <summary>
    ''' The balance is taken from SelectedUniverse's galaxy, or from StandartGalaxy when no universe
    ''' is selected.
    ''' </summary>
    Private Sub Button_Balance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Balance.Click
        Dim Galaxy As xr_universe_galaxy
        If SelectedUniverse Is Nothing Then
            Galaxy = StandartGalaxy
        Else
            Galaxy = SelectedUniverse.Galaxy
        End If

        Dim this_cluster As xr_universe_cluster = Nothing
        Dim this_sector As xr_universe_sector = Nothing
        Dim this_zone As xr_universe_zone = Nothing
        Dim Found As Boolean = False

        ' Map_View picks the level, and the matching Map_Currents key locates the item. The For
        ' Each variable keeps the matched element after Exit For, and the dialog opens only when
        ' Found is set, so an unmatched key shows nothing.
        Select Case Map_View
            Case Map_Views.Galaxy
                Form_Balance.UniverseItem = Galaxy
                Form_Balance.ShowDialog()
            Case Map_Views.Cluster
                For Each this_cluster In Galaxy.Clusters
                    If this_cluster.Key = Map_Currents.ClusterKey Then
                        Found = True
                        Exit For
                    ElseIf Found Then
                        Exit For
                    End If
                Next
                If Found Then
                    Form_Balance.UniverseItem = this_cluster
                    Form_Balance.ShowDialog()
                End If
            Case Map_Views.Sector
                ' Sectors are matched by SectorKey alone across all clusters, so the first sector
                ' with that key wins.
                For Each this_cluster In Galaxy.Clusters
                    For Each this_sector In this_cluster.Sectors
                        If this_sector.Key = Map_Currents.SectorKey Then
                            Found = True
                            Exit For
                        ElseIf Found Then
                            Exit For
                        End If
                    Next
                    If Found Then Exit For
                Next
                If Found Then
                    Form_Balance.UniverseItem = this_sector
                    Form_Balance.ShowDialog()
                End If
            Case Map_Views.Zone
                ' Each nested loop exits as soon as Found is set, so this_zone still holds the
                ' matching zone afterwards.
                For Each this_cluster In Galaxy.Clusters
                    For Each this_sector In this_cluster.Sectors
                        For Each this_zone In this_sector.Zones
                            If this_zone.Key = Map_Currents.ZoneKey Then
                                Found = True
                                Exit For
                            End If
                        Next
                        If Found Then Exit For
                    Next
                    If Found Then Exit For
                Next
                If Found Then
                    Form_Balance.UniverseItem = this_zone
                    Form_Balance.ShowDialog()
                End If
        End Select
    End Sub
#End Region

#Region "Universe"
    ''' <summary>
    ''' Gives the panel focus on hover, so input that goes to the focused control, such as the mouse
    ''' wheel, reaches the panel.
    ''' </summary>
    Private Sub Universe_Map_Panel_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Universe_Map_Panel.MouseEnter
        If Universe_Map_Panel.ContainsFocus Then Exit Sub
        Universe_Map_Panel.Focus()
    End Sub
    Private Sub Panel_UniverseWare_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel_UniverseWare.MouseEnter
        If Panel_UniverseWare.ContainsFocus Then Exit Sub
        Panel_UniverseWare.Focus()
    End Sub

    Private Sub Combo_Universe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_Universe.SelectedIndexChanged
        ' Returns at once while CanChangeValue is False, so programmatic removals and reinsertions
        ' do not run the full refresh.
        If Not CanChangeValue Then Return

        Dim this_universe As user_universe = Combo_Universe.SelectedItem
        Dim Galaxy As xr_universe_galaxy = Nothing

        SelectedUniverse = this_universe

        If SelectedUniverse Is Nothing Then
            Galaxy = StandartGalaxy
        Else
            Galaxy = SelectedUniverse.Galaxy
        End If

        ' Ware offers are available only for a non-standard galaxy, and the box is unchecked
        ' whenever the standard galaxy is shown.
        If Galaxy.IsStandartGalaxy Then
            Check_WareOffers.Enabled = False
            Check_WareOffers.Checked = False
        Else
            Check_WareOffers.Enabled = True
        End If
        ' Called directly because setting Checked to a value it already has raises no
        ' CheckedChanged event.
        Check_WareOffers_CheckedChanged(Nothing, Nothing)

        Universe_SetButtons()
        ' The paint handlers are called with Nothing arguments to redraw both panels for the new
        ' galaxy.
        Universe_Map_Panel_Paint(Nothing, Nothing)
        Panel_UniverseWare_Paint(Nothing, Nothing)

        If SystemBalance.Visible Then
            If Not SystemBalance.UniverseItem Is Nothing Then
                If TypeOf SystemBalance.UniverseItem Is xr_universe_galaxy Then
                    System_Balance(SelectedComplex, Galaxy)
                ElseIf TypeOf SystemBalance.UniverseItem Is xr_universe_cluster Then
                    ' The balance item belongs to the old galaxy, so its key is looked up again in
                    ' the new galaxy. The balance then refers to that galaxy's cluster, sector or
                    ' zone object.
                    Dim this_key As String = SystemBalance.UniverseItem.Key
                    Dim this_cluster As xr_universe_cluster = Galaxy.GetClusterByConnection(this_key)
                    System_Balance(SelectedComplex, this_cluster)
                ElseIf TypeOf SystemBalance.UniverseItem Is xr_universe_sector Then
                    Dim this_key As String = SystemBalance.UniverseItem.Key
                    Dim this_sector As xr_universe_sector = Galaxy.GetSectorByConnection(this_key)
                    System_Balance(SelectedComplex, this_sector)
                ElseIf TypeOf SystemBalance.UniverseItem Is xr_universe_zone Then
                    Dim this_key As String = SystemBalance.UniverseItem.Key
                    Dim this_zone As xr_universe_zone = Galaxy.GetZoneByConnection(this_key)
                    System_Balance(SelectedComplex, this_zone)
                End If
            Else
                System_Balance(SelectedComplex, Galaxy)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads SelectedUniverse.Galaxy, so SelectedUniverse must be set. Close, properties and save
    ''' are enabled only for a non-standard galaxy.
    ''' </summary>
    Private Sub Universe_SetButtons()
        Button_UniverseClose.Enabled = Not SelectedUniverse.Galaxy.IsStandartGalaxy
        Button_UniverseProperty.Enabled = Not SelectedUniverse.Galaxy.IsStandartGalaxy
        Button_UniverseSave.Enabled = Not SelectedUniverse.Galaxy.IsStandartGalaxy
    End Sub
    Private Sub Button_UniverseNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_UniverseNew.Click
        ' Starts from the currently selected universe's galaxy and names the new one after it,
        ' with a localized suffix.
        Dim this_universe As New user_universe(SelectedUniverse.Galaxy)
        this_universe.HasChanged = False
        this_universe.Name = SelectedUniverse.ClearName & " " & xr.Localize.Text("[4,29]")
        ' Marking the galaxy as non-standard is what enables the close, properties and save
        ' buttons once it becomes selected.
        this_universe.Galaxy.IsStandartGalaxy = False
        With Combo_Universe
            .Items.Add(this_universe)
            .SelectedIndex = .Items.IndexOf(this_universe)
        End With
    End Sub
    Private Sub Button_UniverseLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_UniverseLoad.Click
        ' And evaluates both sides, and the universe is added only when the dialog returns OK and
        ' also supplies one.
        If Form_LoadingUniverse.ShowDialog() = DialogResult.OK And _
        Not Form_LoadingUniverse.universe Is Nothing Then
            Dim this_universe As user_universe = Form_LoadingUniverse.universe
            With Combo_Universe
                .Items.Add(this_universe)
                .SelectedIndex = .Items.IndexOf(this_universe)
            End With
        End If
    End Sub
    Private Sub Button_UniverseClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_UniverseClose.Click
        With Combo_Universe
            Dim Selected As user_universe = .SelectedItem
            Dim Index As Integer = .SelectedIndex
            If Selected.HasChanged Then
                ' As with complexes, Yes saves first, Cancel keeps the universe open, and other
                ' results close it unsaved.
                Select Case MsgBox( _
                 Replace(xr.Localize.Text("[1001,107]") & vbNewLine & _
                 xr.Localize.Text("[1001,200]"), "%%1", Selected.ClearName), _
                 MsgBoxStyle.Exclamation + MsgBoxStyle.AbortRetryIgnore + _
                 MsgBoxStyle.OkCancel)
                    Case MsgBoxResult.Yes
                        Universe_Save(Selected)
                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select
            End If
            CanChangeValue = False
            .Items.RemoveAt(Index)
            CanChangeValue = True
            ' The neighbor before the removed item becomes selected, for example index 2 after
            ' closing index 3. This runs with CanChangeValue True, so the full refresh happens.
            .SelectedIndex = Index - 1
        End With
    End Sub
    Private Sub Button_UniverseSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_UniverseSave.Click
        Universe_Save(Combo_Universe.SelectedItem)
    End Sub
    Private Sub SelectedUniverse_Changed(ByVal universe As user_universe) Handles SelectedUniverse.Changed
        With Combo_Universe
            ' Acts only when the universe is in the combo. An index of -1 leaves the combo
            ' unchanged.
            Dim i As Integer = .Items.IndexOf(universe)
            If i > -1 Then
                ' Removing and reinserting the same item makes the combo redraw its text, for
                ' example after a rename. The item is then reselected with CanChangeValue False,
                ' so the full refresh does not run (Mono raises it on the removal too).
                CanChangeValue = False
                .Items.RemoveAt(i)
                .Items.Insert(i, universe)
                .SelectedIndex = .Items.IndexOf(universe)
                CanChangeValue = True
                ' Called directly because the selection handler was suppressed, so the buttons
                ' still match the galaxy.
                Universe_SetButtons()
            End If
        End With
    End Sub
    Private Sub Button_UniverseProperty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_UniverseProperty.Click
        Form_Universe.Universe = SelectedUniverse
        Form_Universe.ShowDialog()
    End Sub
#End Region

#Region "Tools"

    Private Sub ButtonBuildTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBuildTable.Click
        ' Both tool dialogs need a selected station and do nothing without one. The ship-loading
        ' dialog also receives the station before it opens.
        If SelectedStation Is Nothing Then Exit Sub
        Form_BuildTable.ShowDialog()
    End Sub
    Private Sub ButtonShipLoading_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShipLoading.Click
        If SelectedStation Is Nothing Then Exit Sub
        Form_Building.station = SelectedStation
        Form_Building.ShowDialog()
    End Sub
    Private Sub Button_Specialists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Specialists.Click
        Form_Specialists.ShowDialog()
    End Sub
    Private Sub Button_Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Settings.Click
        Form_Settings.ShowDialog()
    End Sub

#End Region

End Class
