''' <summary>
''' Models a complex as a keyed Collection of user_station objects and aggregates their figures.
''' Lookups find stations by zone, by zone plus buildcon, or by key. Balance methods merge
''' per-station balance items by ware id, either into one collection or split by ware group into
''' four caller-owned collections. Productions, resources and a common production time are cached:
''' InitializeProduction marks them stale, and the next read of ProductionTime, Productions or
''' Resources runs CalculateProductions, which fills both the producing-only and the all-fabrics
''' variants. IsChanged and FilePath track unsaved edits and raise Changed.
''' </summary>
Public Class user_complex
''' <summary>
''' Raised from the IsChanged setter, so each assignment, including the one FilePath makes, notifies
''' listeners with this complex.
''' </summary>
Public Event Changed(ByVal Complex As user_complex)

''' <summary>
''' MemberwiseClone copies every field shallowly, so fields not reassigned below keep the source's
''' references: name, balances, cached productions and resources, file path and Index. The clone
''' then gets its own import settings, no galaxy and a fresh station collection.
''' </summary>
Public Function Clone() As user_complex
    Clone = MemberwiseClone()

    Clone.ImportSettings = ImportSettings.Clone

    Clone.Galaxy = Nothing
    ' A new Collection is needed because MemberwiseClone left the clone pointing at the source's
    ' station collection, and adding to it would change the original.
    Clone.Stations = New Collection()
    For Each currStation As user_station In mStations
        Dim NewStation As user_station = currStation.Clone

        ' A station placed on a buildcon is relinked to the buildcon in xr.StandartGalaxy that has
        ' the same cluster, sector, zone and buildcon keys, read along the source buildcon's
        ' chain. Stations without a buildcon keep what their own Clone produced.
        If IsNothing(currStation.Buildcon) = False Then
            Dim currClusterKey As String = currStation.Buildcon.Zone.Sector.Cluster.Key
            Dim currSectorKey As String = currStation.Buildcon.Zone.Sector.Key
            Dim currZoneKey As String = currStation.Buildcon.Zone.Key
            Dim currBuildconKey As String = currStation.Buildcon.Key
            Dim newBuildcon As xr_universe_buildcon = CType(xr.StandartGalaxy.Clusters(currClusterKey).Sectors(currSectorKey).Zones(currZoneKey).Buildcons(currBuildconKey), xr_universe_buildcon)
            NewStation.Buildcon = newBuildcon
        End If

        ' Points the copied station back at the new complex rather than the source.
        NewStation.Complex = Clone

        ' Set after relinking so the copy reports the same HasChanged state as the source station.
        NewStation.HasChanged = currStation.HasChanged

        ' Station keys stay the Collection keys, as in the rest of the class.
        Clone.Stations.Add(NewStation, NewStation.Key)
    Next
End Function

''' <summary>
''' A new complex starts with no stations, a localized default name, zero production time, no cached
''' calculations and an empty file path, plus its own galaxy built by user.Copy_Galaxy from
''' xr.StandartGalaxy.
''' </summary>
Public Sub New()
    mStations = New Collection()
    mName = xr.Localize.Text("[2,39]")
    mProductionTime = 0
    mBalance = Nothing
    mProductions = Nothing
    mResources = Nothing
    mFilePath = ""
    Galaxy = user.Copy_Galaxy(xr.StandartGalaxy)
End Sub

Private mName As String
''' <summary>
''' The name of the complex
''' </summary>
Public Property Name() As String
    Get
        Return mName
    End Get
    Set(ByVal Value As String)
        mName = Value
    End Set
End Property

''' <summary>
''' Setting this through IsChanged always raises Changed, even when the value stays the same.
''' </summary>
Private mChanged As Boolean = False
''' <summary>
''' Is True if changes were made that are not yet saved
''' </summary>
Public Property IsChanged() As Boolean
    Get
        Return mChanged
    End Get
    Set(ByVal Value As Boolean)
        mChanged = Value
        RaiseEvent Changed(Me)
    End Set
