' Adds up ware credit and debit balances level by level through the universe: sectors into
' clusters, clusters into a galaxy, and user stations into a galaxy, cluster, sector or zone.
' Entries are keyed by ware Id, so each ware appears once per result with its Credit and Debit
' summed. The functions return one mixed collection. The ByRef subs sort wares into economy,
' weapon, drone and ship collections, using each ware's Group in the global xr.Wares table. The
' module also declares the enums and structures used for statuses, price choice, production times
' and storage totals, plus gzip helpers that work through xr.Get_TempPath or beside the source
' file.
Partial Module user

    ''' <summary>
    ''' Values start at 1, so an unassigned variable of this enum holds 0, which matches none of the
    ''' named members.
    ''' </summary>
    Public Enum OperationStatus
        Succesful = 1
        HasError = 2
        Canceled = 3
        WrongFileFormat = 4
    End Enum

    ''' <summary>
    ''' No values are given, so members are numbered from 0 in declaration order: User is 0 and
    ''' OnShipYard is 4. Reordering the members changes any stored numbers.
    ''' </summary>
    Public Enum ProductPrices
        User
        Min
        Average
        Max
        OnShipYard
    End Enum

    ''' <summary>
    ''' Implicit numbering again: Cycle is 0, Hour is 1 and OtherCycle is 2.
    ''' </summary>
    Public Enum UsingProductionTime
        Cycle
        Hour
        OtherCycle
    End Enum

    ''' <summary>
    ''' Explicit values start at 1, so 0 is not a valid resource type.
    ''' </summary>
    Public Enum ResourceType
        Primary = 1
        Secondary = 2
    End Enum

    ''' <summary>
    ''' Being a Structure, it is copied on assignment and when passed ByVal, so changing a copy
    ''' leaves the original times unchanged.
    ''' </summary>
    Public Structure ProductionTimes

        Dim Cycle As Integer
        Dim Hour As Integer
        Dim Other As Integer

    End Structure

    ''' <summary>
    ''' Holds one Long total per storage kind. As a value type it starts with every field at 0 and
    ''' is copied on assignment.
    ''' </summary>
    Public Structure StoragesBalance
        Dim Container As Long
        Dim Bulk As Long
        Dim Liquid As Long
        Dim Energy As Long
        Dim Fuel As Long

    End Structure

    ''' <summary>
    ''' Values run from 1 to 6 in sequence and are not bit flags, so AllResources is its own member
    ''' and cannot be built by combining the others.
    ''' </summary>
    Public Enum WaresGroup
        Products = 1
        PrimaryResources = 2
        SecondaryResources = 3
        BuildResources = 4
        Upgrades = 5
        AllResources = 6
    End Enum

    ''' <summary>
    ''' Only this module can see this class. Skills starts as Nothing and must be given a Collection
    ''' before anything is added to it.
    ''' </summary>
    Private Class temp_specialist
        Public Id As String = ""
        Public NPC_Name As String = ""
        Public Skills As Collection = Nothing
    End Class

