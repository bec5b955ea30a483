' Turns the static game data reachable through xr (builders' stations, NPC stations, wares,
' specialists) into editable user_station objects and computes what a station component produces,
' consumes, needs to build and needs to upgrade. Station_GetById finds the template, Station_New
' copies it into a user_station tree of specialists, sequences and stages, and Station_ApplyChange
' copies edited settings from one such station back onto another before the owning complex
' recomputes production. Component_Products works out efficiency-adjusted output, which
' Component_Resources converts into merged, negative resource needs. The component lists are
' returned in order of localized ware name and keyed by ware id, and module-level fields hold the
' price and time selections.
Partial Module user
    ''' <summary>
    ''' Provide a access to all static elements of the game, the galaxy and so one
    ''' </summary>
    ''' <remarks></remarks>
    Public Const relationEnemyForPlayer = -10
    Public Const relationEnemyForTrader = -10
    Private usedSpecialists As Collection = Nothing
    ''' <summary>
    ''' Module-level settings start at hour-based production time and average prices for every price
    ''' category; as module fields they are shared by all callers for the whole run.
    ''' </summary>
    Public UsedProductionTime As UsingProductionTime = UsingProductionTime.Hour
    Public UsedProductPrice As ProductPrices = ProductPrices.Average
    Public UsedPrimaryResourcesPrice As ProductPrices = ProductPrices.Average
    Public UsedSecondaryResourcesPrice As ProductPrices = ProductPrices.Average
    Public UsedBuildResourcesPrice As ProductPrices = ProductPrices.Average
    Public UsedUpgradesPrice As ProductPrices = ProductPrices.Average
    ''' <summary>
    ''' Both flag collections start as Nothing, so any code that adds to them must create them
    ''' first.
    ''' </summary>
    Public BuildResourcesFlags As Collection = Nothing
    Public UpgradesFlags As Collection = Nothing
    Public Building_ForNew As Boolean = False
    Public CancelOperation As Boolean = False
    ''' <summary>
    ''' Unlike the flag collections, the player modifiers object is created when the module is first
    ''' used, so it is never Nothing unless reassigned.
    ''' </summary>
    Public PlayerModifiers As New user_modifiers

    ''' <summary>
    ''' Return a station object from its name
    ''' </summary>
    ''' <param name="StationId">The name of the station</param>
    ''' <returns>MetaStation, the static station object</returns>
    ''' <remarks></remarks>
    Public Function Station_GetById(StationId As String) As xr_station
        ' Stays Nothing when no builder or NPC station carries the id, so callers must test the
        ' result.
        Dim ReturnedStation As xr_station = Nothing

        ' Builder stations are searched before NPC stations. Exit For leaves only the inner loop,
        ' so the outer loop moves on to the next builder and a later builder with the same id
        ' replaces the earlier match.
        For Each Faction As xr_builder In xr.Builders
            For Each FactionStation As xr_station In Faction.Buildmodule.Stations
                If FactionStation.Id = StationId Then
                    ReturnedStation = FactionStation
                    Exit For
                End If
            Next
        Next

        ' NPC stations are only searched when no builder station matched and the NPC list has been
        ' loaded; both operands are safe to evaluate even though And does not short-circuit.
        If IsNothing(ReturnedStation) And Not IsNothing(xr.NPC_Stations) Then
            For Each StationOnGalaxy As xr_station In xr.NPC_Stations
                If StationOnGalaxy.Id = StationId Then
                    ReturnedStation = StationOnGalaxy
                    ' The jump ends the search at the first NPC station with the id.
                    GoTo NextStep2
                End If
            Next
        End If