End Property

Private mStations As Collection
Public Property Stations() As Collection
    Get
        Return mStations
    End Get
    Set(ByVal Value As Collection)
        mStations = Value
    End Set
End Property

''' <summary>
''' Set by InitializeProduction and cleared by CalculateProductions; it starts False, so the cached
''' results stay Nothing until a recalculation is requested or CalculateProductions is called
''' directly.
''' </summary>
Private mNeedRecalculation As Boolean = False

''' <summary>
''' Default property: complex(zoneKey) returns the stations whose buildcon lies in that zone,
''' comparing keys case-insensitively. Stations without a buildcon are skipped. It returns Nothing,
''' not an empty collection, when nothing matches or there are no stations, so callers must test for
''' Nothing before iterating.
''' </summary>
Default Public ReadOnly Property [StationsByZone](ByVal zoneKey As String) As Collection
    Get
        [StationsByZone] = Nothing
        If mStations IsNot Nothing Then
            For Each Station As user_station In mStations
                If Station.Buildcon IsNot Nothing Then
                    If LCase(Station.Buildcon.Zone.Key) = LCase(zoneKey) Then
                        ' The result collection is created only on the first match, which is what
                        ' makes the no-match result Nothing.
                        If [StationsByZone] Is Nothing Then [StationsByZone] = New Collection
                        [StationsByZone].Add(Station, Station.Key)
                    End If
                End If
            Next
        End If
    End Get
End Property
'Now by buildcon
Public ReadOnly Property GetStationByBuildcon(ByVal zoneKey As String, ByVal buildconKey As String) As user_station
    Get
        If mStations IsNot Nothing Then
            For Each Station As user_station In mStations
                If Station.Buildcon IsNot Nothing Then
                    If LCase(Station.Buildcon.Zone.Key) = LCase(zoneKey) And _
                        LCase(Station.Buildcon.Key) = LCase(buildconKey) Then
                        Return Station
                    End If
                End If
            Next
        End If
        Return Nothing
    End Get
End Property

''' <summary>
''' Scans the collection and compares keys with = and without LCase, unlike the zone and buildcon
''' lookups; a missing key yields Nothing rather than an exception.
''' </summary>
Public ReadOnly Property Station(ByVal StationKey As String) As user_station
    Get
        For Each X As user_station In mStations
            If X.Key = StationKey Then Return X
        Next
        Return Nothing
    End Get
End Property

''' <summary>
''' Filled by the constructor; Clone sets it to Nothing on the copy.
''' </summary>
Public Galaxy As xr_universe_galaxy = Nothing
Public Index As Integer = 0

Private mFilePath As String
Public Property FilePath() As String
    Get
        Return mFilePath
    End Get
    Set(ByVal Value As String)
        mFilePath = Value
        ' Len returns a nonzero count for a non-empty path, which converts to True, so assigning a
        ' path marks the complex as saved and raises Changed through IsChanged. An empty path
        ' leaves the flag as it was.
        If Len(mFilePath) Then IsChanged = False
    End Set
End Property

Public ImportSettings As New user_import_settings

