' Sums per-ware debit and credit figures from stations into running totals for a zone and for a
' whole sector. The zone-level routine gathers each station's four ware groups (economy, weapon,
' drone, ship) from NPC stations, from NPC construction sites, and from the player's stations in
' the selected complex. It merges them by ware Id into caller-supplied collections. The
' sector-level routines call the zone-level ones for each zone and merge their results the same
' way. Each ware is sorted into a group by looking it up in the xr.Wares catalog. The reputation
' filter reads factions from Form_Main.SelectedUniverse, and the player pass reads
' Form_Main.SelectedComplex.
Partial Module user

    ''' <summary>
    ''' Adds one zone's station balances into the four ByRef collections, which may arrive as
    ''' Nothing or already filled. It never clears them, so each existing row keeps its totals and
    ''' new wares get new rows. A collection stays Nothing until its first ware of that group turns
    ''' up. Offers switches the station call from time-based balances to offer groups, which use
    ''' AveragePriceCheckMask and ignore Time and OnlyProducingFabrics. Each row created here is
    ''' stamped with Time.
    ''' </summary>
    Public Sub Zone_Balances(ByVal Zone As xr_universe_zone, ByVal Time As Integer, ByVal UserStations As Boolean, ByVal NPCStations As Boolean, ByVal CheckReputation As Boolean, ByRef Economies As Collection, ByRef Weapons As Collection, ByRef Drones As Collection, ByRef Ships As Collection, Optional ByVal Offers As Boolean = False, Optional ByVal OnlyProducingFabrics As Boolean = True, Optional ByVal AveragePriceCheckMask As String = "")
        ' With no zone, the caller's collections are left exactly as they were passed in.
        If Zone Is Nothing = False Then
            Dim Station As user_station = Nothing
            Dim NPC_Station As xr_universe_npc_station = Nothing
            ' TZBal is shared by the search and the insert below, and ends each item pointing at
            ' the accumulator row that receives that item's debit and credit.
            Dim TZBal As user_balance_item = Nothing
            Dim Found As Boolean = False
            Dim Group As Collection = Nothing
            Dim Ware As xr_ware = Nothing
            ' The NPC pass covers both Zone.NPC_Stations and Zone.BuildconsNPC, and is skipped
            ' entirely when NPCStations is False. The player pass further down runs independently
            ' of this flag.
            If NPCStations = True Then
                For Each NPC_Station In Zone.NPC_Stations
                    ' NPC entries without an attached station object contribute nothing.
                    If NPC_Station.Station Is Nothing = False Then
                        Station = NPC_Station.Station
                        ' The explicit "= Nothing" matters here. A local declared inside a loop
                        ' body without an initializer keeps its value between iterations in Visual
                        ' Basic. If the balance call leaves a group unassigned, the previous
                        ' station's group would otherwise be counted again.
                        Dim TEBal As Collection = Nothing
                        Dim TWBal As Collection = Nothing
                        Dim DBal As Collection = Nothing
                        Dim SBal As Collection = Nothing
                        Dim SFaction As xr_universe_faction
                        ' The reputation filter applies only when CheckReputation is set and the
                        ' station has an owner. Ownerless stations are always counted.
                        If CheckReputation = True AndAlso NPC_Station.Owner Is Nothing = False Then
                            SFaction = Form_Main.SelectedUniverse.Galaxy.Factions.Item(NPC_Station.Owner)
                            ' A station is dropped when its owner's relation to "player" is at or
                            ' below relationEnemyForPlayer. If the faction lookup gives Nothing,
                            ' the station is kept.
                            If SFaction Is Nothing = False AndAlso SFaction.Relation("player") <= relationEnemyForPlayer Then
                                Continue For
                            End If
                        End If
                        ' Both calls fill the four groups through their ByRef arguments. Any group
                        ' they leave as Nothing is skipped below.
                        If Offers = True Then
                            Station.Balance_Offers_Groups(TEBal, TWBal, DBal, SBal, AveragePriceCheckMask)
                        Else
                            Station.Balances(Time, TEBal, TWBal, DBal, SBal, OnlyProducingFabrics)
                        End If
                        ' Walks the station's four groups in a fixed order. Since every item is
                        ' simply added onto a running total, the order has no effect on the final
                        ' sums.
                        For BI = 1 To 4
                            Select Case BI
                                Case 1
                                    Group = TEBal
                                Case 2
                                    Group = TWBal
                                Case 3
                                    Group = DBal
                                Case 4
                                    Group = SBal
                            End Select
                            If Group Is Nothing = False Then
                                For Each SBalI As user_balance_item In Group
                                    ' The output group is decided by the catalog entry for this Id
                                    ' in xr.Wares, not by the station group the item came from. An
                                    ' economy ware listed under the station's weapon group would
                                    ' therefore still land in Economies.
                                    Ware = xr.Wares.Item(SBalI.Ware.Id)
                                    ' Found must be reset for every item, or a hit for the
                                    ' previous ware would skip creating a row for this one.
                                    Found = False
                                    ' Each branch is a linear scan comparing ware Ids against the
                                    ' matching output collection. On a hit, TZBal is left on the
                                    ' existing row.
                                    Select Case Ware.Group
                                        Case xr_ware.WareTypes.Economy
                                            If Economies Is Nothing = False Then
                                                For Each TZBal In Economies
                                                    If TZBal.Ware.Id = SBalI.Ware.Id Then
                                                        Found = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        Case xr_ware.WareTypes.Weapon
                                            If Weapons Is Nothing = False Then
                                                For Each TZBal In Weapons
                                                    If TZBal.Ware.Id = SBalI.Ware.Id Then
                                                        Found = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        Case xr_ware.WareTypes.Drone
                                            If Drones Is Nothing = False Then
                                                For Each TZBal In Drones
                                                    If TZBal.Ware.Id = SBalI.Ware.Id Then
                                                        Found = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        Case xr_ware.WareTypes.Ship
                                            If Ships Is Nothing = False Then
                                                For Each TZBal In Ships
                                                    If TZBal.Ware.Id = SBalI.Ware.Id Then
                                                        Found = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                    End Select
                                    ' A miss creates a zero-total row keyed by the ware Id and
                                    ' reads it back through that key. Because of the preceding
                                    ' search, each collection holds at most one row per Id, which
                                    ' keeps Collection.Add from failing on a duplicate key.
                                    If Found = False Then
                                        Select Case Ware.Group
                                            Case xr_ware.WareTypes.Economy
                                                If Economies Is Nothing = True Then Economies = New Collection
                                                Economies.Add(New user_balance_item With {.Ware = SBalI.Ware, .Time = Time}, SBalI.Ware.Id)
                                                TZBal = Economies.Item(SBalI.Ware.Id)
                                            Case xr_ware.WareTypes.Weapon
                                                If Weapons Is Nothing = True Then Weapons = New Collection
                                                Weapons.Add(New user_balance_item With {.Ware = SBalI.Ware, .Time = Time}, SBalI.Ware.Id)
                                                TZBal = Weapons.Item(SBalI.Ware.Id)
                                            Case xr_ware.WareTypes.Drone
                                                If Drones Is Nothing = True Then Drones = New Collection
                                                Drones.Add(New user_balance_item With {.Ware = SBalI.Ware, .Time = Time}, SBalI.Ware.Id)
                                                TZBal = Drones.Item(SBalI.Ware.Id)
                                            Case xr_ware.WareTypes.Ship
                                                If Ships Is Nothing = True Then Ships = New Collection
                                                Ships.Add(New user_balance_item With {.Ware = SBalI.Ware, .Time = Time}, SBalI.Ware.Id)
                                                TZBal = Ships.Item(SBalI.Ware.Id)
                                        End Select
                                    End If
                                    ' Debit and credit are summed separately, never netted. For
                                    ' example, two stations reporting ware X as 10/4 and 5/0 give
                                    ' one X row of 15/4.
                                    TZBal.Debit += SBalI.Debit
                                    TZBal.Credit += SBalI.Credit
                                Next
                            End If
                        Next
                    End If
                Next
                ' The same reputation filter, grouping and merge as the NPC station loop, applied
                ' to stations attached to NPC construction sites in the zone.
                For Each Buildcon As xr_universe_buildcon In Zone.BuildconsNPC
                    ' Both the construction site's NPC entry and its station must exist. Otherwise
                    ' the site is passed over.
                    If Buildcon.NPC_Station Is Nothing = False AndAlso Buildcon.NPC_Station.Station Is Nothing = False Then
                        Station = Buildcon.NPC_Station.Station
                        ' Reset to Nothing for each site for the same carry-over reason as in the
                        ' station loop above.
                        Dim TEBal As Collection = Nothing
                        Dim TWBal As Collection = Nothing
                        Dim DBal As Collection = Nothing
                        Dim SBal As Collection = Nothing
                        Dim SFaction As xr_universe_faction
                        ' The owner checked is that of the construction site's NPC entry, with the
                        ' same threshold and the same keep-if-unknown behaviour.
                        If CheckReputation = True AndAlso Buildcon.NPC_Station.Owner Is Nothing = False Then
                            SFaction = Form_Main.SelectedUniverse.Galaxy.Factions.Item(Buildcon.NPC_Station.Owner)
                            If SFaction Is Nothing = False AndAlso SFaction.Relation("player") <= relationEnemyForPlayer Then
                                Continue For
                            End If
                        End If
                        ' Same choice as for NPC stations: offer groups when Offers is set,
                        ' otherwise Time-based balances limited by OnlyProducingFabrics.
                        If Offers = True Then
                            Station.Balance_Offers_Groups(TEBal, TWBal, DBal, SBal, AveragePriceCheckMask)
                        Else
                            Station.Balances(Time, TEBal, TWBal, DBal, SBal, OnlyProducingFabrics)
                        End If
                        For BI = 1 To 4
                            Select Case BI
                                Case 1
                                    Group = TEBal
                                Case 2
                                    Group = TWBal
                                Case 3
                                    Group = DBal
                                Case 4
                                    Group = SBal
                            End Select
                            ' IsNothing gives the same test as "Is Nothing" used in the first
                            ' loop.
                            If IsNothing(Group) = False Then
                                For Each SBalI As user_balance_item In Group
                                    ' Grouping again follows the xr.Wares catalog entry for the
                                    ' Id.
                                    Ware = xr.Wares.Item(SBalI.Ware.Id)
                                    Found = False
                                    Select Case Ware.Group
                                        Case xr_ware.WareTypes.Economy
                                            If Economies Is Nothing = False Then
                                                For Each TZBal In Economies
                                                    If TZBal.Ware.Id = SBalI.Ware.Id Then
                                                        Found = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        Case xr_ware.WareTypes.Weapon
                                            If Weapons Is Nothing = False Then
                                                For Each TZBal In Weapons
                                                    If TZBal.Ware.Id = SBalI.Ware.Id Then
                                                        Found = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        Case xr_ware.WareTypes.Drone
                                            If Drones Is Nothing = False Then
                                                For Each TZBal In Drones
                                                    If TZBal.Ware.Id = SBalI.Ware.Id Then
                                                        Found = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        Case xr_ware.WareTypes.Ship
                                            If Ships Is Nothing = False Then
                                                For Each TZBal In Ships
                                                    If TZBal.Ware.Id = SBalI.Ware.Id Then
                                                        Found = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                    End Select
                                    ' Rows are created lazily and keyed by ware Id exactly as in
                                    ' the station loop, so totals from stations and construction
                                    ' sites share rows.
                                    If Found = False Then
                                        Select Case Ware.Group
                                            Case xr_ware.WareTypes.Economy
                                                If Economies Is Nothing = True Then Economies = New Collection
                                                Economies.Add(New user_balance_item With {.Ware = SBalI.Ware, .Time = Time}, SBalI.Ware.Id)
                                                TZBal = Economies.Item(SBalI.Ware.Id)
                                            Case xr_ware.WareTypes.Weapon
                                                If Weapons Is Nothing = True Then Weapons = New Collection
                                                Weapons.Add(New user_balance_item With {.Ware = SBalI.Ware, .Time = Time}, SBalI.Ware.Id)
                                                TZBal = Weapons.Item(SBalI.Ware.Id)
                                            Case xr_ware.WareTypes.Drone
                                                If Drones Is Nothing = True Then Drones = New Collection
                                                Drones.Add(New user_balance_item With {.Ware = SBalI.Ware, .Time = Time}, SBalI.Ware.Id)
                                                TZBal = Drones.Item(SBalI.Ware.Id)
                                            Case xr_ware.WareTypes.Ship
                                                If Ships Is Nothing = True Then Ships = New Collection
                                                Ships.Add(New user_balance_item With {.Ware = SBalI.Ware, .Time = Time}, SBalI.Ware.Id)
                                                TZBal = Ships.Item(SBalI.Ware.Id)
                                        End Select
                                    End If
                                    ' Construction-site figures add onto the same rows as the
                                    ' zone's NPC stations, so a ware traded by both appears once
                                    ' with combined totals.
                                    TZBal.Debit += SBalI.Debit
                                    TZBal.Credit += SBalI.Credit
                                Next
                            End If
                        Next
                    End If
                Next
            End If
            ' Player stations are included only when requested and when a complex is selected.
            ' Otherwise the result holds NPC figures alone.
            If UserStations = True AndAlso Form_Main.SelectedComplex Is Nothing = False Then
                ' Stations are fetched by the zone's Key. A zone without player stations yields
                ' Nothing and adds no rows.
                Dim Stations As Collection = Form_Main.SelectedComplex.StationsByZone(Zone.Key)
                If Stations Is Nothing = False Then
                    ' The Station variable declared for the NPC pass is reused as the loop
                    ' variable here.
                    For Each Station In Stations
                        ' A player station counts only when it is both marked Used and flagged as
                        ' existing. Planned-only entries are ignored.
                        If Station.Used = True AndAlso Station.Exists = True Then
                            ' Reset for each station so that a group left unassigned cannot repeat
                            ' the previous station's figures.
                            Dim TEBal As Collection = Nothing
                            Dim TWBal As Collection = Nothing
                            Dim DBal As Collection = Nothing
                            Dim SBal As Collection = Nothing
                            ' No reputation check applies to the player's own stations.
                            If Offers = True Then
                                Station.Balance_Offers_Groups(TEBal, TWBal, DBal, SBal, AveragePriceCheckMask)
                            Else
                                ' Player stations use Balances_ForExistsStages instead of the
                                ' Balances call used for NPC stations. The other arguments are the
                                ' same.
                                Station.Balances_ForExistsStages(Time, TEBal, TWBal, DBal, SBal, OnlyProducingFabrics)
                            End If
                            For CB = 1 To 4
                                Select Case CB
                                    Case 1
                                        Group = TEBal
                                    Case 2
                                        Group = TWBal
                                    Case 3
                                        Group = DBal
                                    Case 4
                                        Group = SBal
                                End Select
                                If IsNothing(Group) = False Then
                                    For Each SBalI As user_balance_item In Group
                                        ' The catalog lookup decides the output collection, as in
                                        ' the NPC passes.
                                        Ware = xr.Wares.Item(SBalI.Ware.Id)
                                        Found = False
                                        Select Case Ware.Group
                                            Case xr_ware.WareTypes.Economy
                                                If Economies Is Nothing = False Then
                                                    For Each TZBal In Economies
                                                        If TZBal.Ware.Id = SBalI.Ware.Id Then
                                                            Found = True
                                                            ' Exit For leaves TZBal on the matching row, which
                                                            ' the accumulation below depends on.
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            Case xr_ware.WareTypes.Weapon
                                                If Weapons Is Nothing = False Then
                                                    For Each TZBal In Weapons
                                                        If TZBal.Ware.Id = SBalI.Ware.Id Then
                                                            Found = True
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            Case xr_ware.WareTypes.Drone
                                                If Drones Is Nothing = False Then
                                                    For Each TZBal In Drones
                                                        If TZBal.Ware.Id = SBalI.Ware.Id Then
                                                            Found = True
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            Case xr_ware.WareTypes.Ship
                                                If Ships Is Nothing = False Then
                                                    For Each TZBal In Ships
                                                        If TZBal.Ware.Id = SBalI.Ware.Id Then
                                                            Found = True
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                        End Select
                                        ' A new zero row keyed by ware Id is created only for
                                        ' wares not yet present from NPC stations, construction
                                        ' sites or earlier player stations.
                                        If Found = False Then
                                            Select Case Ware.Group
                                                Case xr_ware.WareTypes.Economy
                                                    If Economies Is Nothing = True Then Economies = New Collection
                                                    Economies.Add(New user_balance_item With {.Ware = SBalI.Ware, .Time = Time}, SBalI.Ware.Id)
                                                    TZBal = Economies.Item(SBalI.Ware.Id)
                                                Case xr_ware.WareTypes.Weapon
                                                    If Weapons Is Nothing = True Then Weapons = New Collection
                                                    Weapons.Add(New user_balance_item With {.Ware = SBalI.Ware, .Time = Time}, SBalI.Ware.Id)
                                                    TZBal = Weapons.Item(SBalI.Ware.Id)
                                                Case xr_ware.WareTypes.Drone
                                                    If Drones Is Nothing = True Then Drones = New Collection
                                                    Drones.Add(New user_balance_item With {.Ware = SBalI.Ware, .Time = Time}, SBalI.Ware.Id)
                                                    TZBal = Drones.Item(SBalI.Ware.Id)
                                                Case xr_ware.WareTypes.Ship
                                                    If Ships Is Nothing = True Then Ships = New Collection
                                                    Ships.Add(New user_balance_item With {.Ware = SBalI.Ware, .Time = Time}, SBalI.Ware.Id)
                                                    TZBal = Ships.Item(SBalI.Ware.Id)
                                            End Select
                                        End If
                                        ' Player figures merge into the same rows as NPC figures.
                                        ' For example, NPC ware X at 15/4 plus a player station at
                                        ' 2/6 gives X at 17/10.
                                        TZBal.Debit += SBalI.Debit
                                        TZBal.Credit += SBalI.Credit
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds a single merged collection for the sector by calling Zone_Balance for each zone and
    ''' summing the rows by ware Id. All groups are mixed together in one collection keyed by Id.
    ''' The result is a fresh collection, so repeated calls never accumulate onto earlier results.
    ''' </summary>
    Public Function Sector_Balance(ByVal Sector As xr_universe_sector, ByVal Time As Integer, ByVal UserStations As Boolean, ByVal NPCStations As Boolean, ByVal CheckReputation As Boolean, Optional ByVal Offers As Boolean = False, Optional ByVal OnlyProducingFabrics As Boolean = True, Optional ByVal AveragePriceCheckMask As String = "") As Collection
        ' A missing sector returns Nothing. A sector whose zones report nothing returns an empty
        ' collection instead.
        If Sector Is Nothing = True Then
            Return Nothing
        Else
            Dim Found As Boolean = False
            ' Created up front so that every non-null sector gets a collection back, even when no
            ' zone contributes.
            Dim Balances As Collection = New Collection
            Dim Balance As user_balance_item = Nothing
            Dim ZoneBalance As Collection = Nothing
            For Each Zone As xr_universe_zone In Sector.Zones
                If Zone Is Nothing = False Then
                    ' Zone_Balance returns one collection per zone. Zones returning Nothing are
                    ' skipped.
                    ZoneBalance = Zone_Balance(Zone, Time, UserStations, NPCStations, CheckReputation, Offers, OnlyProducingFabrics, AveragePriceCheckMask)
                    If ZoneBalance Is Nothing = False Then
                        For Each ZoneBalanceItem As user_balance_item In ZoneBalance
                            Found = False
                            ' A linear scan by ware Id. On a hit, Balance is left on the matching
                            ' row.
                            For Each Balance In Balances
                                If Balance.Ware.Id = ZoneBalanceItem.Ware.Id Then
                                    Found = True
                                    Exit For
                                End If
                            Next
                            ' The first sighting of a ware copies its figures into a new row
                            ' rather than storing the zone's item itself. Later zones therefore
                            ' add onto this copy, not onto the zone's own data.
                            If Found = False Then
                                Balance = New user_balance_item
                                Balance.Credit = ZoneBalanceItem.Credit
                                Balance.Debit = ZoneBalanceItem.Debit
                                Balance.Time = Time
                                Balance.Ware = ZoneBalanceItem.Ware
                                ' Keyed by ware Id. The preceding scan guarantees each Id is added
                                ' only once.
                                Balances.Add(Balance, ZoneBalanceItem.Ware.Id)
                            Else
                                ' Debit and credit accumulate separately. For example, zones
                                ' reporting X as 8/3 and 2/1 give a sector row of 10/4.
                                With Balance
                                    .Credit += ZoneBalanceItem.Credit
                                    .Debit += ZoneBalanceItem.Debit
                                End With
                            End If
                        Next
                    End If
                End If
            Next
            ' Every row in the result carries the Time argument.
            Return Balances
        End If
    End Function
    ''' <summary>
    ''' Sector version of Zone_Balances. It fills the caller's four ByRef collections for every zone
    ''' of the sector, appending to whatever they already hold and creating each one only when its
    ''' first ware arrives. Each zone is computed into its own temporary collections first, then
    ''' merged by ware Id.
    ''' </summary>
    Public Sub Sector_Balances(ByVal Sector As xr_universe_sector, ByVal Time As Integer, ByVal UserStations As Boolean, ByVal NPCStations As Boolean, ByVal CheckReputation As Boolean, ByRef Economies As Collection, ByRef Weapons As Collection, ByRef Drones As Collection, ByRef Ships As Collection, Optional ByVal Offers As Boolean = False, Optional ByVal OnlyProducingFabrics As Boolean = True, Optional ByVal AveragePriceCheckMask As String = "")
        ' A null sector leaves the caller's collections unchanged.
        If Sector Is Nothing = False Then
            Dim Balance As user_balance_item = Nothing
            Dim Found As Boolean = False
            Dim Zone_Economies As Collection = Nothing
            Dim Zone_Weapons As Collection = Nothing
            Dim Zone_Drones As Collection = Nothing
            Dim Zone_Ships As Collection = Nothing
            Dim Group As Collection = Nothing
            Dim Ware As xr_ware = Nothing
            For Each Zone As xr_universe_zone In Sector.Zones
                If Zone Is Nothing = False Then
                    ' The per-zone collections must go back to Nothing before each call, because
                    ' Zone_Balances appends to them. Otherwise, with zone A giving X a debit of 15
                    ' and zone B a debit of 5, B's collection would hold 20 and the sector total
                    ' would come out as 35 instead of 20.
                    Zone_Economies = Nothing
                    Zone_Weapons = Nothing
                    Zone_Drones = Nothing
                    Zone_Ships = Nothing
                    ' All filter and mode arguments are passed through unchanged, so every zone is
                    ' computed with the same settings.
                    Zone_Balances(Zone, Time, UserStations, NPCStations, CheckReputation, Zone_Economies, Zone_Weapons, Zone_Drones, Zone_Ships, Offers, OnlyProducingFabrics, AveragePriceCheckMask)
                    ' Walks the zone's four result groups in a fixed order. Since the merge only
                    ' sums, the order does not change the totals.
                    For BI = 1 To 4
                        Select Case BI
                            Case 1
                                Group = Zone_Economies
                            Case 2
                                Group = Zone_Weapons
                            Case 3
                                Group = Zone_Drones
                            Case 4
                                Group = Zone_Ships
                        End Select
                        If Group Is Nothing = False Then
                            For Each ZoneBalanceItem As user_balance_item In Group
                                ' The output group is taken again from the xr.Wares catalog, so it
                                ' matches the grouping Zone_Balances used for the same Id.
                                Ware = xr.Wares.Item(ZoneBalanceItem.Ware.Id)
                                ' Reset for each item so that a match from the previous ware
                                ' cannot suppress creating a row.
                                Found = False
                                Select Case Ware.Group
                                    Case xr_ware.WareTypes.Economy
                                        If Economies Is Nothing = False Then
                                            For Each Balance In Economies
                                                If Balance.Ware.Id = ZoneBalanceItem.Ware.Id Then
                                                    Found = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    Case xr_ware.WareTypes.Weapon
                                        If Weapons Is Nothing = False Then
                                            For Each Balance In Weapons
                                                If Balance.Ware.Id = ZoneBalanceItem.Ware.Id Then
                                                    Found = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    Case xr_ware.WareTypes.Drone
                                        If Drones Is Nothing = False Then
                                            For Each Balance In Drones
                                                If Balance.Ware.Id = ZoneBalanceItem.Ware.Id Then
                                                    Found = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    Case xr_ware.WareTypes.Ship
                                        If Ships Is Nothing = False Then
                                            For Each Balance In Ships
                                                If Balance.Ware.Id = ZoneBalanceItem.Ware.Id Then
                                                    Found = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                End Select
                                ' On a miss, a zero row keyed by ware Id is added to the group's
                                ' collection, creating the collection if needed, and then read
                                ' back by that key.
                                If Found = False Then
                                    Select Case Ware.Group
                                        Case xr_ware.WareTypes.Economy
                                            If Economies Is Nothing = True Then Economies = New Collection
                                            Economies.Add(New user_balance_item With {.Ware = ZoneBalanceItem.Ware, .Time = Time}, ZoneBalanceItem.Ware.Id)
                                            Balance = Economies.Item(ZoneBalanceItem.Ware.Id)
                                        Case xr_ware.WareTypes.Weapon
                                            If Weapons Is Nothing = True Then Weapons = New Collection
                                            Weapons.Add(New user_balance_item With {.Ware = ZoneBalanceItem.Ware, .Time = Time}, ZoneBalanceItem.Ware.Id)
                                            Balance = Weapons.Item(ZoneBalanceItem.Ware.Id)
                                        Case xr_ware.WareTypes.Drone
                                            If Drones Is Nothing = True Then Drones = New Collection
                                            Drones.Add(New user_balance_item With {.Ware = ZoneBalanceItem.Ware, .Time = Time}, ZoneBalanceItem.Ware.Id)
                                            Balance = Drones.Item(ZoneBalanceItem.Ware.Id)
                                        Case xr_ware.WareTypes.Ship
                                            If Ships Is Nothing = True Then Ships = New Collection
                                            Ships.Add(New user_balance_item With {.Ware = ZoneBalanceItem.Ware, .Time = Time}, ZoneBalanceItem.Ware.Id)
                                            Balance = Ships.Item(ZoneBalanceItem.Ware.Id)
                                    End Select
                                End If
                                ' The zone totals add onto the sector row. With zone A at X 15/4
                                ' and zone B at X 5/0, the sector row ends at 20/4.
                                Balance.Debit += ZoneBalanceItem.Debit
                                Balance.Credit += ZoneBalanceItem.Credit
                            Next
                        End If
                    Next
                End If
            Next
        End If
    End Sub

End Module