#Region "Balances"

    ''' <summary>
    ''' Calls Sector_Balance for each non-Nothing sector, passing every filter argument through
    ''' unchanged, and merges the results by ware Id. It returns Nothing only when Cluster is
    ''' Nothing; otherwise it returns a collection, which is empty if no sector produced items. For
    ''' example, if one sector gives a ware Credit 100 and Debit 40 and another gives Credit 50 and
    ''' Debit 10, the result holds one entry with Credit 150 and Debit 50.
    ''' </summary>
    Public Function Cluster_Balance(ByVal Cluster As xr_universe_cluster, _
    ByVal Time As Integer, _
    ByVal UserStations As Boolean, _
    ByVal NPCStations As Boolean, _
    ByVal CheckReputation As Boolean, _
    Optional ByVal Offers As Boolean = False, _
    Optional ByVal OnlyProducingFabrics As Boolean = True, Optional ByVal AveragePriceCheckMask As String = "") As Collection

        If Cluster Is Nothing Then Return Nothing

        Dim found As Boolean = False

        Dim balances As New Collection
        Dim balance As user_balance_item = Nothing

        Dim sectorBalances As Collection = Nothing
        ' Nothing entries in Cluster.Sectors are skipped rather than passed on to Sector_Balance.
        For Each sector As xr_universe_sector In Cluster.Sectors
            If sector Is Nothing = False Then
                sectorBalances = Sector_Balance(sector, Time, UserStations, NPCStations, CheckReputation, Offers, OnlyProducingFabrics, AveragePriceCheckMask)
                ' A sector that returns Nothing adds nothing and does not stop the loop.
                If sectorBalances Is Nothing Then Continue For
                For Each item As user_balance_item In sectorBalances
                    found = False
                    ' Scans the merged list one entry at a time. After Exit For, balance still
                    ' points at the matching entry, which the Else branch then adds to. When
                    ' nothing matches, balance is replaced on the New line.
                    For Each balance In balances
                        If balance.Ware.Id = item.Ware.Id Then
                            'item already added, just summarize Credit and Debit
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        balance = New user_balance_item
                        balance.Credit = item.Credit
                        balance.Debit = item.Debit
                        ' Time records the caller's argument, not the value held by the sector
                        ' item.
                        balance.Time = Time
                        balance.Ware = item.Ware
                        ' The key is the ware Id. Collection.Add throws on a duplicate key, so the
                        ' scan above is what keeps each key unique.
                        balances.Add(balance, item.Ware.Id)
                    Else
                        balance.Credit += item.Credit
                        balance.Debit += item.Debit
                    End If
                Next
            End If
        Next

        Return balances

    End Function

    ''' <summary>
    ''' Works like Cluster_Balance but sorts the results into four caller-owned ByRef collections by
    ''' ware group. Each one is created only when it is still Nothing. Collections the caller passes
    ''' in already filled keep their entries, and the cluster totals are added to them.
    ''' </summary>
    Public Sub Cluster_Balances(ByVal Cluster As xr_universe_cluster, _
    ByVal Time As Integer, _
    ByVal UserStations As Boolean, _
    ByVal NPCStations As Boolean, _
    ByVal CheckReputation As Boolean, _
    ByRef Economies As Collection, _
    ByRef Weapons As Collection, _
    ByRef Drones As Collection, _
    ByRef Ships As Collection, _
    Optional ByVal Offers As Boolean = False, _
    Optional ByVal OnlyProducingFabrics As Boolean = True, _
    Optional ByVal AveragePriceCheckMask As String = "")


        If Cluster Is Nothing Then Exit Sub

        Dim balance As user_balance_item = Nothing
        Dim found As Boolean = False
        Dim sectorEconomies, sectorWeapons As Collection
        Dim sectorDrones, current As Collection
        Dim sectorShips As Collection
        Dim ware As xr_ware = Nothing
        For Each sector As xr_universe_sector In Cluster.Sectors
            If sector Is Nothing = False Then
                ' These are reset to Nothing for every sector so that Sector_Balances fills fresh
                ' collections. Otherwise the previous sector's entries would be counted a second
                ' time.
                sectorEconomies = Nothing : sectorWeapons = Nothing : sectorDrones = Nothing : sectorShips = Nothing
                Sector_Balances(sector, Time, UserStations, NPCStations, CheckReputation, sectorEconomies, sectorWeapons, sectorDrones, sectorShips, Offers, OnlyProducingFabrics, AveragePriceCheckMask)

                ' Goes through the four per-sector collections in a fixed order. Any order gives
                ' the same sums, because an entry's target collection depends only on its ware
                ' group.
                For groupIndex As Integer = 1 To 4
                    Select Case groupIndex
                        Case 1
                            current = sectorEconomies 'Economies
                        Case 2
                            current = sectorWeapons 'Weapons
                        Case 3
                            current = sectorDrones 'Drones
                        Case Else
                            current = sectorShips 'Ships
                    End Select

                    If Not current Is Nothing Then
                        For Each bal As user_balance_item In current
                            ' The group is read from the global xr.Wares entry for this Id, not
                            ' from bal.Ware itself. So the Id must exist in xr.Wares for the group
                            ' to be known.
                            ware = CType(xr.Wares(bal.Ware.Id), xr_ware)
                            found = False
                            Select Case ware.Group
                                Case xr_ware.WareTypes.Economy
                                    ' The target collection may still be Nothing here. In that
                                    ' case the search is skipped and found stays False, so a new
                                    ' entry gets created below.
                                    If Economies Is Nothing = False Then
                                        For Each balance In Economies
                                            If balance.Ware.Id = bal.Ware.Id Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Weapon
                                    If Weapons Is Nothing = False Then
                                        For Each balance In Weapons
                                            If balance.Ware.Id = bal.Ware.Id Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Drone
                                    If Drones Is Nothing = False Then
                                        For Each balance In Drones
                                            If balance.Ware.Id = bal.Ware.Id Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Ship
                                    If Ships Is Nothing = False Then
                                        For Each balance In Ships
                                            If balance.Ware.Id = bal.Ware.Id Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                            End Select

                            If found = False Then
                                Select Case ware.Group
                                    Case xr_ware.WareTypes.Economy
                                        If Economies Is Nothing Then Economies = New Collection
                                        ' Adds a zeroed entry under the ware Id and then reads it
                                        ' back by that key. This way the shared additions after
                                        ' the Select apply the same way to new and existing
                                        ' entries.
                                        Economies.Add(New user_balance_item With {.Ware = bal.Ware, .Time = Time}, bal.Ware.Id)
                                        balance = CType(Economies(bal.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Weapon
                                        If Weapons Is Nothing Then Weapons = New Collection
                                        Weapons.Add(New user_balance_item With {.Ware = bal.Ware, .Time = Time}, bal.Ware.Id)
                                        balance = CType(Weapons(bal.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Drone
                                        If Drones Is Nothing Then Drones = New Collection
                                        Drones.Add(New user_balance_item With {.Ware = bal.Ware, .Time = Time}, bal.Ware.Id)
                                        balance = CType(Drones(bal.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Ship
                                        If Ships Is Nothing Then Ships = New Collection
                                        Ships.Add(New user_balance_item With {.Ware = bal.Ware, .Time = Time}, bal.Ware.Id)
                                        balance = CType(Ships(bal.Ware.Id), user_balance_item)
                                End Select
                            End If

                            ' For example, if Economies already holds a ware with Debit 30 and
                            ' Credit 20 and this sector adds Debit 5 and Credit 15, the entry
                            ' becomes Debit 35 and Credit 35.
                            balance.Debit += bal.Debit
                            balance.Credit += bal.Credit
                        Next
                    End If
                Next

            End If
        Next
    End Sub

    ''' <summary>
    ''' Works like Cluster_Balance one level higher: it calls Cluster_Balance for each non-Nothing
    ''' cluster and merges by ware Id. It returns Nothing only when Galaxy is Nothing.
    ''' </summary>
    Public Function Galaxy_Balance(ByVal Galaxy As xr_universe_galaxy, _
    ByVal Time As Integer, _
    ByVal UserStations As Boolean, _
    ByVal NPCStations As Boolean, _
    ByVal CheckReputation As Boolean, _
    Optional ByVal Offers As Boolean = False, _
    Optional ByVal OnlyProducingFabrics As Boolean = True, Optional ByVal AveragePriceCheckMask As String = "") As Collection

        If Galaxy Is Nothing Then Return Nothing

        Dim found As Boolean = False

        Dim balances As New Collection
        Dim balance As user_balance_item = Nothing

        Dim clusterBalances As Collection = Nothing
        For Each cluster As xr_universe_cluster In Galaxy.Clusters
            If cluster Is Nothing = False Then
                clusterBalances = Cluster_Balance(cluster, Time, UserStations, NPCStations, CheckReputation, Offers, OnlyProducingFabrics, AveragePriceCheckMask)
                ' IsNothing does the same check as Is Nothing here: a cluster with no result is
                ' skipped.
                If IsNothing(clusterBalances) Then Continue For
                For Each item As user_balance_item In clusterBalances
                    found = False
                    For Each balance In balances
                        If balance.Ware.Id = item.Ware.Id Then
                            'item already added, just summarize Credit and Debit
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        balance = New user_balance_item
                        balance.Credit = item.Credit
                        balance.Debit = item.Debit
                        balance.Time = Time
                        balance.Ware = item.Ware
                        ' As in Cluster_Balance, the search above keeps the ware Id key unique, so
                        ' this Add does not throw.
                        balances.Add(balance, item.Ware.Id)
                    Else
                        balance.Credit += item.Credit
                        balance.Debit += item.Debit
                    End If
                Next
            End If
        Next

        Return balances

    End Function

    ''' <summary>
    ''' Works like Cluster_Balances one level higher, taking the four grouped collections from
    ''' Cluster_Balances for each cluster. The caller's ByRef collections build up totals and are
    ''' created lazily when they are Nothing.
    ''' </summary>
    Public Sub Galaxy_Balances(ByVal Galaxy As xr_universe_galaxy, _
    ByVal Time As Integer, _
    ByVal UserStations As Boolean, _
    ByVal NPCStations As Boolean, _
    ByVal CheckReputation As Boolean, _
    ByRef Economies As Collection, _
    ByRef Weapons As Collection, _
    ByRef Drones As Collection, _
    ByRef Ships As Collection, _
    Optional ByVal Offers As Boolean = False, _
    Optional ByVal OnlyProducingFabrics As Boolean = True, _
    Optional ByVal AveragePriceCheckMask As String = "")


        If Galaxy Is Nothing Then Exit Sub

        Dim balance As user_balance_item = Nothing
        Dim found As Boolean = False
        Dim clusterEconomies, clusterWeapons As Collection
        Dim clusterDrones, current As Collection
        Dim clusterShips As Collection
        Dim ware As xr_ware = Nothing
        For Each cluster As xr_universe_cluster In Galaxy.Clusters
            If cluster Is Nothing = False Then
                ' Reset for every cluster so that Cluster_Balances starts from Nothing and does
                ' not add onto the previous cluster's collections.
                clusterEconomies = Nothing : clusterWeapons = Nothing : clusterDrones = Nothing : clusterShips = Nothing
                Cluster_Balances(cluster, Time, UserStations, NPCStations, CheckReputation, clusterEconomies, clusterWeapons, clusterDrones, clusterShips, Offers, OnlyProducingFabrics, AveragePriceCheckMask)

                For groupIndex As Integer = 1 To 4
                    Select Case groupIndex
                        Case 1
                            current = clusterEconomies 'Economies
                        Case 2
                            current = clusterWeapons 'Weapons
                        Case 3
                            current = clusterDrones 'Drones
                        Case Else
                            current = clusterShips 'Ships
                    End Select

                    If Not current Is Nothing Then
                        For Each bal As user_balance_item In current
                            ' As at the sector level, the group comes from the global xr.Wares
                            ' table looked up by Id.
                            ware = CType(xr.Wares(bal.Ware.Id), xr_ware)
                            found = False
                            Select Case ware.Group
                                Case xr_ware.WareTypes.Economy
                                    If Economies Is Nothing = False Then
                                        For Each balance In Economies
                                            If balance.Ware.Id = bal.Ware.Id Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Weapon
                                    If Weapons Is Nothing = False Then
                                        For Each balance In Weapons
                                            If balance.Ware.Id = bal.Ware.Id Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Drone
                                    If Drones Is Nothing = False Then
                                        For Each balance In Drones
                                            If balance.Ware.Id = bal.Ware.Id Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Ship
                                    If Ships Is Nothing = False Then
                                        For Each balance In Ships
                                            If balance.Ware.Id = bal.Ware.Id Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                            End Select

                            If found = False Then
                                Select Case ware.Group
                                    Case xr_ware.WareTypes.Economy
                                        If Economies Is Nothing Then Economies = New Collection
                                        ' A new zeroed entry is read back by key so that the Debit
                                        ' and Credit additions after the Select apply to it.
                                        Economies.Add(New user_balance_item With {.Ware = bal.Ware, .Time = Time}, bal.Ware.Id)
                                        balance = CType(Economies(bal.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Weapon
                                        If Weapons Is Nothing Then Weapons = New Collection
                                        Weapons.Add(New user_balance_item With {.Ware = bal.Ware, .Time = Time}, bal.Ware.Id)
                                        balance = CType(Weapons(bal.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Drone
                                        If Drones Is Nothing Then Drones = New Collection
                                        Drones.Add(New user_balance_item With {.Ware = bal.Ware, .Time = Time}, bal.Ware.Id)
                                        balance = CType(Drones(bal.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Ship
                                        If Ships Is Nothing Then Ships = New Collection
                                        Ships.Add(New user_balance_item With {.Ware = bal.Ware, .Time = Time}, bal.Ware.Id)
                                        balance = CType(Ships(bal.Ware.Id), user_balance_item)
                                End Select
                            End If

                            ' This adds the cluster totals, which were already summed across that
                            ' cluster's sectors, onto the galaxy-wide entry.
                            balance.Debit += bal.Debit
                            balance.Credit += bal.Credit
                        Next
                    End If
                Next

            End If
        Next
    End Sub

    ''' <summary>
    ''' Totals station balances straight from the user stations of a galaxy, cluster, sector or
    ''' zone, without going through sectors. Each used station fills four group collections through
    ''' Balances_ForNewStages, and these are merged by ware Id into the caller's ByRef collections
    ''' in the same way as in Cluster_Balances.
    ''' </summary>
    Public Sub Complex_Balances_ForNew(ByVal UniverseItem As Object, _
    ByVal Time As Integer, _
    ByRef Economies As Collection, _
    ByRef Weapons As Collection, _
    ByRef Drones As Collection, _
    ByRef Ships As Collection, _
    Optional ByVal OnlyProducingFabrics As Boolean = True)

        If UniverseItem Is Nothing Then Return

        Dim stations As Collection = Nothing
        Dim station As user_station = Nothing
        Dim found As Boolean = False
        ' Picks the station list by the runtime type. UserStations for galaxy, cluster and sector
        ' is cast to Collection, while a zone's list is used as it is. Any other type exits and
        ' leaves the ByRef collections untouched.
        If TypeOf (UniverseItem) Is xr_universe_galaxy Then
            stations = CType(CType(UniverseItem, xr_universe_galaxy).UserStations, Collection)
        ElseIf TypeOf (UniverseItem) Is xr_universe_cluster Then
            stations = CType(CType(UniverseItem, xr_universe_cluster).UserStations, Collection)
        ElseIf TypeOf (UniverseItem) Is xr_universe_sector Then
            stations = CType(CType(UniverseItem, xr_universe_sector).UserStations, Collection)
        ElseIf TypeOf (UniverseItem) Is xr_universe_zone Then
            stations = CType(UniverseItem, xr_universe_zone).UserStations
        Else
            Exit Sub
        End If

        ' An item with no user stations returns early, and the caller's collections stay as they
        ' were.
        If stations Is Nothing Then Return

        Dim balance As user_balance_item = Nothing
        Dim ware As xr_ware
        Dim current As Collection = Nothing

        Dim stationEconomies, stationWeapons As Collection
        Dim stationDrones, stationShips As Collection

        For Each station In stations
            ' Only stations whose Used flag is set contribute. The others are skipped entirely.
            If station.Used Then
                ' Cleared for every station so that Balances_ForNewStages fills empty collections
                ' rather than adding to the previous station's.
                stationEconomies = Nothing : stationWeapons = Nothing : stationDrones = Nothing : stationShips = Nothing
                ' The station fills its own four grouped collections. OnlyProducingFabrics is
                ' passed through unchanged.
                station.Balances_ForNewStages(Time, stationEconomies, stationWeapons, stationDrones, stationShips, OnlyProducingFabrics)
                For groupIndex As Integer = 1 To 4
                    Select Case groupIndex
                        Case 1
                            current = stationEconomies
                        Case 2
                            current = stationWeapons
                        Case 3
                            current = stationDrones
                        Case 4
                            current = stationShips
                    End Select
                    If current Is Nothing = False Then
                        For Each item As user_balance_item In current
                            ' Wares are grouped by their entry in xr.Wares, looked up by Id, as in
                            ' the sector and cluster merges.
                            ware = CType(xr.Wares(item.Ware.Id), xr_ware)
                            found = False
                            Select Case ware.Group
                                Case xr_ware.WareTypes.Economy
                                    If Economies Is Nothing = False Then
                                        For Each balance In Economies
                                            If balance.Ware.Id = item.Ware.Id Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Weapon
                                    If Weapons Is Nothing = False Then
                                        For Each balance In Weapons
                                            If balance.Ware.Id = item.Ware.Id Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Drone
                                    If Drones Is Nothing = False Then
                                        For Each balance In Drones
                                            If balance.Ware.Id = item.Ware.Id Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Ship
                                    If Ships Is Nothing = False Then
                                        For Each balance In Ships
                                            If balance.Ware.Id = item.Ware.Id Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                            End Select

                            If found = False Then
                                Select Case ware.Group
                                    Case xr_ware.WareTypes.Economy
                                        If Economies Is Nothing Then Economies = New Collection
                                        ' The new entry starts at zero and is read back by key so
                                        ' that the Debit and Credit additions below can handle it.
                                        Economies.Add(New user_balance_item With {.Ware = item.Ware, .Time = Time}, item.Ware.Id)
                                        balance = CType(Economies(item.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Weapon
                                        If Weapons Is Nothing Then Weapons = New Collection
                                        Weapons.Add(New user_balance_item With {.Ware = item.Ware, .Time = Time}, item.Ware.Id)
                                        balance = CType(Weapons(item.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Drone
                                        If Drones Is Nothing Then Drones = New Collection
                                        Drones.Add(New user_balance_item With {.Ware = item.Ware, .Time = Time}, item.Ware.Id)
                                        balance = CType(Drones(item.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Ship
                                        If Ships Is Nothing Then Ships = New Collection
                                        Ships.Add(New user_balance_item With {.Ware = item.Ware, .Time = Time}, item.Ware.Id)
                                        balance = CType(Ships(item.Ware.Id), user_balance_item)
                                End Select
                            End If

                            ' For example, two used stations each giving Debit 10 and Credit 4 for
                            ' one ware leave that ware's entry at Debit 20 and Credit 8.
                            balance.Debit += item.Debit
                            balance.Credit += item.Credit

                        Next
                    End If
                Next
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Decompresses a gzip file into the folder from xr.Get_TempPath and returns the full path of
    ''' the file it wrote. The output name is the input name minus its last extension, so
    ''' data.xml.gz becomes data.xml in that folder. IO.File.Create overwrites any existing file
    ''' with that name.
    ''' </summary>
    Private Function ZIP_Decompress(ByVal fi As IO.FileInfo) As String

        Dim result As String = ""
        Dim curFile As String = String.Empty

        Dim origFile As String = xr.Get_TempPath

        Using infile As IO.FileStream = fi.OpenRead()
            curFile = fi.Name
            ' Only the last extension is removed. A name with no extension is used as it is, since
            ' fi.Extension is then empty.
            Dim newFile As String = curFile.Remove( _
            curFile.Length - fi.Extension.Length)
            newFile = origFile + IO.Path.DirectorySeparatorChar + newFile
            Using outfile As IO.FileStream = IO.File.Create(newFile)
                Using Decompress As _
                IO.Compression.GZipStream = _
                New IO.Compression.GZipStream(infile, IO.Compression.CompressionMode.Decompress)
                    Decompress.CopyTo(outfile)
                    ' The path is read from the still-open output stream. The nested Using blocks
                    ' then close the gzip stream, the output and the input in turn.
                    result = outfile.Name
                End Using
            End Using
        End Using

        Return result

    End Function

    ''' <summary>
    ''' Writes a gzip copy next to the source file, named with ".gz" added after the full name. The
    ''' source file is left in place. Hidden files and files whose extension is exactly ".gz" are
    ''' skipped, so running it twice does not produce a .gz.gz file.
    ''' </summary>
    Private Sub ZIP_Compress(ByVal fi As IO.FileInfo)

        ' The input is opened before the hidden/extension check, so the file must be openable for
        ' reading even when it ends up skipped.
        Using infile As IO.FileStream = fi.OpenRead()

            ' The attribute test masks out the Hidden bit and compares it with Hidden. The
            ' extension comparison is an exact string match.
            If (((IO.File.GetAttributes(fi.FullName)) And IO.FileAttributes.Hidden) = _
              IO.FileAttributes.Hidden) = False _
             And Not fi.Extension = ".gz" Then

                ' IO.File.Create overwrites an existing .gz file with the same name.
                Using outFile As IO.FileStream = IO.File.Create(fi.FullName + ".gz")
                    Using Compress As _
                    IO.Compression.GZipStream = _
                    New IO.Compression.GZipStream(outFile, IO.Compression.CompressionMode.Compress)
                        ' The GZipStream is nested inside outFile, so it is disposed first and
                        ' writes its closing data before the file is closed.
                        infile.CopyTo(Compress)
                    End Using
                End Using
            End If


        End Using


    End Sub

End Module

''' <summary>
''' Pairs a ware with an integer amount. The properties store values without checks, so Nothing
''' wares and zero or negative amounts are accepted as they are.
''' </summary>
Public Class user_resource
    Private mWare As xr_ware
    Private mAmount As Integer

    ''' <summary>The used wares for production</summary>
    Public Property Ware As xr_ware
        Get
            Return mWare
        End Get
        Set(ByVal value As xr_ware)
            mWare = value
        End Set
    End Property

    ''' <summary>The quantity needed.</summary>
    Public Property Amount As Integer
        Get
            Return mAmount
        End Get
        Set(ByVal value As Integer)
            mAmount = value
        End Set
    End Property
End Class