#Region "Berechnungen"
''' <summary>
''' Common production time for producing fabrics only; the ALL field holds the same figure over all
''' fabrics.
''' </summary>
Private mProductionTime As Integer
Private mProductionTimeALL As Integer
Private mBalance As Collection
''' <summary>
''' Sums the balances of every used station for the given time into one collection keyed by ware id.
''' A ware reported by several stations gets one item holding the totals; for example, credits of 5
''' and 3 for one ware give a credit of 8. Returns Nothing when there are no stations, and an empty
''' collection when no used station reports anything.
''' </summary>
Public ReadOnly Property Balance_New(ByVal Time As Integer, Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
    Get
        Dim NewBalance As New Collection

        Dim BalanceItem As user_balance_item = Nothing, BalanceFound As Boolean = False
        Dim StationSpecificBalance As Collection = Nothing

        If mStations Is Nothing Then Return Nothing

        For Each currStation As user_station In mStations
            If currStation.Used = True Then
                StationSpecificBalance = currStation.Balance_New(Time, True, OnlyProducingFabrics)
                If StationSpecificBalance IsNot Nothing Then
                    For Each currItem As user_balance_item In StationSpecificBalance
                        BalanceFound = False
                        ' Linear search of the merged list; on a hit, BalanceItem is left on the
                        ' matching item so the Else branch below adds into it.
                        For Each BalanceItem In NewBalance
                            If BalanceItem.Ware.Id = currItem.Ware.Id Then
                                BalanceFound = True
                                Exit For
                            End If
                        Next
                        If BalanceFound = False Then
                            ' A fresh item is built instead of storing currItem, so later
                            ' additions never change the station's own balance item.
                            BalanceItem = New user_balance_item
                            BalanceItem.Credit = currItem.Credit
                            BalanceItem.Debit = currItem.Debit
                            BalanceItem.Time = Time
                            BalanceItem.Ware = currItem.Ware
                            NewBalance.Add(BalanceItem, currItem.Ware.Id)
                        Else
                            BalanceItem.Credit += currItem.Credit
                            BalanceItem.Debit += currItem.Debit
                        End If
                    Next
                End If
            End If
        Next
        Return NewBalance
    End Get
End Property

Private mBalanceALL As Collection

''' <summary>
''' Adds the balances of every used station into the four caller-supplied collections, one per ware
''' group, each keyed by ware id. Each station reports four lists (extraction, processing,
''' residence, transport), which are merged item by item. A ByRef collection passed as Nothing is
''' created only when a ware of its group appears, so it can come back Nothing. Collections passed
''' in with items are extended and their totals added to, not reset.
''' </summary>
Public Sub Balances(ByVal Time As Integer, _
                    ByRef Economies As Collection, _
                    ByRef Weapons As Collection, _
                    ByRef Drones As Collection, _
                    ByRef Ships As Collection, _
                    Optional ByVal OnlyProducingFabrics As Boolean = True)
    Dim currBalanceItem As user_balance_item = Nothing
    Dim BalanceFound As Boolean = False

    Dim tmpList As Collection = Nothing

    Dim tmpWare As xr_ware = Nothing

    If mStations Is Nothing Then Exit Sub
    For Each currStation As user_station In mStations
        If currStation.Used = True Then
            Dim ExtractionStationData As Collection = Nothing
            Dim ProcessingStationData As Collection = Nothing
            Dim ResidenceStationData As Collection = Nothing
            Dim TransportStationData As Collection = Nothing

            currStation.Balances(Time, ExtractionStationData, ProcessingStationData, ResidenceStationData, TransportStationData, OnlyProducingFabrics)

            ' Each of the four station lists is assigned to tmpList in turn, so the merge code
            ' below serves all four.
            For currListIndex As Integer = 1 To 4
                Select Case currListIndex
                    Case 1 : tmpList = ExtractionStationData
                    Case 2 : tmpList = ProcessingStationData
                    Case 3 : tmpList = ResidenceStationData
                    Case 4 : tmpList = TransportStationData
                End Select

                If tmpList IsNot Nothing Then
                    For Each currItem As user_balance_item In tmpList
                        ' The group is read from the xr.Wares entry for the item's ware id.
                        tmpWare = xr.Wares(currItem.Ware.Id)

                        ' Only the collection for the ware's group is searched; on a hit,
                        ' currBalanceItem is left on the existing entry.
                        BalanceFound = False
                        Select Case tmpWare.Group
                            Case xr_ware.WareTypes.Economy
                                If Economies IsNot Nothing Then
                                    For Each currBalanceItem In Economies
                                        If currBalanceItem.Ware.Id = currItem.Ware.Id Then
                                            BalanceFound = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            Case xr_ware.WareTypes.Weapon
                                If Weapons IsNot Nothing Then
                                    For Each currBalanceItem In Weapons
                                        If currBalanceItem.Ware.Id = currItem.Ware.Id Then
                                            BalanceFound = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            Case xr_ware.WareTypes.Drone
                                If Drones IsNot Nothing Then
                                    For Each currBalanceItem In Drones
                                        If currBalanceItem.Ware.Id = currItem.Ware.Id Then
                                            BalanceFound = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            Case xr_ware.WareTypes.Ship
                                If Ships IsNot Nothing Then
                                    For Each currBalanceItem In Ships
                                        If currBalanceItem.Ware.Id = currItem.Ware.Id Then
                                            BalanceFound = True
                                            Exit For
                                        End If
                                    Next
                                End If
                        End Select

                        ' A missing ware gets a zeroed item stamped with Time, added under its
                        ' ware id and read back by that key, so the additions below apply to new
                        ' and existing items alike.
                        If BalanceFound = False Then
                            Select Case tmpWare.Group
                                Case xr_ware.WareTypes.Economy
                                    If Economies Is Nothing Then Economies = New Collection
                                    Economies.Add(New user_balance_item With {.Ware = currItem.Ware, .Time = Time}, currItem.Ware.Id)
                                    currBalanceItem = Economies(currItem.Ware.Id)

                                Case xr_ware.WareTypes.Weapon
                                    If Weapons Is Nothing Then Weapons = New Collection
                                    Weapons.Add(New user_balance_item With {.Ware = currItem.Ware, .Time = Time}, currItem.Ware.Id)
                                    currBalanceItem = Weapons(currItem.Ware.Id)

                                Case xr_ware.WareTypes.Drone
                                    If Drones Is Nothing Then Drones = New Collection
                                    Drones.Add(New user_balance_item With {.Ware = currItem.Ware, .Time = Time}, currItem.Ware.Id)
                                    currBalanceItem = Drones(currItem.Ware.Id)

                                Case xr_ware.WareTypes.Ship
                                    If Ships Is Nothing Then Ships = New Collection
                                    Ships.Add(New user_balance_item With {.Ware = currItem.Ware, .Time = Time}, currItem.Ware.Id)
                                    currBalanceItem = Ships(currItem.Ware.Id)
                            End Select
                        End If
                        ' Equal wares from all stations and all four lists accumulate; for
                        ' example, a debit of 2 from extraction and 3 from processing of one ware
                        ' give 5.
                        currBalanceItem.Debit += currItem.Debit
                        currBalanceItem.Credit += currItem.Credit
                    Next
                End If
            Next
        End If
    Next
End Sub

'Listet alle Wasren auf, wenn alle fertig wären (auch die, die irgendwo im Prozess sind, jedoch noch nicht das Ende erreicht haben)
Public Sub Balances_ForNew(ByVal Time As Integer, _
                    ByRef Economies As Collection, _
                    ByRef Weapons As Collection, _
                    ByRef Drones As Collection, _
                    ByRef Ships As Collection, _
                    Optional ByVal OnlyProducingFabrics As Boolean = True)
    ' Same merge as Balances, group by group and keyed by ware id, but each station's four lists
    ' come from Balances_ForNewStages.
    Dim currBalanceItem As user_balance_item = Nothing
    Dim BalanceFound As Boolean = False

    Dim tmpList As Collection = Nothing

    Dim tmpWare As xr_ware = Nothing

    If mStations Is Nothing Then Exit Sub
    For Each currStation As user_station In mStations
        If currStation.Used = True Then
            Dim ExtractionStationData As Collection = Nothing
            Dim ProcessingStationData As Collection = Nothing
            Dim ResidenceStationData As Collection = Nothing
            Dim TransportStationData As Collection = Nothing

            currStation.Balances_ForNewStages(Time, ExtractionStationData, ProcessingStationData, ResidenceStationData, TransportStationData, OnlyProducingFabrics)

            For currListIndex As Integer = 1 To 4
                Select Case currListIndex
                    Case 1 : tmpList = ExtractionStationData
                    Case 2 : tmpList = ProcessingStationData
                    Case 3 : tmpList = ResidenceStationData
                    Case 4 : tmpList = TransportStationData
                End Select

                If tmpList IsNot Nothing Then
                    For Each currItem As user_balance_item In tmpList
                        tmpWare = xr.Wares(currItem.Ware.Id)

                        BalanceFound = False
                        Select Case tmpWare.Group
                            Case xr_ware.WareTypes.Economy
                                If Economies IsNot Nothing Then
                                    For Each currBalanceItem In Economies
                                        If currBalanceItem.Ware.Id = currItem.Ware.Id Then
                                            BalanceFound = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            Case xr_ware.WareTypes.Weapon
                                If Weapons IsNot Nothing Then
                                    For Each currBalanceItem In Weapons
                                        If currBalanceItem.Ware.Id = currItem.Ware.Id Then
                                            BalanceFound = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            Case xr_ware.WareTypes.Drone
                                If Drones IsNot Nothing Then
                                    For Each currBalanceItem In Drones
                                        If currBalanceItem.Ware.Id = currItem.Ware.Id Then
                                            BalanceFound = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            Case xr_ware.WareTypes.Ship
                                If Ships IsNot Nothing Then
                                    For Each currBalanceItem In Ships
                                        If currBalanceItem.Ware.Id = currItem.Ware.Id Then
                                            BalanceFound = True
                                            Exit For
                                        End If
                                    Next
                                End If
                        End Select

                        If BalanceFound = False Then
                            Select Case tmpWare.Group
                                Case xr_ware.WareTypes.Economy
                                    If Economies Is Nothing Then Economies = New Collection
                                    Economies.Add(New user_balance_item With {.Ware = currItem.Ware, .Time = Time}, currItem.Ware.Id)
                                    currBalanceItem = Economies(currItem.Ware.Id)

                                Case xr_ware.WareTypes.Weapon
                                    If Weapons Is Nothing Then Weapons = New Collection
                                    Weapons.Add(New user_balance_item With {.Ware = currItem.Ware, .Time = Time}, currItem.Ware.Id)
                                    currBalanceItem = Weapons(currItem.Ware.Id)

                                Case xr_ware.WareTypes.Drone
                                    If Drones Is Nothing Then Drones = New Collection
                                    Drones.Add(New user_balance_item With {.Ware = currItem.Ware, .Time = Time}, currItem.Ware.Id)
                                    currBalanceItem = Drones(currItem.Ware.Id)

                                Case xr_ware.WareTypes.Ship
                                    If Ships Is Nothing Then Ships = New Collection
                                    Ships.Add(New user_balance_item With {.Ware = currItem.Ware, .Time = Time}, currItem.Ware.Id)
                                    currBalanceItem = Ships(currItem.Ware.Id)
                            End Select
                        End If
                        currBalanceItem.Debit += currItem.Debit
                        currBalanceItem.Credit += currItem.Credit
                    Next
                End If
            Next
        End If
    Next
End Sub
''' <summary>
''' Reading this first runs any pending recalculation, so after InitializeProduction it never
''' returns the old value. The flag selects the producing-only time or the time over all fabrics.
''' </summary>
Public ReadOnly Property ProductionTime(Optional ByVal OnlyProducingFabrics As Boolean = True) As Integer
    Get
        If mNeedRecalculation Then CalculateProductions()
        If OnlyProducingFabrics Then
            Return mProductionTime
        Else
            Return mProductionTimeALL
        End If
    End Get
End Property

''' <summary>
''' Cached results of CalculateProductions; the ALL fields hold the figures over all fabrics. They
''' stay Nothing until the first calculation.
''' </summary>
Private mProductions As Collection
Private mResources As Collection
Private mProductionsALL As Collection
Private mResourcesALL As Collection
''' <summary>
''' Returns the cached collection itself, so later changes to it, including those
''' Calculate_Resources makes, show up in subsequent reads.
''' </summary>
Public Overloads ReadOnly Property [Productions](Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
    Get
        If mNeedRecalculation Then CalculateProductions()
        If OnlyProducingFabrics Then
            Return mProductions
        Else
            Return mProductionsALL
        End If
    End Get
End Property
Public Overloads ReadOnly Property [Resources](Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
    Get
        If mNeedRecalculation Then CalculateProductions()
        If OnlyProducingFabrics Then
            Return mResources
        Else
            Return mResourcesALL
        End If
    End Get
End Property

''' <summary>
''' Only marks the cache stale; the work waits until ProductionTime, Productions or Resources is
''' read.
''' </summary>
Public Sub InitializeProduction()
    mNeedRecalculation = True
End Sub
Public Sub CalculateProductions()
    ' The flag is cleared first because the Calculate_ methods read ProductionTime and
    ' Productions, whose getters would otherwise call CalculateProductions again and recurse.
    mNeedRecalculation = False
    ' Order matters: production time must exist before products are scaled to it, and products
    ' must exist before resources are netted against them. Each step runs once for producing
    ' fabrics only and once over all fabrics.
    Calculate_ProductionTime()
    Calculate_Productions()
    Calculate_Resources()

    Calculate_ProductionTime(False)
    Calculate_Productions(False)
    Calculate_Resources(False)
End Sub
#End Region

''' <summary>
''' Finds the smallest common multiple of the production times of all used stations, so one complex
''' cycle holds a whole number of cycles of each station. Stations reporting 0 are skipped, and if
''' none remain the result is 0.
''' </summary>
Private Sub Calculate_ProductionTime(Optional ByVal OnlyProducingFabrics As Boolean = True)
    Dim newProductionTime As Integer = 0
    Dim newProductionTimeIsSet As Boolean = False
    Dim StationProductionTime As Integer
    For Each Station As user_station In Stations
        If Station.Used = True Then
            StationProductionTime = Station.ProductionTime(OnlyProducingFabrics)
            ' An Integer used as a condition is True when nonzero, so this skips stations with
            ' time 0, which would otherwise divide by zero below.
            If StationProductionTime Then
                If newProductionTimeIsSet = False Then
                    newProductionTime = StationProductionTime
                    newProductionTimeIsSet = True
                Else
                    Dim currLoopCounter As Integer = 0
                    Dim CommonDivisor As Single = 0
                    ' Searches for the smallest multiplier k that makes newProductionTime*k
                    ' divisible by the station time. For 60 and 90: k=1 gives 0.667, k=2 gives
                    ' 1.333 and k=3 gives 2, so the time becomes 180. A third station with 40 then
                    ' needs k=2 (360/40=9), giving 360.
                    Do
                        currLoopCounter += 1
                        CommonDivisor = CSng(newProductionTime * currLoopCounter / StationProductionTime)
                    Loop While CInt(CommonDivisor) <> CommonDivisor
                    newProductionTime = newProductionTime * currLoopCounter
                End If
            End If
        End If
    Next
    If OnlyProducingFabrics Then
        mProductionTime = newProductionTime
    Else
        mProductionTimeALL = newProductionTime
    End If
