' Handlers on the main form that switch fabrics to producing for the current tree selection, set
' fabric and reputation filters on the balance and production views, walk the universe map, open
' the reputation dialog and release resources on dispose. The fabric button reads
' ComplexTree.SelectedItem to choose its scope: one station, every station of SelectedComplex, or
' the stations lying in a selected galaxy, cluster, sector or zone. Each path marks only the
' stations it touched and refreshes only the balance view that matches the scope. The checkbox
' handlers push the checked state into the views before any refresh or status update.
Partial Public Class Form_Main
    Inherits System.Windows.Forms.Form

    Private Sub Button_OnFabrics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OnFabrics.Click
        ' Every branch depends on SelectedComplex, so nothing happens without one, even when a
        ' station is selected in the tree.
        If SelectedComplex Is Nothing Then Return
        If TypeOf ComplexTree.SelectedItem Is user_station Then
            Dim _station = CType(ComplexTree.SelectedItem, user_station)
            If _station.HasFabrics Then
                ' _hasChanged stays False when no fabric is switched, so the station is not marked
                ' and StationBalance is not redrawn.
                Dim _hasChanged As Boolean = False
                For Each _sequence As user_sequence In _station.Sequences
                    For Each _stage As user_stage In _sequence.Stages
                        ' Or evaluates both sides, so HasFabric() is called even for unused
                        ' stages; a stage that is unused or has no fabric is skipped.
                        If Not _stage.Used Or Not _stage.HasFabric() Then Continue For
                        For Each _fabric As user_fabric In _stage.Fabrics
                            ' Fabrics in state None are left alone, and any other state, even one
                            ' already Producing, is set to Producing and counts as a change. A
                            ' stage with one fabric in None and one in another state therefore
                            ' yields one change.
                            If _fabric.State = user_fabric.ProductionState.None Then Continue For
                            _fabric.State = user_fabric.ProductionState.Producing
                            _hasChanged = True
                        Next
                    Next
                Next
                If _hasChanged Then
                    _station.HasChanged = True
                    StationBalance.Refresh()
                End If
            End If
        ElseIf TypeOf ComplexTree.SelectedItem Is user_complex Then
            If SelectedComplex.Stations Is Nothing Then Return
            Dim _hasChanged As Boolean = False
            For Each _station As user_station In SelectedComplex.Stations
                If Not _station.HasFabrics Then Continue For
                ' The per-station flag marks only stations that had a fabric switched, while
                ' _hasChanged decides the single ComplexBalance refresh after the loop.
                Dim _hasStationChanged As Boolean = False
                For Each _sequence As user_sequence In _station.Sequences
                    For Each _stage As user_stage In _sequence.Stages
                        If Not _stage.Used Or Not _stage.HasFabric() Then Continue For
                        For Each _fabric As user_fabric In _stage.Fabrics
                            If _fabric.State = user_fabric.ProductionState.None Then Continue For
                            _fabric.State = user_fabric.ProductionState.Producing
                            _hasStationChanged = True : _hasChanged = True
                        Next
                    Next
                Next
                If _hasStationChanged Then
                    _station.HasChanged = True
                End If
            Next
            If _hasChanged Then ComplexBalance.Refresh()
        Else
            If SelectedComplex.Stations Is Nothing Then Return
            Dim _hasChanged As Boolean = False
            For Each _station As user_station In SelectedComplex.Stations
                Dim _isSelected As Boolean = False
                ' A galaxy selects every station, while cluster, sector and zone compare the
                ' station's zone chain by Id with the item's id, which is read late-bound. Any
                ' other item type leaves _isSelected False, so no station changes and
                ' SystemBalance is not refreshed.
                If TypeOf ComplexTree.SelectedItem Is xr_universe_galaxy Then
                    _isSelected = True
                ElseIf TypeOf ComplexTree.SelectedItem Is xr_universe_cluster Then
                    If _station.Zone.Sector.Cluster.Id = ComplexTree.SelectedItem.id Then _isSelected = True
                ElseIf TypeOf ComplexTree.SelectedItem Is xr_universe_sector Then
                    If _station.Zone.Sector.Id = ComplexTree.SelectedItem.id Then _isSelected = True
                ElseIf TypeOf ComplexTree.SelectedItem Is xr_universe_zone Then
                    If _station.Zone.Id = ComplexTree.SelectedItem.id Then _isSelected = True
                End If
                If _isSelected And _station.HasFabrics Then
                    Dim _hasStationChanged As Boolean = False
                    For Each _sequence As user_sequence In _station.Sequences
                        For Each _stage As user_stage In _sequence.Stages
                            If Not _stage.Used Or Not _stage.HasFabric() Then Continue For
                            For Each _fabric As user_fabric In _stage.Fabrics
                                If _fabric.State = user_fabric.ProductionState.None Then Continue For
                                _fabric.State = user_fabric.ProductionState.Producing
                                _hasStationChanged = True : _hasChanged = True
                            Next
                        Next
                    Next
                    If _hasStationChanged Then
                        _station.HasChanged = True
                    End If
                End If
            Next
            If _hasChanged Then SystemBalance.Refresh()
        End If
    End Sub

    Sub Check_AllFabrics_Complex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_AllFabrics_Complex.CheckedChanged
        ' Checked means show all fabrics, so each of the three balance views gets the inverse, and
        ' all three receive the same value.
        StationBalance.OnlyProducingFabrics = Not Check_AllFabrics_Complex.Checked
        ComplexBalance.OnlyProducingFabrics = Not Check_AllFabrics_Complex.Checked
        SystemBalance.OnlyProducingFabrics = Not Check_AllFabrics_Complex.Checked
    End Sub

    Sub Check_Reputation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_Reputation.CheckedChanged
        ' SystemBalance.CheckReputation is set before Refresh so that the redraw uses the new
        ' checkbox state.
        ComplexTree.UpdateStationsStatus()
        SystemBalance.CheckReputation = Check_Reputation.Checked
        SystemBalance.Refresh()
    End Sub
    Sub Check_AllFabrics_Station_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_AllFabrics_Station.CheckedChanged
        ' The station-level views get the inverted checked value first, and then StationTree
        ' recomputes its status with it.
        StationProduction.OnlyProducingFabrics = Not Check_AllFabrics_Station.Checked
        LevelProduction.OnlyProducingFabrics = Not Check_AllFabrics_Station.Checked
        StationTree.UpdateStatus()
    End Sub

    Sub Label_Map_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_Map.Click
        ' A missing galaxy or cluster list ends the walk, and the lower levels are checked for
        ' Nothing again for each item.
        If SelectedUniverse Is Nothing OrElse SelectedUniverse.Galaxy Is Nothing _
            OrElse SelectedUniverse.Galaxy.Clusters Is Nothing Then Return

        For Each _cluster As xr_universe_cluster In SelectedUniverse.Galaxy.Clusters
            ' Get_Lang is called on each cluster, sector and zone name, and its result is not kept
            ' here.
            xr.Get_Lang(_cluster.ShortName)
            If _cluster.Sectors Is Nothing Then Continue For
            For Each _sector As xr_universe_sector In _cluster.Sectors
                xr.Get_Lang(_sector.ShortName)
                If _sector.Zones Is Nothing Then Continue For
                For Each _zone As xr_universe_zone In _sector.Zones
                    xr.Get_Lang(_zone.Name)
                    If _zone.NPC_Stations Is Nothing Then Continue For
                    For Each _station As xr_universe_npc_station In _zone.NPC_Stations
                        ' InStr returns the position of the text, or 0 when it is absent, so any
                        ' nonzero position counts as True and skips the station.
                        If InStr(_station.Name, "Бизнес-центр") Then Continue For
                        If Not _station.Owner Is Nothing Then
                            ' Stations owned by "xenon" are skipped before the faction lookup,
                            ' while a station with no owner skips only the lookup.
                            If _station.Owner = "xenon" Then Continue For
                            xr.Get_Lang(SelectedUniverse.Galaxy.Factions.Item(_station.Owner).ShortName)
                        End If
                        ' Or evaluates all three HasSpecialist calls, and the block runs when any
                        ' one of manager, engineer or defencecontrol is absent.
                        If Not _station.HasSpecialist("manager") Or _
                            Not _station.HasSpecialist("engineer") Or _
                            Not _station.HasSpecialist("defencecontrol") Then
                            If _station.Owner = "ownerless" Then Continue For
                            Dim _hasSpecialist1 As Boolean = _station.HasSpecialist("manager")
                            Dim _hasSpecialist2 As Boolean = _station.HasSpecialist("manager")
                            Dim _hasSpecialist3 As Boolean = _station.HasSpecialist("manager")
                        End If
                    Next
                Next
            Next
        Next
    End Sub

    Private Sub Button_Reputation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Reputation.Click
        ' RelationFactionId is set before ShowDialog so the modal dialog opens relative to
        ' "player", and the call blocks until the dialog closes.
        Form_Reputation.RelationFactionId = "player"
        Form_Reputation.ShowDialog()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Members are released only when disposing is True, and because memoryImage sits
            ' inside the components check, it is disposed only when components exists.
            If disposing AndAlso Not components Is Nothing Then
                components.Dispose()
                If Not memoryImage Is Nothing Then
                    memoryImage.Dispose()
                End If
            End If
        Finally
            ' Finally makes the base form dispose itself even if a member's Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