NextStep2:
        Return ReturnedStation
    End Function

    ''' <summary>
    ''' Create an user_station object from its name
    ''' </summary>
    ''' <param name="StationId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Station_New(StationId As String) As user_station
        Dim Station As xr_station = Nothing
        Dim NewStation As user_station = Nothing

        ' An unknown id gives Nothing here, which is passed on to the caller without building
        ' anything.
        Station = Station_GetById(StationId)
        If IsNothing(Station) Then
            Return Nothing
        Else
            NewStation = New user_station
            With NewStation
                .Id = Station.Id
                .Name = xr.Get_Lang(Station.Name)

                ' Each template specialist becomes an unused user_specialist that points back to
                ' the new station. It is keyed by its id, so a template listing the same
                ' specialist id twice makes Collection.Add raise.
                For Each SourceSpecialist As xr_specialist In Station.Specialists
                    Dim NewSpecialist As New user_specialist
                    NewSpecialist.Id = SourceSpecialist.Id
                    NewSpecialist.Used = False
                    NewSpecialist.Station = NewStation

                    .Specialists.Add(NewSpecialist, NewSpecialist.Id)
                Next

                ' Sequences are keyed by their id and stages by their index. Station_ApplyChange
                ' later uses these keys to find matching stages in another station.
                For Each SourceSequence As xr_sequence In Station.Sequences
                    Dim NewSequence As New user_sequence
                    NewSequence.Id = SourceSequence.Id
                    NewSequence.Station = NewStation
                    .Sequences.Add(NewSequence, NewSequence.Id)

                    For Each SourceStage As xr_stage In SourceSequence.Stages
                        Dim NewStage As New user_stage
                        With NewStage
                            .Index = SourceStage.Id
                            .Sequence = NewSequence

                            For Each SourceComponent As xr_component In SourceStage.Components
                                NewStage.AddComponent(SourceComponent)
                            Next

                            NewSequence.Stages.Add(NewStage, NewStage.Index)
                            ' Only stage 1 of sequence "A" starts in use; every other stage of a
                            ' new station starts unused.
                            If NewStage.Index = 1 And NewSequence.Id = "A" Then
                                .Used = True
                            Else
                                .Used = False
                            End If

                            ' Initialization runs bottom-up: each stage once its components and
                            ' Used flag are set, each sequence once all its stages exist (107),
                            ' and the station last (110).
                            .Initialize()
                        End With
                    Next

                    NewSequence.Initialize()
                Next

                .Initialize()
                ' A new station is not attached to a complex. Station_ApplyChange dereferences
                ' Complex, so a station must be placed in a complex before it can receive changes.
                .Complex = Nothing
            End With

            Return NewStation
        End If
    End Function

    ''' <summary>
    ''' Set the targetted parameters of Station with those of SourceStation
    ''' </summary>
    ''' <param name="Station"></param>
    ''' <param name="SourceStation"></param>
    ''' <remarks></remarks>
    Public Sub Station_ApplyChange(Station As user_station, SourceStation As user_station)
        Dim Stage As user_stage
        ' Does nothing unless both stations are given.
        If Not (IsNothing(Station) Or IsNothing(SourceStation)) Then
            ' Source specialists are looked up by this station's specialist ids, so both stations
            ' must hold the same set of ids or the Collection indexer raises. Skills are copied in
            ' every case; Used is only written when it differs.
            For Each Specialist As user_specialist In Station.Specialists
                ' Si le specialist est utilisé/non utilisé dans le modèle et que ce n'est pas le comportement de la station
                ' alors on change son comportement
                If Specialist.Used <> SourceStation.Specialists(Specialist.Id).Used Then
                    Specialist.Used = SourceStation.Specialists(Specialist.Id).Used
                End If
                Specialist.Skills = SourceStation.Specialists(Specialist.Id).skills
            Next

            Station.Prices = SourceStation.Prices

            ' The flags are rebuilt as new objects, so the station does not share flag instances
            ' with the source. When the source has no flags, the station keeps the ones it had.
            If Not SourceStation.SecondaryResourcesFlags Is Nothing Then
                Station.SecondaryResourcesFlags = New Collection
                For Each SourceAlternativeFlag As user_secondaryresource_flag In SourceStation.SecondaryResourcesFlags
                    Station.SecondaryResourcesFlags.Add(New user_secondaryresource_flag With {.Id = SourceAlternativeFlag.Id,
                                                                                              .Used = SourceAlternativeFlag.Used,
                                                                                              .Initialized = SourceAlternativeFlag.Initialized})
                Next
            End If

            ' Matching source stages are found through the source station's default indexer by
            ' sequence id and then stage index, so both stations must have been built from the
            ' same template.
            For Each Sequence As user_sequence In Station.Sequences
                For Each Stage In Sequence.Stages
                    ' The stage is detached from its sequence while its fabrics, storages and
                    ' modules are replaced, and reattached at 162 just before Initialize(True)
                    ' runs.
                    Stage.Sequence = Nothing
                    Stage.Fabrics = SourceStation(Sequence.Id)(Stage.Index).Fabrics
                    Stage.Storages = SourceStation(Sequence.Id)(Stage.Index).Storages
                    Stage.Modules = SourceStation(Sequence.Id)(Stage.Index).Modules

                    ' When a stage is switched on, both it and its source stage are marked built.
                    ' Switching a stage off leaves Builded unchanged.
                    If Stage.Used <> SourceStation(Sequence.Id)(Stage.Index).Used Then
                        Stage.Used = SourceStation(Sequence.Id)(Stage.Index).Used
                        ' relative to e777d1c84aafc that seems a double registration
                        If Stage.Used Then
                            Stage.Builded = True
                            SourceStation(Sequence.Id)(Stage.Index).Builded = True
                        End If
                    End If
                    Stage.Sequence = Sequence
                    Stage.Initialize(True)

                Next

                ' Each sequence is reinitialized only after all of its stages have been updated.
                Sequence.Initialize(True)
            Next

            ' The target is flagged changed and the source clean. The complex then recomputes
            ' production, so Station.Complex must not be Nothing here.
            Station.HasChanged = True
            SourceStation.HasChanged = False
            Station.Complex.InitializeProduction()
            Station.Complex.IsChanged = True
        End If
    End Sub

    Public Function Component_Products(Station As user_station, Component As xr_component) As Collection
        ' With no component the function falls through and returns Nothing; it also returns
        ' Nothing when the component's connected fabric is missing (192).
        If Not IsNothing(Component) Then
            Dim Products As Collection = Nothing
            Dim Product As user_product = Nothing
            Dim GroupId As String = Nothing
            Dim GroupTime As Integer = 0
            Dim GroupEfficency As Single = 0.0F

            With Station
                Dim Connection As user_fabric = Station.Fabric(Component.Connection)
                If Not Connection Is Nothing Then
                    ' A fabric whose hull is smaller than the component needs starts the group
                    ' efficiency below zero: hull 50 against 100 gives 50/100 - 1 = -0.5.
                    If Connection.Hull < Component.Hull Then
                        GroupEfficency = Connection.Hull / Component.Hull - 1.0F
                    End If
                Else
                    Return Nothing
                End If

                ' Adds the positive efficiency of every component in the same stage, this one
                ' included, as long as its module in this station's matching stage is not wrecked.
                For Each MyComponent As xr_component In Component.Stage.Components
                    If MyComponent.Efficiency > 0.0F Then
                        If Not Station(Component.Stage.Sequence.Id)(Component.Stage.Id).GetModule(MyComponent.Connection).Wrecked Then
                            GroupEfficency += MyComponent.Efficiency
                        End If
                    End If
                Next

                Dim ProductionCount As Integer = Component.Productions.Count
                ' With several productions, each product reports the summed time of all of them.
                ' Productions of 60 and 120 seconds both report 180. A single production keeps its
                ' own time, because Len of the unset GroupId is 0 (217).
                If ProductionCount > 1 Then
                    GroupId = "group_" & Component.Id
                    For Each MyProduction As xr_ware_production In Component.Productions
                        GroupTime += MyProduction.Time()
                    Next
                End If

                For Each Production As xr_ware_production In Component.Productions
                    Dim ProductAmount As Integer = Production.Amount
                    Dim ProductTime As Integer = 0
                    Dim ProductSpecialist As String = xr.Wares(Production.Id).Specialist
                    ' Effects multiply onto 1 plus the group efficiency. With group -0.3, one
                    ' specialist effect of 0.5 and a SkillsFactor of 0.4, the final value is 0.7 ×
                    ' 1.2 = 0.84.
                    Dim FinalEfficency As Single = 1.0F + GroupEfficency

                    If Len(GroupId) = 0 Then
                        ProductTime = Production.Time
                    Else
                        ProductTime = GroupTime
                    End If

                    For Each ProductionEffect As xr_ware_effect In Production.Effects
                        Select Case ProductionEffect.Type

                            ' The specialist is the one named by the ware's own Specialist field,
                            ' and it only counts when the station has it and it is in use.
                            Case "specialist"
                                If Len(ProductSpecialist) > 0 Then
                                    Dim Specialist As user_specialist = Station.Specialist(ProductSpecialist)
                                    If Not Specialist Is Nothing Then
                                        If Specialist.Used Then
                                            FinalEfficency *= 1.0F + ProductionEffect.Product * Specialist.SkillsFactor
                                        End If
                                    End If
                                End If

                            ' Uses only the first entry of the sunlight specialist's Effects
                            ' collection, which is 1-based. An empty collection leaves the
                            ' efficiency unchanged.
                            Case "sunlight"
                                Dim Specialist As user_specialist = Station.Specialist("sunlight")

                                If Not Specialist Is Nothing Then
                                    If Specialist.Used Then
                                        If Specialist.Effects.Count > 0 Then
                                            FinalEfficency *= 1.0F + Specialist.Effects.Item(1)
                                        End If
                                    End If
                                End If

                            ' Applies only to productions that list secondary resources; the
                            ' factor comes from Secondary_GetEffect for this production.
                            Case "secondaryresource"
                                If Production.Secondary.Count > 0 Then
                                    Dim Specialist As user_specialist
                                    Specialist = Station.Specialist("secondaryresource")
                                    If Not Specialist Is Nothing Then
                                        If Specialist.Used Then
                                            FinalEfficency *= 1.0F + Secondary_GetEffect(Component, Station, Production.Id)
                                        End If
                                    End If
                                End If

                            ' Any other effect type is matched to a specialist with that name.
                            ' Without loaded skills, the raw effect is applied unscaled.
                            Case Else
                                ' It seems the else case should be used (Dec-17 2016)
                                Dim Specialist As user_specialist = Station.Specialist(ProductionEffect.Type)
                                If Not Specialist Is Nothing Then
                                    If Specialist.Used Then
                                        ' The test is there for it seems that effects haven't been loaded
                                        If Not Specialist.Skills Is Nothing Then
                                            FinalEfficency *= 1.0F + ProductionEffect.Product * Specialist.SkillsFactor
                                        Else
                                            FinalEfficency *= 1.0F + ProductionEffect.Product
                                        End If
                                    End If
                                End If

                        End Select
                    Next

                    ' Rounding to five decimals before the conversions keeps floating-point noise
                    ' out of the results. 0.84 gives Effect 84 through CInt, and an amount of 100
                    ' becomes 84 through Fix, which truncates toward zero.
                    FinalEfficency = Math.Round(FinalEfficency, 5)

                    Product = New user_product
                    Product.Effect = CInt(FinalEfficency * 100)
                    Product.Amount = Fix(ProductAmount * FinalEfficency)
                    Product.Ware = Production
                    Product.Time = ProductTime

                    If Products Is Nothing Then Products = New Collection
                    ' Products are keyed by production id, so two productions with the same id
                    ' would make Add raise.
                    Products.Add(Product, Production.Id)
                Next
            End With

            ' Products are re-ordered by localized ware name. A repeated name is stored under a
            ' numbered suffix: the second "X" becomes "X_1" and a third becomes "X_2".
            If Not Products Is Nothing Then
                Dim SortedProducts As New SortedList(Of String, user_product)
                For Each Product In Products
                    Dim WareName As String = xr.Get_Lang(Product.Ware.Name)
                    If Not SortedProducts.ContainsKey(WareName) Then
                        SortedProducts.Add(WareName, Product)
                    Else
                        Dim Pos = 1
                        Dim PosName = WareName
                        Do
                            PosName = WareName & "_" & Pos
                            Pos += 1
                        Loop While SortedProducts.ContainsKey(PosName)
                        WareName = PosName
                        SortedProducts.Add(WareName, Product)
                    End If
                Next

                ' The rebuilt collection keeps name order and is keyed again by production id, so
                ' callers can both iterate sorted and look up by id.
                Products = New Collection
                For Each SortedProduct As KeyValuePair(Of String, user_product) In SortedProducts
                    Products.Add(SortedProduct.Value, SortedProduct.Value.Ware.Id)
                Next
            End If

            Return Products
        End If
    End Function

    Public Function Component_Resources(Station As user_station, Component As xr_component, TargetResources As String, Optional SelectedProduct As user_product = Nothing) As Collection
        Dim Resources As New Collection
        Dim ResourcesByType As Collection = Nothing
        Dim Product As user_product = Nothing
        Dim ComponentProduct As user_product = Nothing
        Dim Resource As user_product = Nothing
        Dim Products As Collection

        ' Either every product of the component or only the selected one is expanded into
        ' resources.
        If IsNothing(SelectedProduct) Then
            Products = Component_Products(Station, Component)
        Else
            Products = New Collection
            Products.Add(SelectedProduct)
        End If

        For Each ComponentProduct In Products
            ' Any target other than "primary" or "secondary" returns Nothing at once, discarding
            ' resources already gathered.
            If TargetResources = "primary" Then
                ResourcesByType = ComponentProduct.Ware.Primary
            ElseIf TargetResources = "secondary" Then
                ResourcesByType = ComponentProduct.Ware.Secondary
            Else
                Return Nothing
            End If

            For Each Required As xr_ware_resource In ResourcesByType
                Dim Found As Boolean = False

                ' A ware already listed is merged instead of added again, found by a linear search
                ' on ware id.
                For Each Resource In Resources
                    If Resource.Ware.Id = Required.Ware Then
                        Product = Resource
                        Found = True
                        Exit For
                    End If
                Next

                ' Required amounts are negated, so resources are returned as consumption, unlike
                ' the positive build and upgrade amounts.
                Dim RequiredAmount As Integer = Required.Amount * -1

                If Not Found Then
                    Product = New user_product
                    With Product
                        .Amount = RequiredAmount
                        .Time = ComponentProduct.Time
                        .Effect = ComponentProduct.Effect
                        ' The resource takes the required ware's production for the same method as
                        ' the product. When that production has no id, the id and name of the
                        ' required ware are written onto it.
                        .Ware = xr.Wares(Required.Ware).Productions(ComponentProduct.Ware.Method)
                        If .Ware.Id = Nothing Then
                            .Ware.Id = Required.Ware
                            .Ware.Name = xr.Wares(Required.Ware).Name
                        End If
                    End With

                    Resources.Add(Product, Required.Ware)
                Else
                    ' If product is based on the same production time as the stored resource
                    If ComponentProduct.Time = Product.Time Then
                        Product.Amount += RequiredAmount
                    Else
                        ' A resource that was first stored with a different cycle time gets the
                        ' new amount scaled to that time: stored 180 seconds, product 60 seconds
                        ' and a requirement of 5 adds -5 × 3 = -15.
                        Product.Amount += RequiredAmount * (Product.Time / ComponentProduct.Time)
                    End If
                End If
            Next
        Next

        ' Resources is created at the start and is never Nothing here, so the sort always runs and
        ' an empty collection is returned when nothing is required.
        If Not IsNothing(Resources) Then
            Dim ToSortList As New SortedList(Of String, user_product)
            For Each Resource In Resources
                ' The ware id after the localized name keeps two wares of one name apart.
                ToSortList.Add(xr.Get_Lang(Resource.Ware.Name) & vbTab & Resource.Ware.Id, Resource)
            Next
            ' Re-keyed by ware id after sorting, so lookups by id still work on the ordered
            ' result.
            Resources = New Collection
            For Each Sorted As KeyValuePair(Of String, user_product) In ToSortList
                Resources.Add(Sorted.Value, Sorted.Value.Ware.Id)
            Next
        End If

        Return Resources
    End Function

    ''' <summary>
    ''' Return the list of ware for building the stage
    ''' </summary>
    ''' <param name="Station"></param>
    ''' <param name="Component"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Component_BuildResources(Station As user_station, Component As xr_component) As Collection
        Dim Resources As Collection = Nothing
        Dim Resource As user_resource = Nothing

        ' Build costs come only from the component resource's "default" production, and only when
        ' that resource has at least one production.
        If Component.Resource.Productions.Count > 0 Then
            If Not IsNothing(Component.Resource("default").primary) Then
                For Each Underlying As xr_ware_resource In Component.Resource("default").Primary
                    ' Zero amounts are skipped. Wares are keyed by id, so the same ware listed
                    ' twice would make Add raise.
                    If Underlying.Amount <> 0 Then
                        Resource = New user_resource
                        Resource.Amount = Underlying.Amount
                        Resource.Ware = xr.Wares(Underlying.Ware)

                        If IsNothing(Resources) Then Resources = New Collection
                        Resources.Add(Resource, Resource.Ware.Id)
                    End If
                Next
            End If
        End If

        ' Returns Nothing when no build cost was found; otherwise the resources are ordered by
        ' localized name and keyed by ware id.
        If Not IsNothing(Resources) Then
            Dim ToSortList As New SortedList(Of String, user_resource)
            For Each Resource In Resources
                ToSortList.Add(xr.Get_Lang(Resource.Ware.Name) & vbTab & Resource.Ware.Id, Resource)
            Next
            Resources = New Collection
            For Each Sorted As KeyValuePair(Of String, user_resource) In ToSortList
                Resources.Add(Sorted.Value, Sorted.Value.Ware.Id)
            Next
        End If

        Return Resources
    End Function

    ''' <summary>
    ''' Return the list of ware for upgrading the stage
    ''' </summary>
    ''' <param name="Station"></param>
    ''' <param name="Component"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Component_Upgrades(Station As user_station, Component As xr_component) As Collection
        Dim Resources As Collection = Nothing
        Dim Resource As user_resource = Nothing
        Dim Found As Boolean = False

        If Not IsNothing(Component.Upgrades) Then
            ' Upgrade entries for the same ware are summed: amounts of 10 and 5 for one ware give
            ' one resource of 15.
            For Each Underlying As xr_ware_resource In Component.Upgrades
                If Underlying.Amount <> 0 Then
                    Found = False

                    If Not IsNothing(Resources) Then
                        For Each Resource In Resources
                            If Resource.Ware.Id = Underlying.Ware Then
                                Found = True
                                ' The jump ends the search with Resource still pointing at the
                                ' matching entry.
                                GoTo NextStep
                            End If
                        Next
                    End If