End Sub

''' <summary>
''' Scales each used station's products to the complex production time, merges them by ware id, then
''' stores them sorted by name. A station making 10 units per 60 in a complex of 180 contributes
''' 10*(180/60)=30; two such stations give one item of 60 with Time 180. The result is Nothing when
''' no station produces anything.
''' </summary>
Private Sub Calculate_Productions(Optional ByVal OnlyProducingFabrics As Boolean = True)
    Dim currProduct As user_product = Nothing
    Dim tmpProduct As user_product = Nothing
    Dim ProductFound As Boolean = False
    Dim tmpProductions As Collection = Nothing
    If mStations Is Nothing Then Exit Sub
    For Each Station As user_station In Stations
        If Station.Used = True Then
            Dim StationProducts As Collection = Station.Productions(OnlyProducingFabrics)
            If StationProducts IsNot Nothing Then
                For Each StationProduct As user_product In StationProducts
                    ProductFound = False
                    If tmpProductions IsNot Nothing Then
                        For Each currProduct In tmpProductions
                            If currProduct.Ware.Id = StationProduct.Ware.Id Then
                                ProductFound = True
                                Exit For
                            End If
                        Next
                    End If

                    ' The recalculation flag is already clear here, so ProductionTime returns the
                    ' value Calculate_ProductionTime just stored for the same filter.
                    Dim tmpAmount As Single = CSng(StationProduct.Amount * (ProductionTime(OnlyProducingFabrics) / StationProduct.Time))
                    If ProductFound = False Then
                        currProduct = New user_product()
                        With currProduct
                            .Amount = tmpAmount
                            .Effect = StationProduct.Effect
                            .Time = ProductionTime(OnlyProducingFabrics)
                            .Ware = StationProduct.Ware
                        End With
                        If tmpProductions Is Nothing Then tmpProductions = New Collection
                        tmpProductions.Add(currProduct, currProduct.Ware.Id)
                    Else
                        ' Fetched by ware id key; this is the same object the search above left in
                        ' currProduct.
                        tmpProduct = tmpProductions.Item(currProduct.Ware.Id)
                        tmpProduct.Amount += tmpAmount
                    End If
                Next
            End If
        End If
    Next

    If tmpProductions IsNot Nothing Then
        ' The list is re-sorted by localized ware name, then ware id, so two products of one
        ' name both stay. The ware Id stays the Collection key.
        Dim tmpProductionList As New SortedList(Of String, user_product)
        For Each tmpProduct In tmpProductions
            tmpProductionList.Add(xr.Get_Lang(tmpProduct.Ware.Name) & vbTab & tmpProduct.Ware.Id, tmpProduct)
        Next
        ' A Collection keeps insertion order, so refilling a new one from the SortedList is what
        ' makes the stored order alphabetical.
        tmpProductions = New Collection
        For Each currPair As KeyValuePair(Of String, user_product) In tmpProductionList
            tmpProductions.Add(currPair.Value, currPair.Value.Ware.Id)
        Next
    End If
    If OnlyProducingFabrics Then
        mProductions = tmpProductions
    Else
        mProductionsALL = tmpProductions
    End If