NextStep:
                    If Not Found Then
                        Resource = New user_resource
                        Resource.Amount = Underlying.Amount
                        Resource.Ware = xr.Wares(Underlying.Ware)

                        If IsNothing(Resources) Then Resources = New Collection
                        Resources.Add(Resource, Resource.Ware.Id)
                    Else
                        ' The existing entry is updated through a lookup by ware id. Returns
                        ' Nothing when no non-zero upgrade exists.
                        Resources.Item(Resource.Ware.Id).amount += Underlying.Amount
                    End If
                End If
            Next
        End If

        If Not IsNothing(Resources) Then
            Dim ToSortList As New SortedList(Of String, user_resource)
            For Each Resource In Resources
                ToSortList.Add(xr.Get_Lang(Resource.Ware.Name) & vbTab & Resource.Ware.Id, Resource)
            Next
            Resources = New Collection
            For Each Sorted As KeyValuePair(Of String, user_resource) In ToSortList
                Resources.Add(Sorted.Value, Sorted.Value.Ware.Id)
            Next
        End If

        Return Resources
    End Function

    Function FormatTime(TimeInSecond As Integer) As String
        Dim Formatted As String = ""
        Dim Time As Single
        Dim Remainder As Single

        ' Under 60 seconds, only the localized seconds text is used, with %%1 replaced by the
        ' value. Zero and negative inputs also take this branch.
        If TimeInSecond < 60 Then
            Formatted = Formatted & Replace(xr.Localize.Text("[6,12]"), "%%1", TimeInSecond)
        Else
            If TimeInSecond < 3600 Then
                Time = TimeInSecond / 60
                ' A fractional minute count adds the leftover seconds: 125 gives 2 minutes and 5
                ' seconds. An exact 120 gives minutes only.
                If Time <> Math.Truncate(Time) Then
                    Formatted = Replace(xr.Localize.Text("[6,11]"), "%%1", CInt(Math.Truncate(Time)))
                    Remainder = TimeInSecond - (60 * Math.Truncate(Time))
                    Formatted = Formatted & " " & Replace(xr.Localize.Text("[6,12]"), "%%1", CInt(Remainder))
                Else
                    Formatted = Replace(xr.Localize.Text("[6,11]"), "%%1", CInt(Math.Truncate(Time)))
                End If
            Else
                Time = TimeInSecond / 3600

                ' Hours are written first and the rest is formatted recursively, so 3725 gives 1
                ' hour plus FormatTime(125), that is 2 minutes 5 seconds. A remainder of exactly
                ' 60, as in 3660, gives minutes only.
                If Time <> Math.Truncate(Time) Then
                    Formatted = Replace(xr.Localize.Text("[6,10]"), "%%1", CInt(Math.Truncate(Time)))
                    Formatted = Formatted & " " & FormatTime(TimeInSecond - (3600 * Math.Truncate(Time)))
                Else
                    Formatted = Replace(xr.Localize.Text("[6,10]"), "%%1", CInt(Math.Truncate(Time)))
                End If
            End If
        End If

        Return Formatted
    End Function

    Function Specialist_GetEffects(Specialist As user_specialist) As String
        Dim Effects As String = ""
        Dim Effect As Single = 0.0F

        ' Each effect is scaled by the specialist's skills factor and shown as a percentage with
        ' up to two decimals. An effect of 0.15 with a factor of 0.5 gives "7.5%". Entries are
        ' joined by ", ", and the leading space is trimmed.
        If Not IsNothing(Specialist.Effects) Then
            For Each ProductEfficiency As Single In Specialist.Effects
                If Effects <> "" Then Effects &= ","
                Effect = ProductEfficiency * Specialist.SkillsFactor
                Effect = Math.Round(Effect * 100, 2)
                Effects &= " " & Effect & "%"
            Next

            Return Trim(Effects)
        Else
            Return ""
        End If
    End Function

End Module