End Sub

''' <summary>
''' Scales each used station's resources to the complex production time and nets them against the
''' complex's own products, so a ware made inside the complex is listed as a resource only for the
''' part its production does not cover. When there are no stations or no products for the filter,
''' the resource cache is set to Nothing and nothing else happens.
''' </summary>
Private Sub Calculate_Resources(Optional ByVal OnlyProducingFabrics As Boolean = True)
    If mStations Is Nothing Or Productions(OnlyProducingFabrics) Is Nothing Then
        If OnlyProducingFabrics Then mResources = Nothing Else mResourcesALL = Nothing
        Exit Sub
    End If
    Dim currResource As user_product = Nothing
    Dim ResourceFound As Boolean = False
    Dim tmpResources As Collection = Nothing

    Dim CurrProduct As user_product = Nothing

    For Each Station As user_station In Stations
        If Station.Used = True Then
            Dim StationResources As Collection = Station.Resources(OnlyProducingFabrics)
            ' This is the cached productions collection itself, not a copy, so the amount changes
            ' and removals below alter what Productions returns afterwards.
            Dim ComplexProductions As Collection = Productions(OnlyProducingFabrics)
            If StationResources IsNot Nothing Then
                For Each StationResource As user_product In StationResources
                    Dim ProductFound As Boolean = False
                    If ComplexProductions IsNot Nothing Then
                        For Each CurrProduct In ComplexProductions
                            If StationResource.Ware.Id = CurrProduct.Ware.Id Then
                                ProductFound = True
                                Exit For
                            End If
                        Next
                    End If

                    ResourceFound = False
                    If tmpResources IsNot Nothing Then
                        For Each currResource In tmpResources
                            If currResource.Ware.Id = StationResource.Ware.Id Then
                                ResourceFound = True
                                Exit For
                            End If
                        Next
                    End If

                    ' The amount is an Integer, so the scaled value is rounded by CInt, and a
                    ' resource with Time 0 contributes 0. For example, 4 per 60 scaled to 180
                    ' gives 12, and 5 per 120 scaled to 180 gives 7.5, stored as 8.
                    Dim tmpAmount As Integer = 0
                    'Zeitformel oben: ComplexProdTime / StationProdTime = x / StationResource.Time
                    'x = Zeitverhältnis (Komplex/Station) * StationResourceAmount
                    If StationResource.Time <> 0 Then tmpAmount = CInt(StationResource.Amount * (ProductionTime(OnlyProducingFabrics) / StationResource.Time))

                    ' A ware the complex does not produce is added to the resource list, or summed
                    ' into its existing entry there.
                    If ProductFound = False Then
                        If ResourceFound = False Then
                            currResource = New user_product
                            With currResource
                                .Amount = tmpAmount
                                .Effect = 1
                                .Time = ProductionTime(OnlyProducingFabrics)
                                .Ware = StationResource.Ware
                                If .Ware.Id = Nothing Then
                                    .Ware.Id = StationResource.Ware.Id
                                    .Ware.Name = xr.Wares(StationResource.Ware).Name
                                End If
                            End With
                            If tmpResources Is Nothing Then tmpResources = New Collection
                            tmpResources.Add(currResource, currResource.Ware.Id)
                        Else
                            currResource.Amount += tmpAmount
                        End If
                    Else
                        ' If adding tmpAmount leaves the product at zero or above, the product
                        ' absorbs it and any resource entry already collected for that ware is
                        ' dropped. Otherwise the remaining sum becomes, or is added to, the
                        ' resource entry, and the product is removed from the productions; for
                        ' example, a product of 30 with tmpAmount -40 gives a resource of -10 and
                        ' no product. Later stations' amounts of that ware then take the
                        ' not-produced path.
                        If CurrProduct.Amount + tmpAmount >= 0 Then
                            CurrProduct.Amount += tmpAmount
                            If ResourceFound = True Then tmpResources.Remove(StationResource.Ware.Id)
                        Else
                            If ResourceFound = False Then
                                currResource = New user_product
                                With currResource
                                    .Amount = tmpAmount + CurrProduct.Amount
                                    .Effect = 1
                                    .Time = ProductionTime(OnlyProducingFabrics)
                                    .Ware = StationResource.Ware
                                    If .Ware.Id = Nothing Then
                                        .Ware.Id = StationResource.Ware.Id
                                        .Ware.Name = xr.Wares(StationResource.Ware).Name
                                    End If
                                End With
                                If tmpResources Is Nothing Then tmpResources = New Collection
                                tmpResources.Add(currResource, currResource.Ware.Id)
                            Else
                                currResource.Amount += (tmpAmount + CurrProduct.Amount)
                            End If

                            If ProductFound = True Then
                                Productions(OnlyProducingFabrics).Remove(CurrProduct.Ware.Id)
                            End If
                        End If
                    End If
                Next
            End If
        End If
    Next

    If tmpResources IsNot Nothing Then
        ' This uses the same sorting as for products.
        Dim tmpResourcesList As New SortedList(Of String, user_product)
        For Each currResource In tmpResources
            tmpResourcesList.Add(xr.Get_Lang(currResource.Ware.Name) & vbTab & currResource.Ware.Id, currResource)
        Next
        tmpResources = New Collection
        For Each currPair As KeyValuePair(Of String, user_product) In tmpResourcesList
            tmpResources.Add(currPair.Value, currPair.Value.Ware.Id)
        Next
    End If

    ' The sorted result replaces the cache for the selected filter; the other filter's cache is
    ' untouched.
    If OnlyProducingFabrics Then
        mResources = tmpResources
    Else
        mResourcesALL = tmpResources
    End If
End Sub
End Class
