Public Class user_station


    ' *************************************************************************************************************
    ' *** mId, mName, mBuildcon and mPosition are used when station is in universe                            ******
    ' *** Every station Should belong to complex (mComplex)                                                   ******
    ' *** MCG process works with stations first (output resources list for close loop)                        ******
    ' *** and after it process complexes                                                                      ******
    ' *************************************************************************************************************

    Private mId As String
    Private mName As String
    ''' <summary>
    ''' Sequences of the station, added under their Id as Clone shows. The string indexer Sequence
    ''' scans it by Id, Exists reads it by the key A, and the production, balance, storage and
    ''' shipyard calculations below all walk it in collection order; most of them return Nothing or
    ''' skip their work when it is Nothing.
    ''' </summary>
    Private mSequences As New Collection
    ''' <summary>
    ''' Specialists of the station, added under their Id. Check_Sunlight_Specialist and the location
    ''' setters look for the exact id sunlight, while the secondaryresource checks go through
    ''' Specialist, which ignores case, or through the collection key.
    ''' </summary>
    Private mSpecialists As New Collection
    ''' <summary>
    ''' Starts True, so a new station counts as used; the Used setter also asks the complex to
    ''' recompute its production.
    ''' </summary>
    Private mUsed As Boolean = True
    ''' <summary>
    ''' Starts False. The Exists setter stores it and, when it is set True, also marks the first
    ''' stage of sequence A as existing.
    ''' </summary>
    Private mExists As Boolean = False
    ''' <summary>
    ''' Owning complex. Used, Initialize and SecondaryUsed notify it, the Complex setter recomputes
    ''' Builded on every stage from it, and HasChangedSpecialists and HasChangedStages compare this
    ''' station against the station the complex holds under mKey.
    ''' </summary>
    Private mComplex As user_complex = Nothing
    ''' <summary>
    ''' Identifies the station inside its complex; a new Guid, so stations created in the same
    ''' millisecond still get different keys.
    ''' </summary>
    Private mKey As String = Guid.NewGuid.ToString
    ''' <summary>
    ''' Build location; while it is set, Zone, Sector, Cluster and Galaxy all come from its Zone.
    ''' The Buildcon setter clears the old location's Station back-reference before storing a new
    ''' one.
    ''' </summary>
    Private mBuildcon As xr_universe_buildcon = Nothing
    ''' <summary>
    ''' Kept as given; no calculation in this class reads it.
    ''' </summary>
    Private mPosition As xr_universe_position
    ''' <summary>
    ''' Common cycle in seconds for producing fabrics. Calculate_ProductionTime sets it to the least
    ''' common multiple of the sequence times, and Calculate_Resources replaces a 0 with the
    ''' cluster's ShipyardTime for a shipyard that has a zone.
    ''' </summary>
    Private mProductionTime As Integer
    ''' <summary>
    ''' Products per common cycle for producing fabrics, keyed by ware id. Calculate_Resources nets
    ''' needs against it in place, reducing or removing entries, and mProductions ends up as this
    ''' very collection.
    ''' </summary>
    Private mProducts As Collection = Nothing
    ''' <summary>
    ''' Primary needs of producing fabrics per common cycle as negative amounts, keyed by ware id,
    ''' with shipyard needs folded in when the station has a zone. A ware the station also makes is
    ''' netted against mProducts instead of being listed.
    ''' </summary>
    Private mPrimary As Collection = Nothing
    ''' <summary>
    ''' Secondary needs of producing fabrics, as negative amounts, holding only wares whose flag
    ''' read True through SecondaryUsed when the list was calculated.
    ''' </summary>
    Private mSecondary As Collection = Nothing
    Private mBalance As Collection = Nothing
    ''' <summary>
    ''' Each ALL field mirrors the field without the suffix above it but covers all fabrics,
    ''' producing or not; InitializeProduction(False) fills them and an OnlyProducingFabrics
    ''' argument of False reads them.
    ''' </summary>
    Private mProductionTimeALL As Integer
    Private mProductsALL As Collection
    Private mPrimaryALL As Collection
    Private mSecondaryALL As Collection
    Private mBalanceALL As Collection
    ''' <summary>
    ''' Backing value of HasChanged.
    ''' </summary>
    Private mChanged As Boolean
    ''' <summary>
    ''' Backing value of IsShipyard. While it is False, Shipyard_Resources returns Nothing, so no
    ''' production list or balance includes buildmodule needs.
    ''' </summary>
    Private mIsShypyard As Boolean = False

    ''' <summary>
    ''' When set, TradeWares asks for trade-station wares by this type and passes Nothing as the
    ''' station id; when Nothing, the lookup uses mId instead.
    ''' </summary>
    Public StationType As String = Nothing
    ''' <summary>
    ''' Initialize sets both refresh flags to True; nothing in this class sets them back to False.
    ''' </summary>
    Public NeedRefreshPage As Boolean = False
    Public NeedRefreshTree As Boolean = False
    ''' <summary>
    ''' Station prices keyed by ware id. Price_Buy and Price_Sell create it on the first positive
    ''' price and set it to Nothing when the last entry is removed, so those setters never leave an
    ''' empty collection behind.
    ''' </summary>
    Public Prices As Collection = Nothing
    ''' <summary>
    ''' Created in the constructor with Station pointing at this station. Balance_Offers and
    ''' Balance_Offers_Groups read its buy and sell lists, and TradeWares reads buy offers by ware
    ''' id to set limits.
    ''' </summary>
    Public Offers As user_offers
    ''' <summary>
    ''' Explicit trade wares, keyed by ware id. AddTrades creates it on first use; when it is
    ''' Nothing, TradeWares derives the list for NPC stations from trade-station data instead, and
    ''' in both cases TradeWares works on copies of the entries.
    ''' </summary>
    Public Trades As Collection  'of xr_tradestation_ware

    ''' <summary>
    ''' Set by Calculate_Productions to the very collection held in mProducts, so both fields see
    ''' the same entries and the same removals.
    ''' </summary>
    Private mProductions As Collection = Nothing                                        ' products nedeed for build resources
    ''' <summary>
    ''' Merged supply list from the parameterless Calculate_Resources: primary and secondary needs,
    ''' summed per ware, that no production covers. TradeWares, IsResource and ProductionExclamation
    ''' read its ALL counterpart.
    ''' </summary>
    Private mResources As Collection = Nothing                                          ' resources that must be suplyed
    ''' <summary>
    ''' All-fabric counterparts of the two fields above, filled by InitializeProduction(False).
    ''' </summary>
    Private mProductionsALL As Collection
    Private mResourcesALL As Collection
    ''' <summary>
    ''' Zone falls back to this field when there is no build location, and TradeWares only derives
    ''' trade wares and sets limits while it is set.
    ''' </summary>
    Private mZone_For_NPC_Station As xr_universe_zone = Nothing                         ' for NPC stations

    ''' <summary>
    ''' Stored only; no member of this class reads or writes it.
    ''' </summary>
    Public Buildanchor As String = Nothing

    ''' <summary>
    ''' Raised last by the Zone_For_NPC_Station and Buildcon setters, after the sunlight specialist
    ''' and HasChanged have been updated.
    ''' </summary>
    Public Event LocationChanged(ByVal Station As user_station)
    ''' <summary>
    ''' Raised from the HasChanged setter with this station as argument, on every assignment.
    ''' </summary>
    Public Event Changed(ByVal Station As user_station)

    ''' <summary>
    ''' Selects stages for shipyard calculations: all of them, only those not yet existing, or only
    ''' existing ones.
    ''' </summary>
    Enum CalculationStages
        ''' <summary>
        ''' ForAllStages is what Calculate_Resources, Balance_New and Balances pass to
        ''' Shipyard_Resources; the ForExistsStages and ForNewStages balance variants pass the other
        ''' two members.
        ''' </summary>
        ForAllStages = 0
        ForNewStages = 1
        ForExistsStates = 2
    End Enum

    ''' <summary>
    ''' Results of ProductionExclamation. The checks run in a fixed order and stop at the first
    ''' problem, so a station with several problems reports only the earliest kind.
    ''' </summary>
    Enum StationProductionExclamation
        None
        ''' <summary>
        ''' Returned before any ware is checked when Zone is Nothing, meaning neither a build
        ''' location nor an NPC zone is set.
        ''' </summary>
        ZoneUndefined
        PrimaryResourcesUnavailable
        SecondaryResourceUnavailable
        ProductNotNeeded
    End Enum

    ''' <summary>
    ''' Copy for editing. MemberwiseClone copies every field by reference; specialists and sequences
    ''' are then cloned and pointed at the copy, and prices and secondary flags are copied.
    ''' Products, resources, Trades and Offers stay shared with the original, and Offers still
    ''' refers to the original station. Key is kept, so the copy matches the station stored under
    ''' that key in its complex.
    ''' </summary>
    Public Function Clone() As user_station
        Dim tmpStation As user_station
        Dim tmpSpecialist As user_specialist
        Dim tmpSequence As user_sequence
        Dim tmpPrice As user_station_price

        ' The shallow copy comes first and the steps below replace the collections that must
        ' belong to the copy; every field not replaced here, including the computed production
        ' lists, still refers to the same objects as this station.
        tmpStation = DirectCast(MemberwiseClone(), user_station)

        ' Assigned through the Specialists property, which replaces the copy's field only; this
        ' station's mSpecialists keeps its own collection and its own members.
        tmpStation.Specialists = New Collection
        For Each tmpSpecialist In mSpecialists
            ' Each specialist is cloned and its Station set to the copy, so code that reaches the
            ' station through a specialist of the copy finds the copy, not this station.
            tmpSpecialist = tmpSpecialist.Clone()
            tmpSpecialist.Station = tmpStation
            ' Added under its Id, the key that the lookup Specialists(Id) in HasChangedSpecialists
            ' relies on when the complex's saved station is compared with an edited copy.
            tmpStation.Specialists.Add(tmpSpecialist, tmpSpecialist.Id)
        Next

        tmpStation.Sequences = New Collection
        For Each tmpSequence In mSequences
            ' Sequences get the same treatment as specialists: cloned, pointed at the copy and
            ' added under Id, the key Exists and HasChangedStages read them by.
            tmpSequence = tmpSequence.Clone()
            tmpSequence.Station = tmpStation
            tmpStation.Sequences.Add(tmpSequence, tmpSequence.Id)
        Next
        ' Prices stays Nothing when the original has none.
        tmpStation.Prices = Nothing
        If Not Prices Is Nothing Then
            For Each tmpPrice In Prices
                ' Each price gets a new object carrying WareId, Buy and Sell, so the Price setters
                ' on the copy do not change this station's entries.
                Dim newPrice As New user_station_price With {
                    .WareId = tmpPrice.WareId,
                    .Buy = tmpPrice.Buy,
                    .Sell = tmpPrice.Sell
                }
                If tmpStation.Prices Is Nothing Then tmpStation.Prices = New Collection
                ' Keyed by WareId, the key the Price setters remove entries by.
                tmpStation.Prices.Add(newPrice, newPrice.WareId)
            Next
        End If
        ' Unlike Prices, the flag collection is always new, even when this station has none, so
        ' SecondaryResourcesFlags of a copy is never Nothing right after cloning.
        tmpStation.SecondaryResourcesFlags = New Collection
        If Not mSecondaryResourceFlags Is Nothing Then
            For Each srf As user_secondaryresource_flag In mSecondaryResourceFlags
                ' New flag objects, so SecondaryUsed on the copy changes Used without affecting
                ' this station's flags.
                Dim newSrf As New user_secondaryresource_flag With {
                    .Id = srf.Id,
                    .Used = srf.Used,
                    .Initialized = srf.Initialized
                }
                ' Added without a key; a later InitializeSecondaryResourcesFlags that finds the
                ' station definition and at least one flag rebuilds the collection keyed by ware
                ' id.
                tmpStation.SecondaryResourcesFlags.Add(newSrf)
            Next
        End If

        Return tmpStation
    End Function

    ''' <summary>
    ''' Order matters: producing-only lists first, then all-fabric lists, then secondary flags, then
    ''' the complex. The production sums read SecondaryUsed before the flags are rebuilt here.
    ''' </summary>
    Public Sub Initialize()
        ' Each call runs the whole chain for one mode, from the sunlight effect through time,
        ' products, resources and productions to the merged supply list, and writes only that
        ' mode's fields.
        InitializeProduction(True)
        InitializeProduction(False)
        ' Flags are rebuilt after both production passes; a flag first seen here starts with Used
        ' False, so its ware joins the secondary lists only on a later Initialize after it has
        ' been switched on.
        InitializeSecondaryResourcesFlags()
        ' Without a complex the station figures are still computed; only the complex refresh is
        ' skipped.
        If Not mComplex Is Nothing Then mComplex.InitializeProduction()
        ' Both refresh flags are raised after every Initialize, whether or not any figure actually
        ' changed.
        NeedRefreshPage = True
        NeedRefreshTree = True
    End Sub

    Sub New()
        ' Each station owns an offers object pointing back to it. Clone does not replace it, so a
        ' copy shares this object and its Station still names the original station.
        Offers = New user_offers With {
            .Station = Me
        }
    End Sub

#Region "Properties General"

    ''' <summary>
    ''' Changed is raised on every assignment, including False and an unchanged value.
    ''' </summary>
    Public Property HasChanged() As Boolean
        Get
            HasChanged = mChanged
        End Get
        Set(ByVal value As Boolean)
            mChanged = value
            ' Handlers run inside the setter after mChanged is stored, so they already read the
            ' new value; assigning True repeatedly raises Changed each time.
            RaiseEvent Changed(Me)
        End Set
    End Property

    ''' <summary>
    ''' Changing Used recomputes the complex's production so its totals follow this station.
    ''' </summary>
    Public Property Used() As Boolean
        Get
            Used = mUsed
        End Get
        Set(ByVal value As Boolean)
            mUsed = value
            ' mUsed is stored before the complex recomputes, so the complex reads the new value;
            ' this station's own lists are not recomputed here.
            If IsNothing(mComplex) = False Then mComplex.InitializeProduction()
        End Set
    End Property

    ''' <summary>
    ''' Marks the station as a shipyard. Shipyard_Resources, and with it every shipyard share in the
    ''' lists and balances, is empty while this is False.
    ''' </summary>
    Public Property IsShipyard() As Boolean
        Get
            Return mIsShypyard
        End Get
        Set(value As Boolean)
            ' Only stored; the production lists take the change on the next Initialize, while the
            ' Balance members read it on each call.
            mIsShypyard = value
        End Set
    End Property

    ''' <summary>
    ''' Station id, also the key for user.Station_GetById in Storages and
    ''' InitializeSecondaryResourcesFlags, and the trade-station lookup id in TradeWares when
    ''' StationType is Nothing.
    ''' </summary>
    Public Property Id() As String
        Get
            Id = mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    ''' <summary>
    ''' Display name; no calculation in this class reads it.
    ''' </summary>
    Public Property Name() As String
        Get
            Name = mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the zone for stations without a build location. The sunlight specialist is recomputed,
    ''' switched on when a zone is given and off when it is cleared, regardless of Buildcon.
    ''' </summary>
    Public Property Zone_For_NPC_Station() As xr_universe_zone
        Get
            Zone_For_NPC_Station = mZone_For_NPC_Station
        End Get
        Set(ByVal value As xr_universe_zone)
            Dim tmpSpecialist As user_specialist

            ' Stored before Check_Sunlight_Specialist runs, because that reads Zone, which falls
            ' back to this field when no build location is set.
            mZone_For_NPC_Station = value
            Check_Sunlight_Specialist()
            ' The on or off choice follows this field alone. Example: clearing the NPC zone while
            ' a build location is set switches sunlight off, even though Zone still returns the
            ' build location's zone and the effect was just computed from it.
            If IsNothing(mZone_For_NPC_Station) = False Then
                For Each tmpSpecialist In mSpecialists
                    If tmpSpecialist.Id = "sunlight" Then tmpSpecialist.Used = True
                Next
            Else
                For Each tmpSpecialist In mSpecialists
                    If tmpSpecialist.Id = "sunlight" Then tmpSpecialist.Used = False
                Next
            End If
            ' HasChanged raises Changed before LocationChanged is raised, so Changed handlers
            ' already see the new zone in place.
            HasChanged = True
            RaiseEvent LocationChanged(Me)
        End Set
    End Property

    ''' <summary>
    ''' Build location. Assigning one releases the previous location, recomputes the sunlight effect
    ''' from the new zone, switches the sunlight specialist on when a location is given and off when
    ''' it is cleared, marks the station changed and raises LocationChanged.
    ''' </summary>
    Public Property Buildcon() As xr_universe_buildcon
        Get
            Buildcon = mBuildcon
        End Get
        Set(ByVal value As xr_universe_buildcon)
            Dim tmpSpecialist As user_specialist

            ' The old build location's back-reference to this station is cleared before it is
            ' replaced.
            If IsNothing(mBuildcon) = False Then
                ' Only the outgoing location is touched; this setter leaves the incoming
                ' location's Station as it finds it.
                mBuildcon.Station = Nothing
            End If
            mBuildcon = value
            ' The sunlight effect reads Zone, so it is recomputed only after mBuildcon has
            ' changed.
            Check_Sunlight_Specialist()
            ' Sunlight is switched on for any build location, even one in a zone with sunlight 1,
            ' whose effect 0.1 * (1 - 1) = 0 changes nothing.
            If IsNothing(mBuildcon) = False Then
                For Each tmpSpecialist In mSpecialists
                    If tmpSpecialist.Id = "sunlight" Then tmpSpecialist.Used = True
                Next
            Else
                For Each tmpSpecialist In mSpecialists
                    If tmpSpecialist.Id = "sunlight" Then tmpSpecialist.Used = False
                Next
            End If
            HasChanged = True
            ' Raised after HasChanged, so LocationChanged handlers see the station already marked
            ' changed and the sunlight effect already recomputed.
            RaiseEvent LocationChanged(Me)
        End Set
    End Property

    ''' <summary>
    ''' Sequence collection. Assigning a new one recomputes nothing; Initialize has to run for the
    ''' production lists to follow the new sequences.
    ''' </summary>
    Public Property Sequences() As Collection
        Get
            Sequences = mSequences
        End Get
        Set(ByVal value As Collection)
            mSequences = value
        End Set
    End Property

    ''' <summary>
    ''' The Id match here is case-sensitive, unlike Specialist.
    ''' </summary>
    Default Public ReadOnly Property Sequence(ByVal Id As String) As user_sequence
        Get
            ' Linear scan in collection order; the first sequence with the given id is returned.
            For Each tmpSequence As user_sequence In mSequences
                If tmpSequence.Id = Id Then
                    Sequence = tmpSequence
                    ' Exit Property returns the value already assigned to Sequence; the Nothing
                    ' below is reached only when no id matched.
                    Exit Property
                End If
            Next
            Sequence = Nothing
        End Get
    End Property

    ''' <summary>
    ''' The index is 1-based, and an index out of range gives Nothing.
    ''' </summary>
    Default Public ReadOnly Property Sequence(ByVal Index As Integer) As user_sequence
        Get
            ' Example: with three sequences, 1 returns the first and 3 the last, while 0 and 4
            ' both return Nothing.
            If Index > 0 And Index <= mSequences.Count Then
                Sequence = mSequences(Index)
            Else
                Sequence = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Specialist collection. Like Sequences, assigning a new one recomputes nothing; the sunlight
    ''' effect follows on the next location change or Initialize.
    ''' </summary>
    Public Property Specialists() As Collection
        Get
            Specialists = mSpecialists
        End Get
        Set(ByVal value As Collection)
            mSpecialists = value
        End Set
    End Property

    ''' <summary>
    ''' The Id match is case-insensitive, and Nothing is returned when no specialist matches.
    ''' </summary>
    Public ReadOnly Property Specialist(ByVal Id As String) As user_specialist
        Get
            Dim tmpSpecialist As user_specialist = Nothing

            For Each tmpSpecialist In mSpecialists
                ' LCase on both sides, so an id stored as Sunlight is found by sunlight; the first
                ' match in collection order is returned.
                If LCase(tmpSpecialist.Id) = LCase(Id) Then
                    Specialist = tmpSpecialist
                    Exit Property
                End If
            Next
            Specialist = Nothing
        End Get
    End Property

    ''' <summary>
    ''' Declared without As, so the property's type is Object holding a Boolean. It is True as soon
    ''' as one specialist has Used set, and False when there are none or the collection is Nothing.
    ''' </summary>
    Public ReadOnly Property HasUsedSpecialists()
        Get
            ' exists specialists used
            If mSpecialists IsNot Nothing Then
                For Each tmpSpecialist As user_specialist In mSpecialists
                    If tmpSpecialist.Used = True Then Return True
                Next
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Stages count as built only while the station belongs to a complex and the stage is used;
    ''' leaving the complex clears the flag on every stage.
    ''' </summary>
    Public Property Complex() As user_complex
        Get
            Complex = mComplex
        End Get
        Set(ByVal value As user_complex)
            Dim tmpSequence As user_sequence
            Dim tmpStage As user_stage

            ' Stored first, because the loop below tests mComplex once for every stage of every
            ' sequence.
            mComplex = value
            For Each tmpSequence In mSequences
                For Each tmpStage In tmpSequence.Stages
                    ' Unused stages are set to False on every assignment, even when the same
                    ' complex is assigned again. Example: with a complex set, a used stage gets
                    ' Builded True and an unused one gets False.
                    If IsNothing(mComplex) = False And tmpStage.Used = True Then
                        tmpStage.Builded = True
                    Else
                        tmpStage.Builded = False
                    End If
                Next
            Next
        End Set
    End Property

    ''' <summary>
    ''' Identifies this station within its complex. Clone keeps it, and HasChangedSpecialists and
    ''' HasChangedStages look the saved station up by it.
    ''' </summary>
    Public Property Key() As String
        Get
            Key = mKey
        End Get
        Set(ByVal value As String)
            ' After a new key, those two properties see whatever the complex returns for the new
            ' key; when that is Nothing they treat the station as new and report True.
            mKey = value
        End Set
    End Property

    ''' <summary>
    ''' Galaxy, Cluster and Sector come only from the build location, so a station with just an NPC
    ''' zone returns Nothing here, while Zone falls back to the NPC zone.
    ''' </summary>
    Public ReadOnly Property Galaxy() As xr_universe_galaxy
        Get
            ' Reads the chain from the build location on every call, so the result follows a later
            ' Buildcon change without any refresh.
            If IsNothing(mBuildcon) = False Then
                Galaxy = mBuildcon.Zone.Sector.Cluster.Galaxy
            Else
                Galaxy = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Cluster of the build location, read through its Zone and Sector; Nothing without a build
    ''' location even when an NPC zone is set.
    ''' </summary>
    Public ReadOnly Property Cluster() As xr_universe_cluster
        Get
            If IsNothing(mBuildcon) = False Then
                Cluster = mBuildcon.Zone.Sector.Cluster
            Else
                Cluster = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sector of the build location; like Cluster and Galaxy it ignores the NPC zone.
    ''' </summary>
    Public ReadOnly Property Sector() As xr_universe_sector
        Get
            If IsNothing(mBuildcon) = False Then
                Sector = mBuildcon.Zone.Sector
            Else
                Sector = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' A build location's zone wins over the NPC zone.
    ''' </summary>
    Public ReadOnly Property Zone() As xr_universe_zone
        Get
            If IsNothing(mBuildcon) = False Then
                Zone = mBuildcon.Zone
                ' for NPC stations
            ElseIf IsNothing(Zone_For_NPC_Station) = False Then
                ' Goes through the Zone_For_NPC_Station property, whose getter returns the same
                ' field without side effects.
                Zone = Zone_For_NPC_Station
            Else
                Zone = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Position of the station, stored and returned as given.
    ''' </summary>
    Public Property Position() As xr_universe_position
        Get
            Position = mPosition
        End Get
        Set(ByVal value As xr_universe_position)
            mPosition = value
        End Set
    End Property

    ''' <summary>
    ''' Setting True marks stage 1 of the sequence keyed A as existing, which needs key A in
    ''' Sequences because Collection.Item raises otherwise. Setting False leaves the stages
    ''' unchanged.
    ''' </summary>
    Public Property Exists() As Boolean
        Get
            Exists = mExists
        End Get
        Set(ByVal value As Boolean)
            mExists = value
            ' AndAlso stops before the lookup when mSequences is Nothing, so a station without
            ' sequences can still be marked as existing.
            If mExists = True AndAlso IsNothing(mSequences) = False Then
                Dim tmpSequence As user_sequence = mSequences.Item("A")
                If IsNothing(tmpSequence.Stages) = False Then
                    ' The stage is reached through the sequence's default indexer with 1, and only
                    ' after the Stages collection was found to be set.
                    tmpSequence(1).Exists = True
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' True when any sequence reports stages that do not exist yet; False when there are no
    ''' sequences.
    ''' </summary>
    Public ReadOnly Property HasNewStages() As Boolean
        Get
            If Not IsNothing(mSequences) Then
                For Each tmpSequence As user_sequence In mSequences
                    ' Stops at the first sequence that reports new stages.
                    If tmpSequence.HasNewStages = True Then Return True
                Next
                Return False
            Else
                Return False
            End If
        End Get
    End Property



    ''' <summary>
    ''' Compares with the station stored in the complex under the same Key. Without a complex the
    ''' result is False; when the complex gives Nothing for that key the station counts as new and
    ''' the result is True.
    ''' </summary>
    Public ReadOnly Property HasChangedSpecialists() As Boolean
        Get
            ' Both must be set: without a complex there is no saved station to compare with, and
            ' the result is False.
            If IsNothing(mComplex) = False And IsNothing(mSpecialists) = False Then
                ' The complex's station under the same Key is the saved state; because Clone keeps
                ' Key, an edited clone compares against the station it was cloned from.
                Dim stationComplex As user_station = mComplex.Station(mKey)
                If IsNothing(stationComplex) = False Then
                    Dim bRet As Boolean = False
                    For Each stationSpecialist As user_specialist In mSpecialists
                        ' The saved station's specialist is found by this specialist's Id as a
                        ' collection key, so both stations must hold the same specialist ids.
                        ' Example: saved sunlight Used False and this one True gives True.
                        If stationSpecialist.Used <> stationComplex.Specialists(stationSpecialist.Id).Used Then
                            bRet = True
                            Exit For
                        End If
                    Next
                    Return bRet
                Else
                    Return True        ' new station
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same comparison as HasChangedSpecialists, done per stage by sequence id and stage index.
    ''' </summary>
    Public ReadOnly Property HasChangedStages() As Boolean
        Get
            ' Same entry tests as HasChangedSpecialists, with sequences in place of specialists.
            If IsNothing(mComplex) = False And IsNothing(mSequences) = False Then
                Dim stationComplex As user_station = mComplex.Station(mKey)
                If IsNothing(stationComplex) = False Then
                    Dim bRet As Boolean = False
                    For Each stationSequence As user_sequence In mSequences
                        For Each stationStage As user_stage In stationSequence.Stages
                            ' The saved station is indexed by sequence id and then by stage index,
                            ' so both stations need the same sequences and the same stages in
                            ' each.
                            If stationStage.Used <> stationComplex.Sequence(stationSequence.Id)(stationStage.Index).Used Then
                                ' Once bRet is True it is never reset, so scanning the remaining
                                ' sequences cannot change the result.
                                bRet = True
                                Exit For
                            End If
                        Next
                    Next
                    Return bRet
                Else
                    Return True        ' new station
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Cargo capacity per cargo-bay type, summed over the components of used stages. Stages are
    ''' looked up in the station definition by sequence id and by stage index as a string.
    ''' </summary>
    Public ReadOnly Property Storages() As Collection
        Get
            ' A new collection on every call, keyed by cargo type; it is empty, not Nothing, when
            ' no used stage has a cargo bay.
            Dim Ret As New Collection
            Dim Founded As Boolean = False
            Dim RetWare As xr_part_cargobay = Nothing
            ' The station definition is fetched by Id; the used stages of this station are mapped
            ' back to it to read their components' parts.
            Dim Station As xr_station = user.Station_GetById(Me.Id)

            For Each tmpSequence As user_sequence In Me.Sequences
                For Each tmpStage As user_stage In tmpSequence.Stages
                    ' Unused stages add no capacity, whether or not they exist.
                    If tmpStage.Used Then
                        ' Example: stage 2 of sequence A is read as Station("A")("2") from the
                        ' definition.
                        For Each cmp As xr_component In Station(tmpSequence.Id)(CStr(tmpStage.Index)).Components
                            For Each tmpPart In cmp.Parts
                                If TypeOf tmpPart Is xr_part_cargobay Then
                                    Founded = False
                                    For Each tmpPartRet As xr_part_cargobay In Ret
                                        ' Matching on Type merges bays from different stages and
                                        ' components. Example: two bays of one type with cargo
                                        ' 5000 and 3000 give a single entry of 8000.
                                        If tmpPartRet.Type = tmpPart.type Then
                                            RetWare = tmpPartRet
                                            Founded = True
                                            Exit For
                                        End If
                                    Next

                                    If Founded = False Then
                                        ' A new part object is filled instead of the definition's
                                        ' part being stored, so the summing below leaves the
                                        ' station definition's parts unchanged.
                                        RetWare = New xr_part_cargobay
                                        RetWare.Cargo = tmpPart.Cargo
                                        RetWare.Type = tmpPart.Type
                                        ' Keyed by type, so there is one entry per cargo type.
                                        Ret.Add(RetWare, RetWare.Type)
                                    Else
                                        RetWare.Cargo = RetWare.Cargo + tmpPart.Cargo
                                    End If
                                End If
                            Next
                        Next
                    End If
                Next
            Next

            Return Ret
        End Get
    End Property

    ''' <summary>
    ''' Build resources of all sequences, summed by ware id and ordered by translated name; Nothing
    ''' when no sequence has any.
    ''' </summary>
    Public Function BuildResources(Optional NewStagesOnly As Boolean = False) As Collection
        Dim tmpResults As Collection
        Dim tmpResult As Collection
        Dim tmpResult2 As user_resource
        Dim tmpSequence As user_sequence
        Dim bFound As Boolean = False

        ' Without sequences the result is Nothing, the same as when no sequence reports any
        ' resource.
        If mSequences Is Nothing Then Return Nothing
        tmpResult = Nothing
        tmpResult2 = Nothing
        For Each tmpSequence In mSequences
            ' NewStagesOnly is passed straight through, so each sequence decides which of its
            ' stages count.
            tmpResults = tmpSequence.BuildResources(False, NewStagesOnly)
            If Not tmpResults Is Nothing Then
                For Each tmpResult3 In tmpResults
                    bFound = False
                    If Not tmpResult Is Nothing Then
                        ' Linear search by ware id; tmpResult2 is left on the match, and the Else
                        ' branch below adds to it.
                        For Each tmpResult2 In tmpResult
                            If tmpResult3.Ware.Id = tmpResult2.Ware.Id Then
                                bFound = True
                                Exit For
                            End If
                        Next
                    End If
                    If bFound = False Then
                        ' A fresh user_resource is made for the first occurrence, so adding later
                        ' amounts never changes the sequence's own entry.
                        tmpResult2 = New user_resource
                        tmpResult2.Amount = tmpResult3.Amount
                        tmpResult2.Ware = tmpResult3.Ware
                        If tmpResult Is Nothing Then tmpResult = New Collection
                        tmpResult.Add(tmpResult2, tmpResult2.Ware.Id)
                    Else
                        ' Example: 100 of a ware from sequence A and 50 from sequence B give one
                        ' entry of 150.
                        tmpResult2.Amount = tmpResult2.Amount + tmpResult3.Amount
                    End If
                Next
            End If
        Next
        If Not tmpResult Is Nothing Then
            Dim chain As New SortedList(Of String, user_resource)
            For Each tmpResult2 In tmpResult
                ' Keyed by the Get_Lang text of the ware name; SortedList.Add raises on a repeated
                ' key, so the wares here must give distinct texts.
                chain.Add(xr.Get_Lang(tmpResult2.Ware.Name), tmpResult2)
            Next
            ' The sorted entries go into a new Collection again keyed by ware id; Collection keeps
            ' insertion order, so it holds the sorted order.
            tmpResult = New Collection
            For Each tmpResultLoop As KeyValuePair(Of String, user_resource) In chain
                tmpResult.Add(tmpResultLoop.Value, tmpResultLoop.Value.Ware.Id)
            Next
        End If
        Return tmpResult
    End Function

    ''' <summary>
    ''' The same merge as BuildResources, for upgrade resources.
    ''' </summary>
    Public Function Upgrades(Optional NewStagesOnly As Boolean = False) As Collection
        Dim tmpResults As Collection
        Dim tmpResult As Collection
        Dim tmpResult2 As user_resource
        Dim tmpSequence As user_sequence
        Dim bFound As Boolean = False

        If mSequences Is Nothing Then Return Nothing
        tmpResult = Nothing
        tmpResult2 = Nothing
        For Each tmpSequence In mSequences
            ' Same merge as BuildResources, reading each sequence's Upgrades with the same
            ' pass-through of NewStagesOnly.
            tmpResults = tmpSequence.Upgrades(False, NewStagesOnly)
            If Not tmpResults Is Nothing Then
                For Each tmpResult3 In tmpResults
                    bFound = False
                    If Not tmpResult Is Nothing Then
                        For Each tmpResult2 In tmpResult
                            If tmpResult3.Ware.Id = tmpResult2.Ware.Id Then
                                bFound = True
                                Exit For
                            End If
                        Next
                    End If
                    If bFound = False Then
                        tmpResult2 = New user_resource
                        tmpResult2.Amount = tmpResult3.Amount
                        tmpResult2.Ware = tmpResult3.Ware
                        If tmpResult Is Nothing Then tmpResult = New Collection
                        tmpResult.Add(tmpResult2, tmpResult2.Ware.Id)
                    Else
                        ' Example: upgrades of 20 and 30 of one ware from two sequences give one
                        ' entry of 50.
                        tmpResult2.Amount = tmpResult2.Amount + tmpResult3.Amount
                    End If
                Next
            End If
        Next
        If Not tmpResult Is Nothing Then
            Dim chain As New SortedList(Of String, user_resource)
            For Each tmpResult2 In tmpResult
                chain.Add(xr.Get_Lang(tmpResult2.Ware.Name), tmpResult2)
            Next
            tmpResult = New Collection
            For Each tmpResultLoop As KeyValuePair(Of String, user_resource) In chain
                tmpResult.Add(tmpResultLoop.Value, tmpResultLoop.Value.Ware.Id)
            Next
        End If
        Return tmpResult
    End Function

    ''' <summary>
    ''' True when any sequence has a radar; ProductionExclamation then checks wares against the
    ''' whole cluster instead of the sector only.
    ''' </summary>
    Public Function HasRadar() As Boolean
        If mSequences IsNot Nothing Then
            For Each tmpSequence As user_sequence In mSequences
                If tmpSequence.HasRadar() = True Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the first problem found, checked in this order: no zone, an unneeded product, a
    ''' missing primary, a missing secondary. With a radar the whole cluster is checked, otherwise
    ''' only the sector, and always for the player race.
    ''' </summary>
    Public Function ProductionExclamation(ByVal CheckReputation As Boolean) As StationProductionExclamation
        ' Zone is checked first because every later test reads Zone.Sector.
        If Zone Is Nothing Then Return StationProductionExclamation.ZoneUndefined
        ' The race is fixed, so CheckReputation is the only caller input that changes the ware
        ' checks below.
        Dim race = "player"
        ' Computed once and reused for every ware check below.
        Dim radar As Boolean = HasRadar()

        ' check if all products are needed
        If mProductsALL IsNot Nothing Then
            ' Uses the all-fabric product list, which is already netted, so a ware the station
            ' consumes in full is no longer tested as a product.
            For Each tmpProduct As user_product In mProductsALL
                ' Only wares with a positive net amount are checked; wares consumed on balance are
                ' not treated as products here.
                If tmpProduct.Amount > 0 Then
                    ' Example: with a radar, a product that nothing in the cluster needs returns
                    ' ProductNotNeeded before any resource is tested.
                    If radar = True And Zone.Sector.Cluster.WareNeeded(tmpProduct.Ware.Id, race, CheckReputation) = False Then Return StationProductionExclamation.ProductNotNeeded
                    If radar = False And Zone.Sector.WareNeeded(tmpProduct.Ware.Id, race, CheckReputation) = False Then Return StationProductionExclamation.ProductNotNeeded
                End If
            Next
        End If

        ' check if adeqate resources exists
        If mResourcesALL IsNot Nothing Then
            ' Primaries are tested only when the merged supply list exists. Example: a station
            ' whose own products cover every need has no supply list and skips both resource
            ' checks.
            If mPrimaryALL IsNot Nothing Then
                For Each tmpProduct As user_product In mPrimaryALL
                    ' The primary list holds only needs not covered by the station's own products,
                    ' so covered wares are not tested for availability.
                    If radar = True And Zone.Sector.Cluster.WareAvailable(tmpProduct.Ware.Id, race, CheckReputation) = False Then Return StationProductionExclamation.PrimaryResourcesUnavailable
                    If radar = False And Zone.Sector.WareAvailable(tmpProduct.Ware.Id, race, CheckReputation) = False Then Return StationProductionExclamation.PrimaryResourcesUnavailable
                Next
            End If

            ' Secondaries are checked only while the secondaryresource specialist is on.
            If mSecondaryALL IsNot Nothing AndAlso Specialist("secondaryresource") IsNot Nothing AndAlso Specialist("secondaryresource").Used Then
                For Each tmpProduct As user_product In mSecondaryALL
                    If radar = True And Zone.Sector.Cluster.WareAvailable(tmpProduct.Ware.Id, race, CheckReputation) = False Then Return StationProductionExclamation.SecondaryResourceUnavailable
                    If radar = False And Zone.Sector.WareAvailable(tmpProduct.Ware.Id, race, CheckReputation) = False Then Return StationProductionExclamation.SecondaryResourceUnavailable
                Next
            End If
        End If

        Return StationProductionExclamation.None
    End Function

    ''' <summary>
    ''' True when any sequence has a fabric; False without sequences.
    ''' </summary>
    Public ReadOnly Property HasFabrics() As Boolean
        Get
            If mSequences IsNot Nothing Then
                For Each tmpSequence As user_sequence In mSequences
                    If tmpSequence.HasFabric = True Then Return True
                Next
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns the first fabric across all sequences and stages whose connection matches, ignoring
    ''' case; Nothing when none does.
    ''' </summary>
    Public ReadOnly Property Fabric(ByVal Connection As String) As user_fabric
        Get
            Dim tmpSequence As user_sequence
            Dim tmpStage As user_stage
            Dim tmpFabric As user_fabric

            ' Walks sequences in collection order, then their stages, then the fabrics of each
            ' stage, so with duplicate connections the earliest one is returned.
            If Not IsNothing(mSequences) Then
                For Each tmpSequence In mSequences
                    If Not IsNothing(tmpSequence.Stages) Then
                        For Each tmpStage In tmpSequence.Stages
                            If tmpStage.HasFabric = True Then
                                For Each tmpFabric In tmpStage.Fabrics
                                    If LCase(tmpFabric.Connection) = LCase(Connection) Then
                                        Fabric = tmpFabric
                                        Exit Property
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the first storage whose connection matches, ignoring case, searched like Fabric.
    ''' </summary>
    Public ReadOnly Property Storage(ByVal Connection As String) As user_storage
        Get
            Dim tmpSequence As user_sequence
            Dim tmpStage As user_stage
            Dim tmpStorage As user_storage

            If Not IsNothing(mSequences) Then
                For Each tmpSequence In mSequences
                    If Not IsNothing(tmpSequence.Stages) Then
                        For Each tmpStage In tmpSequence.Stages
                            ' Only stages reporting storage are searched.
                            If tmpStage.HasStorage = True Then
                                For Each tmpStorage In tmpStage.Storages
                                    If LCase(tmpStorage.Connection) = LCase(Connection) Then
                                        Storage = tmpStorage
                                        Exit Property
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the first module whose connection matches, ignoring case, searched like Fabric.
    ''' </summary>
    Public ReadOnly Property StageModule(ByVal Connection As String) As user_module
        Get
            Dim tmpSequence As user_sequence
            Dim tmpStage As user_stage
            Dim tmpModule As user_module

            If Not IsNothing(mSequences) Then
                For Each tmpSequence In mSequences
                    If Not IsNothing(tmpSequence.Stages) Then
                        For Each tmpStage In tmpSequence.Stages
                            ' Unlike Fabric and Storage, a stage is tested by its Modules being
                            ' set rather than by a Has flag.
                            If Not tmpStage.Modules Is Nothing Then
                                For Each tmpModule In tmpStage.Modules
                                    If LCase(tmpModule.Connection) = LCase(Connection) Then
                                        StageModule = tmpModule
                                        Exit Property
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Drops the stored wares of every storage in every stage.
    ''' </summary>
    Public Sub ClearStorages()
        Dim tmpSequence As user_sequence
        Dim tmpStage As user_stage

        If Not IsNothing(mSequences) Then
            For Each tmpSequence In mSequences
                If Not IsNothing(tmpSequence.Stages) Then
                    For Each tmpStage In tmpSequence.Stages
                        If tmpStage.HasStorage = True Then
                            For Each tmpStorage As user_storage In tmpStage.Storages
                                ' Nothing, not an empty collection, is stored in each storage's
                                ' Wares.
                                tmpStorage.Wares = Nothing
                            Next
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' True when any stage of any sequence reports a stopped fabric; sequences without a stage list
    ''' are skipped.
    ''' </summary>
    Public Function HasStoppedFabrics() As Boolean
        If IsNothing(mSequences) = False Then
            For Each tmpSequence As user_sequence In mSequences
                If tmpSequence.Stages IsNot Nothing Then
                    For Each tmpStage As user_stage In tmpSequence.Stages
                        If tmpStage.HasStoppedFabrics() = True Then Return True
                    Next
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' True when any stage of any sequence reports a fabric that is off; scanned the same way as
    ''' HasStoppedFabrics.
    ''' </summary>
    Public Function HasOffFabrics() As Boolean
        If IsNothing(mSequences) = False Then
            For Each tmpSequence As user_sequence In mSequences
                If tmpSequence.Stages IsNot Nothing Then
                    For Each tmpStage As user_stage In tmpSequence.Stages
                        If tmpStage.HasOffFabrics() = True Then Return True
                    Next
                End If
            Next
        End If
        Return False
    End Function

    Public Function IsSecondaryResource(ByVal Ware As String) As Boolean
        If IsNothing(mSecondary) = True Then Return False

        For Each tmpProduct As user_product In mSecondaryALL
            If tmpProduct.Ware.Id = Ware Then Return True
        Next
        Return False
    End Function

#End Region

#Region "Properties Production (OnlyProducingFabrics determine wich from new collection is a access)"

    ''' <summary>
    ''' True gives the values for producing fabrics only, False the values for all fabrics.
    ''' </summary>
    Public ReadOnly Property ProductionTime(Optional ByVal OnlyProducingFabrics As Boolean = True) As Integer
        Get
            ' After Initialize, ProductionTime() gives the producing-fabric cycle and
            ' ProductionTime(False) the all-fabric one; either is 0 when no sequence has a time,
            ' unless a zoned shipyard took the cluster's ShipyardTime.
            If OnlyProducingFabrics = True Then
                Return mProductionTime
            Else
                Return mProductionTimeALL
            End If
        End Get
    End Property

    Public ReadOnly Property Products(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            If OnlyProducingFabrics = True Then
                ' Returns the stored collection itself, so a caller that changes it changes the
                ' station's own list.
                Return mProducts
            Else
                Return mProductsALL
            End If
        End Get
    End Property

    Public ReadOnly Property Primary(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            If OnlyProducingFabrics = True Then
                Return mPrimary
            Else
                Return mPrimaryALL
            End If
        End Get
    End Property

    Public ReadOnly Property Secondary(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            If OnlyProducingFabrics = True Then
                Return mSecondary
            Else
                Return mSecondaryALL
            End If
        End Get
    End Property

    Public ReadOnly Property Productions(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            If OnlyProducingFabrics = True Then
                ' For the same mode, Productions returns the same collection object as Products.
                Return mProductions
            Else
                Return mProductionsALL
            End If
        End Get
    End Property

    Public ReadOnly Property Resources(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            If OnlyProducingFabrics = True Then
                ' The merged supply list, not the primary list; it is built by the parameterless
                ' Calculate_Resources.
                Return mResources
            Else
                Return mResourcesALL
            End If
        End Get
    End Property

    ''' <summary>
    ''' Order matters: time before products, products before resources because resources net against
    ''' products, and productions and the merged supply list last.
    ''' </summary>
    Private Sub InitializeProduction(Optional ByVal OnlyProducingFabrics As Boolean = True)

        ' Runs first so the sunlight effect matches the current zone before any sequence figure is
        ' read below.
        Check_Sunlight_Specialist()
        Calculate_ProductionTime(OnlyProducingFabrics)
        Calculate_Products(OnlyProducingFabrics)
        ' Primary before secondary: both net against Products in place, and only the primary pass
        ' adds shipyard needs and may replace a 0 production time.
        Calculate_Resources(user.ResourceType.Primary, OnlyProducingFabrics)
        Calculate_Resources(user.ResourceType.Secondary, OnlyProducingFabrics)
        ' Productions takes the Products collection as the two resource passes left it.
        Calculate_Productions(OnlyProducingFabrics)
        ' The overload without a type merges the primary and secondary lists just built into the
        ' supply list for this mode.
        Calculate_Resources(OnlyProducingFabrics)

    End Sub


    ''' <summary>
    ''' Re-initializes every stage that has fabrics.
    ''' </summary>
    Public Sub ForceInits()
        ' Calls Initialize(True) on each stage with fabrics; station totals are not rebuilt here,
        ' so Initialize must run afterwards for the station lists to follow.
        If mSequences IsNot Nothing Then
            For Each tmpSequence As user_sequence In mSequences
                If Not tmpSequence.Stages Is Nothing Then
                    For Each tmpStage As user_stage In tmpSequence.Stages
                        If tmpStage.HasFabric() Then tmpStage.Initialize(True)
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The sunlight effect is 0.1 * (Sunlight - 1): 1.5 gives 0.05, 1 gives 0 and 0.5 gives -0.05.
    ''' Effects is cleared first so only one value is held, and it stays empty without a zone.
    ''' </summary>
    Private Sub Check_Sunlight_Specialist()
        ' Only specialists whose id is exactly sunlight are touched.
        For Each tmpSpecial As user_specialist In mSpecialists
            If tmpSpecial.Id = "sunlight" Then
                ' Zone is the build location's zone or, without one, the NPC zone.
                If IsNothing(Zone) = False Then
                    Dim tmpAmount As Single = 0.1 * (Zone.Sunlight - 1)

                    tmpSpecial.Effects.Clear()
                    ' The key is eff_ followed by the amount as text; clearing first keeps Add
                    ' from raising on a repeated key and leaves exactly one effect.
                    tmpSpecial.Effects.Add(tmpAmount, "eff_" & tmpAmount)
                Else
                    tmpSpecial.Effects.Clear()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Combines the cycle times of all sequences into one common cycle: the least common multiple
    ''' of their non-zero times, so every sequence runs a whole number of cycles in it. For example,
    ''' 300 and 450 give 900. Sequences with time 0 are skipped, and if none has a time the result
    ''' is 0.
    ''' </summary>
    Private Sub Calculate_ProductionTime(Optional ByVal OnlyProducingFabrics As Boolean = True)
        ' Stays 0 until the first sequence with a positive time seeds it.
        Dim tmpTime As Integer = 0
        Dim tmpTimeModulo As Integer
        Dim bFirst As Boolean = False

        ' for really cycling times:
        ' multiply all items with same ware id
        ' the time will be as max of time of all systems

        If Not mSequences Is Nothing Then
            For Each tmpSequence As user_sequence In mSequences
                ' Each sequence reports its own cycle time for the chosen mode; a time of 0 or
                ' less is skipped.
                tmpTimeModulo = tmpSequence.ProductionTime(OnlyProducingFabrics)
                If tmpTimeModulo > 0 Then
                    If bFirst = False Then
                        tmpTime = tmpTimeModulo
                        bFirst = True
                    Else
                        Dim coef As Integer = 0
                        Dim hold As Single = 0
                        ' Finds the smallest multiplier that makes the running time divisible by
                        ' this sequence's time. For 300 and 450, 300/450 and 600/450 are not whole
                        ' but 900/450 = 2 is, so coef ends at 3 and the time becomes 900.
                        Do
                            coef += 1
                            ' Floating division, and the loop ends once the quotient is whole.
                            ' When the new time already divides the running time coef stays 1: 900
                            ' and 300 give 900/300 = 3 on the first pass.
                            hold = CSng(tmpTime * coef / tmpTimeModulo)
                        Loop While CInt(hold) <> hold
                        ' With three sequences, 300, 450 and 200 give 900 first; then 900/200 =
                        ' 4.5 is not whole and 1800/200 = 9 is, so the cycle becomes 1800.
                        tmpTime = tmpTime * coef
                    End If
                End If
            Next
            ' Only reached when there are sequences; without them the stored time keeps its
            ' earlier value.
            If OnlyProducingFabrics = True Then
                mProductionTime = tmpTime
            Else
                mProductionTimeALL = tmpTime
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the station product list from per-sequence products scaled to ProductionTime, summed
    ''' by ware and ordered by translated name. It must run after Calculate_ProductionTime, whose
    ''' result it reads.
    ''' </summary>
    Private Sub Calculate_Products(Optional ByVal OnlyProducingFabrics As Boolean = True)
        Dim tmpProduct As user_product = Nothing
        Dim tmpProducts As Collection = Nothing
        Dim tmpAmount As Integer = 0
        ' Read through the property so it picks up the value Calculate_ProductionTime has just
        ' stored for this mode.
        Dim tmpTime As Integer = Me.ProductionTime(OnlyProducingFabrics)
        Dim bFound As Boolean

        tmpProducts = Nothing
        If Not mSequences Is Nothing Then
            For Each tmpSequence As user_sequence In mSequences
                ' Each sequence's own products for the mode, each carrying its own Amount and
                ' Time.
                Dim tmpCollection As Collection = tmpSequence.Products(OnlyProducingFabrics)

                If Not tmpCollection Is Nothing Then
                    For Each tmpCollectionProduct As user_product In tmpCollection
                        bFound = False
                        If IsNothing(tmpProducts) = False Then
                            ' The same ware from several sequences is summed into one entry keyed
                            ' by ware id.
                            For Each tmpProduct In tmpProducts
                                If tmpCollectionProduct.Ware.Id = tmpProduct.Ware.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        ' Scales each sequence's output to the common cycle. For example, 60 per
                        ' 300 s in a 900 s cycle gives 180; CInt rounds to whole units.
                        tmpAmount = CInt(tmpCollectionProduct.Amount * (tmpTime / tmpCollectionProduct.Time))
                        If bFound = False Then
                            tmpProduct = New user_product
                            ' The amount is already rounded here; CInt rounds halves to even, so
                            ' 25 per 400 s in a 1000 s cycle gives 62.5, stored as 62.
                            tmpProduct.Amount = tmpAmount
                            tmpProduct.Effect = 1
                            ' Time is set to the common cycle, so Amount reads as units per cycle
                            ' and later scaling by Time stays consistent.
                            tmpProduct.Time = tmpTime
                            tmpProduct.Ware = tmpCollectionProduct.Ware
                            If tmpProducts Is Nothing Then tmpProducts = New Collection
                            tmpProducts.Add(tmpProduct, tmpProduct.Ware.Id)
                        Else
                            ' Example: 180 from one sequence and 120 from another in the same
                            ' cycle give one entry of 300.
                            tmpProduct.Amount = tmpProduct.Amount + tmpAmount
                        End If
                    Next
                End If
            Next

            ' SORT by language
            If tmpProducts IsNot Nothing Then
                Dim chain As New SortedList(Of String, user_product)
                For Each tmpProduct In tmpProducts
                    Dim productName As String = xr.Get_Lang(tmpProduct.Ware.Name)
                    ' Two wares can share a translated name; the suffixes _1, _2 keep
                    ' SortedList.Add from raising on the repeated key.
                    If chain.ContainsKey(productName) Then
                        Dim index As Integer = 1
                        Dim tempName As String = productName
                        Do
                            ' Example: a third ware whose text is Energy becomes Energy_2 once
                            ' Energy and Energy_1 are taken.
                            tempName = productName & "_" & index
                            index += 1
                        Loop While chain.ContainsKey(tempName)
                        productName = tempName
                    End If
                    chain.Add(productName, tmpProduct)
                Next
                tmpProducts = New Collection
                For Each tmpResultLoop As KeyValuePair(Of String, user_product) In chain
                    ' The text key only orders the entries; they are stored again under ware id.
                    tmpProducts.Add(tmpResultLoop.Value, tmpResultLoop.Value.Ware.Id)
                Next
            End If

            ' Stored only when there are sequences; without them the previous list for this mode
            ' stays as it was.
            If OnlyProducingFabrics = True Then
                mProducts = tmpProducts
            Else
                mProductsALL = tmpProducts
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the primary or secondary resource list, with consumption held as negative amounts. A
    ''' ware the station also produces is netted against the product list in place, so Products is
    ''' changed here. This must run after Calculate_Products and before anything that reads
    ''' Products.
    ''' </summary>
    Private Sub Calculate_Resources(ByVal resourcesType As user.ResourceType, Optional ByVal OnlyProducingFabrics As Boolean = True)
        Dim tmpResources As Collection = Nothing
        Dim tmpProducts As Collection = Nothing
        Dim tmpProduct As user_product = Nothing
        Dim tmpResource As user_product = Nothing
        Dim tmpSequence As user_sequence = Nothing
        Dim bFound As Boolean = False
        Dim bFound2 As Boolean = False
        Dim colSource As Collection = Nothing
        Dim tmpResource2 As user_product = Nothing
        Dim tmpAmount As Single = 0
        ' Read after Calculate_ProductionTime; the shipyard block below may replace a 0 with the
        ' cluster's ShipyardTime.
        Dim tmpTime As Integer = Me.ProductionTime(OnlyProducingFabrics)
        Dim shipyardResources As Collection

        If Not mSequences Is Nothing Then
            For Each tmpSequence In mSequences
                ' get list of resources
                If resourcesType = user.ResourceType.Primary Then
                    ' The sequence's primary or secondary needs for this mode, each carrying its
                    ' own Amount and Time.
                    colSource = tmpSequence.Primary(OnlyProducingFabrics)
                Else
                    colSource = tmpSequence.Secondary(OnlyProducingFabrics)
                End If

                ' process resources
                If Not colSource Is Nothing Then
                    ' The product list for this mode, which the netting below changes in place.
                    tmpProducts = Me.Products(OnlyProducingFabrics)
                    For Each tmpResource2 In colSource
                        ' Secondary wares count only when their flag is switched on through
                        ' SecondaryUsed.
                        If resourcesType = user.ResourceType.Secondary And Me.SecondaryUsed(tmpResource2.Ware.Id) = False Then Continue For
                        ' control, if resource is not product and is it in resources list
                        ' (control, if ware was not defined as a product, but was defined as resource by mistake
                        bFound = False
                        If Not tmpProducts Is Nothing Then
                            For Each tmpProduct In tmpProducts
                                If tmpResource2.Ware.Id = tmpProduct.Ware.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If

                        bFound2 = False
                        If Not tmpResources Is Nothing Then
                            ' tmpResource is left on the matching entry, which the add branches
                            ' below update.
                            For Each tmpResource In tmpResources
                                If tmpResource.Ware.Id = tmpResource2.Ware.Id Then
                                    bFound2 = True
                                    Exit For
                                End If
                            Next
                        End If
                        ' Scaled like products, amount times common cycle over its own time, but
                        ' kept as Single so fractions are not rounded away.
                        tmpAmount = CSng(tmpResource2.Amount * (tmpTime / tmpResource2.Time))

                        ' bFound tells whether the station makes the ware, bFound2 whether a need
                        ' for it is already listed. Example: -30 per 600 s in a 900 s cycle scales
                        ' to -45 before either branch runs.
                        If bFound = False Then
                            ' if ware isnt listed in resources
                            If bFound2 = False Then
                                ' and it is not in resources yet
                                tmpResource = New user_product
                                tmpResource.Amount = tmpAmount
                                tmpResource.Effect = 1
                                tmpResource.Time = tmpTime
                                tmpResource.Ware = tmpResource2.Ware
                                If tmpResource.Ware.Id = Nothing Then
                                    tmpResource.Ware.Id = tmpResource2.Ware.Id
                                    tmpResource.Ware.Name = xr.Wares(tmpResource2.Ware).Name
                                End If
                                If tmpResources Is Nothing Then tmpResources = New Collection
                                tmpResources.Add(tmpResource, tmpResource.Ware.Id)
                            Else
                                ' add value to existing resource
                                tmpResource.Amount = tmpResource.Amount + tmpAmount
                            End If
                        Else
                            ' if ware is listed in resources
                            ' control, if is not overproduced
                            ' if resources will be overproduced, then do nothing
                            ' else substract amount and if result is 0, remove resource
                            If tmpProduct.Amount + tmpAmount >= 0 Then
                                ' Net production covers the need. For example, product 100 and
                                ' resource -40 leave the product at 60 and no resource entry.
                                tmpProduct.Amount = tmpProduct.Amount + tmpAmount
                                ' An entry listed earlier for this ware is removed outright rather
                                ' than reduced once the product covers the new need.
                                If bFound2 = True Then tmpResources.Remove(tmpResource2.Ware.Id)
                            Else
                                ' resource will be overproduced, put new amount to products
                                If bFound2 = False Then
                                    ' Net need remains. For example, product 30 and resource -50
                                    ' give a resource of -20, and the product entry is removed.
                                    tmpResource = New user_product
                                    tmpResource.Amount = tmpAmount + tmpProduct.Amount        ' amount is negative and existing amount is also negative
                                    tmpResource.Effect = 1
                                    tmpResource.Time = tmpTime
                                    tmpResource.Ware = tmpResource2.Ware
                                    If tmpResource.Ware.Id = Nothing Then
                                        tmpResource.Ware.Id = tmpResource2.Ware.Id
                                        tmpResource.Ware.Name = xr.Wares(tmpResource2.Ware).Name
                                    End If
                                    If tmpResources Is Nothing Then tmpResources = New Collection
                                    tmpResources.Add(tmpResource, tmpResource.Ware.Id)
                                Else
                                    ' Example: a listed entry of -20, product 10 and a new need of
                                    ' -30 give -20 + (-30 + 10) = -40.
                                    tmpResource.Amount = tmpResource.Amount + (tmpAmount + tmpProduct.Amount)
                                End If
                                ' Removing the product means a later need of the same ware finds
                                ' no product and is added to the listed entry in full.
                                If bFound = True Then Me.Products(OnlyProducingFabrics).Remove(tmpProduct.Ware.Id)
                            End If
                        End If
                    Next
                End If
            Next

            ' Shipyard needs go only into the primary list, and only when the station has a zone,
            ' because they are scaled by the cluster's ShipyardTime.
            If Not Zone Is Nothing AndAlso resourcesType = user.ResourceType.Primary Then
                ' With no producing sequence the common cycle is 0. The station then takes the
                ' cluster's shipyard time as its production time, overwriting the value set by
                ' Calculate_ProductionTime.
                If tmpTime = 0 Then
                    If OnlyProducingFabrics Then
                        mProductionTime = Me.Zone.Sector.Cluster.ShipyardTime
                        tmpTime = mProductionTime
                    Else
                        mProductionTimeALL = Me.Zone.Sector.Cluster.ShipyardTime
                        tmpTime = mProductionTimeALL
                    End If
                End If
                ' Buildmodules of all stages are counted here, whichever stage set the caller
                ' works with.
                shipyardResources = Me.Shipyard_Resources(tmpTime, CalculationStages.ForAllStages)

                If Not shipyardResources Is Nothing Then
                    tmpProducts = Me.Products(OnlyProducingFabrics)
                    For Each tmpResource2 In shipyardResources
                        ' control, if resource is not product and is it in resources list
                        ' (control, if ware was not defined as a product, but was defined as resource by mistake
                        bFound = False
                        If Not tmpProducts Is Nothing Then
                            For Each tmpProduct In tmpProducts
                                If tmpResource2.Ware.Id = tmpProduct.Ware.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If

                        bFound2 = False
                        If Not tmpResources Is Nothing Then
                            For Each tmpResource In tmpResources
                                If tmpResource.Ware.Id = tmpResource2.Ware.Id Then
                                    bFound2 = True
                                    Exit For
                                End If
                            Next
                        End If
                        ' Shipyard needs come with Time equal to tmpTime, so for a positive
                        ' tmpTime the factor is 1 and the returned amount is used as it is.
                        tmpAmount = CSng(tmpResource2.Amount * (tmpTime / tmpResource2.Time))

                        If bFound = False Then
                            ' if ware isnt listed in resources
                            If bFound2 = False Then
                                ' and it is not in resources yet
                                tmpResource = New user_product
                                tmpResource.Amount = tmpAmount
                                tmpResource.Effect = 1
                                tmpResource.Time = tmpTime
                                tmpResource.Ware = tmpResource2.Ware
                                If tmpResource.Ware.Id = Nothing Then
                                    tmpResource.Ware.Id = tmpResource2.Ware.Id
                                    tmpResource.Ware.Name = xr.Wares(tmpResource2.Ware).Name
                                End If
                                If tmpResources Is Nothing Then tmpResources = New Collection
                                tmpResources.Add(tmpResource, tmpResource.Ware.Id)
                            Else
                                ' add value to existing resource
                                tmpResource.Amount = tmpResource.Amount + tmpAmount
                            End If
                        Else
                            ' if ware is listed in resources
                            ' control, if is not overproduced
                            ' if resources will be overproduced, then do nothing
                            ' else substract amount and if result is 0, remove resource
                            If tmpProduct.Amount + tmpAmount >= 0 Then
                                ' Same netting as the sequence pass. Example: product 200 and a
                                ' shipyard need of -50 leave 150 and no resource entry.
                                tmpProduct.Amount = tmpProduct.Amount + tmpAmount
                                If bFound2 = True Then tmpResources.Remove(tmpResource2.Ware.Id)
                            Else
                                ' resource will be overproduced, put new amount to products
                                If bFound2 = False Then
                                    tmpResource = New user_product
                                    tmpResource.Amount = tmpAmount + tmpProduct.Amount        ' amount is negative and existing amount is also negative
                                    tmpResource.Effect = 1
                                    tmpResource.Time = tmpTime
                                    tmpResource.Ware = tmpResource2.Ware
                                    If tmpResource.Ware.Id = Nothing Then
                                        tmpResource.Ware.Id = tmpResource2.Ware.Id
                                        tmpResource.Ware.Name = xr.Wares(tmpResource2.Ware).Name
                                    End If
                                    If tmpResources Is Nothing Then tmpResources = New Collection
                                    tmpResources.Add(tmpResource, tmpResource.Ware.Id)
                                Else
                                    tmpResource.Amount = tmpResource.Amount + (tmpAmount + tmpProduct.Amount)
                                End If
                                If bFound = True Then Me.Products(OnlyProducingFabrics).Remove(tmpProduct.Ware.Id)
                            End If
                        End If
                    Next
                End If
            End If

            ' SORT by language
            If tmpResources IsNot Nothing Then
                Dim chain As New SortedList(Of String, user_product)
                For Each tmpProduct In tmpResources
                    ' SortedList.Add raises on a repeated Get_Lang text; unlike
                    ' Calculate_Products, no suffix is added here.
                    chain.Add(xr.Get_Lang(tmpProduct.Ware.Name), tmpProduct)
                Next
                tmpResources = New Collection
                For Each tmpResultLoop As KeyValuePair(Of String, user_product) In chain
                    tmpResources.Add(tmpResultLoop.Value, tmpResultLoop.Value.Ware.Id)
                Next
            End If

            ' Only the list for this mode and type is replaced; the other three keep their values.
            If OnlyProducingFabrics Then
                Select Case resourcesType
                    Case user.ResourceType.Primary
                        mPrimary = tmpResources
                    Case user.ResourceType.Secondary
                        mSecondary = tmpResources
                End Select
            Else
                Select Case resourcesType
                    Case user.ResourceType.Primary
                        mPrimaryALL = tmpResources
                    Case user.ResourceType.Secondary
                        mSecondaryALL = tmpResources
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Productions are the product list as it stands after resources have been netted into it.
    ''' </summary>
    Private Sub Calculate_Productions(Optional ByVal OnlyProducingFabrics As Boolean = True)
        Dim tmpProduct As user_product = Nothing
        Dim tmpProductions As Collection = Nothing

        '   get from products collection
        Dim tmpProducts As Collection = Me.Products(OnlyProducingFabrics)
        If Not tmpProducts Is Nothing Then
            For Each tmpProduct In tmpProducts
                If tmpProductions Is Nothing Then tmpProductions = New Collection
                tmpProductions.Add(tmpProduct, tmpProduct.Ware.Id)
            Next

            ' SORT by language
            If tmpProductions IsNot Nothing Then
                Dim chain As New SortedList(Of String, user_product)
                For Each tmpProduct In tmpProductions
                    Dim productName As String = xr.Get_Lang(tmpProduct.Ware.Name)
                    If chain.ContainsKey(productName) Then
                        Dim index As Integer = 1
                        Dim tempName As String = productName
                        Do
                            tempName = productName & "_" & index
                            index += 1
                        Loop While chain.ContainsKey(tempName)
                        productName = tempName
                    End If
                    chain.Add(productName, tmpProduct)
                Next
                tmpProductions = New Collection
                For Each tmpResultLoop As KeyValuePair(Of String, user_product) In chain
                    tmpProductions.Add(tmpResultLoop.Value, tmpResultLoop.Value.Ware.Id)
                Next
            End If
        End If
        If OnlyProducingFabrics Then
            ' Stores the Products collection itself, not a copy, so Productions and Products share
            ' the same user_product objects and an amount change through one shows in the other.
            mProductions = tmpProducts
        Else
            mProductionsALL = tmpProducts
        End If
    End Sub

    ''' <summary>
    ''' Merges primary, secondary and shipyard resources into one supply list. A resource whose ware
    ''' is already in the productions of the same mode is added to that production's amount
    ''' instead of being listed.
    ''' </summary>
    Private Sub Calculate_Resources(Optional ByVal OnlyProducingFabrics As Boolean = True)
        Dim tmpResources As Collection = Nothing
        Dim tmpProduction As user_product = Nothing
        Dim tmpResource As user_product = Nothing

        ' Pass 1 reads the primary list, pass 2 the secondary list and pass 3 shipyard needs; all
        ' three feed one merge into tmpResources.
        Dim resources As Integer = 1
        Dim bFound As Boolean = False
        For resources = 1 To 3
            Dim resources2 As Collection = Nothing
            Select Case resources
                Case 1
                    ' The station's netted primary list for this mode, so wares already covered by
                    ' its products are gone from it.
                    resources2 = Primary(OnlyProducingFabrics)
                Case 2
                    resources2 = Secondary(OnlyProducingFabrics)
                    ' Secondaries are dropped only when the secondaryresource specialist exists
                    ' and is off; a station without that specialist keeps them.
                    If resources2 IsNot Nothing And Specialist("secondaryresource") IsNot Nothing AndAlso Not mSpecialists("secondaryresource").Used Then
                        resources2 = Nothing
                    End If
                Case 3
                    ' Shipyard needs for all stages, scaled to the current production time. With a
                    ' zone the primary list already holds them (Calculate_Resources(Primary)).
                    If Zone Is Nothing Then resources2 = Me.Shipyard_Resources(ProductionTime(OnlyProducingFabrics), CalculationStages.ForAllStages)
            End Select
            If Not resources2 Is Nothing Then
                For Each tmpResource In resources2
                    bFound = False
                    'if ware is product, then substract
                    If Not Me.Productions(OnlyProducingFabrics) Is Nothing Then
                        For Each tmpProduction In Me.Productions(OnlyProducingFabrics)
                            If tmpProduction.Ware.Id = tmpResource.Ware.Id Then
                                bFound = True
                                ' Resource amounts are negative, so this lowers the production's
                                ' amount; the object is shared with Products.
                                tmpProduction.Amount = tmpProduction.Amount + tmpResource.Amount
                                Exit For
                            End If
                        Next
                    End If

                    If bFound = False Then
                        Dim bFoundInTemp As Boolean = False
                        If Not tmpResources Is Nothing Then
                            For Each resourceFinal As user_product In tmpResources
                                If resourceFinal.Ware.Id = tmpResource.Ware.Id Then
                                    bFoundInTemp = True
                                    Exit For
                                End If
                            Next
                        End If
                        ' Example: a primary need of -40 and a secondary need of -10 of the same
                        ' ware end as one entry of -50.
                        If bFoundInTemp = False Then
                            ' A new user_product is made, so summing into it leaves the primary
                            ' and secondary lists unchanged.
                            Dim newResource As New user_product
                            newResource.Amount = tmpResource.Amount
                            newResource.Effect = tmpResource.Effect
                            newResource.Time = tmpResource.Time
                            newResource.Ware = tmpResource.Ware
                            If tmpResources Is Nothing Then tmpResources = New Collection
                            tmpResources.Add(newResource, newResource.Ware.Id)
                        Else
                            ' The same ware from several sources is summed into one entry.
                            tmpResources(tmpResource.Ware.Id).Amount += tmpResource.Amount
                        End If
                    End If
                Next
            End If
        Next

        ' SORT by language
        If tmpResources IsNot Nothing Then
            Dim chain As New SortedList(Of String, user_product)
            For Each tmpResource In tmpResources
                ' Keyed by Get_Lang text for ordering, then stored again under ware id below.
                chain.Add(xr.Get_Lang(tmpResource.Ware.Name), tmpResource)
            Next
            tmpResources = New Collection
            For Each tmpResultLoop As KeyValuePair(Of String, user_product) In chain
                tmpResources.Add(tmpResultLoop.Value, tmpResultLoop.Value.Ware.Id)
            Next
        End If

        If OnlyProducingFabrics Then
            mResources = tmpResources
        Else
            mResourcesALL = tmpResources
        End If
    End Sub

    ''' <summary>
    ''' Per-ware balance over Time seconds, built from each sequence's own lists rather than the
    ''' netted station lists. A ware both made and used here therefore carries both a Debit and a
    ''' Credit. Positive amounts go to Debit and negative ones to Credit, which stays negative; an
    ''' amount of exactly 0 creates the item but adds nothing.
    ''' </summary>
    Public ReadOnly Property Balance_New(ByVal Time As Integer, Optional ByVal WithSecondaryResources As Boolean = False, Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            ' Items are keyed by ware id; the collection is returned even when it stays empty.
            Dim tmpBalances As New Collection
            Dim tmpBalance As user_balance_item = Nothing
            Dim bFound As Boolean = False
            Dim colSource As Collection = Nothing

            ' Without sequences the result is Nothing rather than an empty collection, so callers
            ' must allow both.
            If mSequences Is Nothing Then Return Nothing

            ' Outer loop by source kind, inner by sequence: products of every sequence are entered
            ' before any primary, and secondaries come last.
            For tmpLoop = 1 To 3
                For Each tmpSequence As user_sequence In mSequences
                    Select Case tmpLoop
                        Case 1
                            ' Sequence lists are used rather than the station lists, so
                            ' station-level netting and the shipyard share of the primary list do
                            ' not affect this balance.
                            colSource = tmpSequence.Products(OnlyProducingFabrics)
                        Case 2
                            colSource = tmpSequence.Primary(OnlyProducingFabrics)
                        Case 3
                            ' WithSecondaryResources includes secondaries even while the
                            ' specialist is switched off, but only when the station has that
                            ' specialist.
                            If WithSecondaryResources = True Then
                                If Specialist("secondaryresource") IsNot Nothing Then
                                    colSource = tmpSequence.Secondary(OnlyProducingFabrics)
                                Else
                                    colSource = Nothing
                                End If
                            Else
                                If Specialist("secondaryresource") IsNot Nothing Then
                                    If Specialist("secondaryresource").Used = True Then
                                        colSource = tmpSequence.Secondary(OnlyProducingFabrics)
                                    Else
                                        colSource = Nothing
                                    End If
                                Else
                                    colSource = Nothing
                                End If
                            End If
                    End Select

                    ' process resources
                    If Not colSource Is Nothing Then
                        For Each tmpProduct As user_product In colSource
                            bFound = False
                            ' tmpBalance is left on the match for the add below; when nothing
                            ' matches it is set to the new item instead.
                            For Each tmpBalance In tmpBalances
                                If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                            ' Each amount is scaled to Time; for example, 50 per 600 s over Time
                            ' 3600 gives 300.
                            Dim tmpAmount As Double = tmpProduct.Amount * (Time / tmpProduct.Time)
                            ' if ware does not exit in balance
                            If bFound = False Then
                                tmpBalances.Add(New user_balance_item With {
                                    .Ware = tmpProduct.Ware,
                                    .Time = Time
                                }, tmpProduct.Ware.Id)
                                ' Fetched back by key so the add below updates the item just
                                ' created.
                                tmpBalance = tmpBalances.Item(tmpProduct.Ware.Id)
                            End If

                            ' add value resource
                            Select Case tmpAmount
                                Case Is > 0
                                    tmpBalance.Debit += tmpAmount
                                Case Is < 0
                                    tmpBalance.Credit += tmpAmount
                            End Select
                        Next
                    End If
                Next
            Next

            ' Time 0 = shipyard
            colSource = Me.Shipyard_Resources(Time, CalculationStages.ForAllStages)
            ' Shipyard needs are added once for the station, after all sequences have been
            ' processed.
            If Not colSource Is Nothing Then
                For Each tmpProduct As user_product In colSource
                    bFound = False
                    For Each tmpBalance In tmpBalances
                        If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    ' Shipyard needs come with Time equal to this Time, so for a positive Time the
                    ' factor is 1.
                    Dim tmpAmount As Double = tmpProduct.Amount * (Time / tmpProduct.Time)
                    ' if ware does not exit in balance
                    If bFound = False Then
                        tmpBalances.Add(New user_balance_item With {
                            .Ware = tmpProduct.Ware,
                            .Time = Time
                        }, tmpProduct.Ware.Id)
                        tmpBalance = tmpBalances.Item(tmpProduct.Ware.Id)
                    End If

                    ' add value resource
                    Select Case tmpAmount
                        Case Is > 0
                            tmpBalance.Debit += tmpAmount
                        Case Is < 0
                            tmpBalance.Credit += tmpAmount
                    End Select
                Next
            End If

            Return tmpBalances
        End Get
    End Property

    ''' <summary>
    ''' Same as Balance_New but limited to stages that already exist, including the shipyard needs
    ''' of existing stages. Secondaries count only while the specialist is on.
    ''' </summary>
    Public ReadOnly Property Balance_ForExistsStages(ByVal Time As Integer, Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            Dim tmpBalances As New Collection
            Dim tmpBalance As user_balance_item = Nothing
            Dim bFound As Boolean = False
            Dim colSource As Collection = Nothing

            If mSequences Is Nothing Then Return Nothing

            For tmpLoop = 1 To 3
                For Each tmpSequence As user_sequence In mSequences
                    Select Case tmpLoop
                        Case 1
                            ' Products of existing stages only, as the sequence reports them.
                            colSource = tmpSequence.Products_ForExistsStages(OnlyProducingFabrics)
                        Case 2
                            ' Primary needs of existing stages, selected through the sequence's
                            ' ResourceType.
                            colSource = tmpSequence.Resources_ForExistsStages(user_sequence.ResourceType.Primary, OnlyProducingFabrics)
                        Case 3
                            ' Unlike Balance_New, there is no option to include secondaries while
                            ' the specialist is off.
                            If Specialist("secondaryresource") IsNot Nothing Then
                                If Specialist("secondaryresource").Used = True Then
                                    colSource = tmpSequence.Resources_ForExistsStages(user_sequence.ResourceType.Secondary, OnlyProducingFabrics)
                                Else
                                    colSource = Nothing
                                End If
                            Else
                                colSource = Nothing
                            End If
                    End Select

                    ' process resources
                    If Not colSource Is Nothing Then
                        For Each tmpProduct As user_product In colSource
                            bFound = False
                            For Each tmpBalance In tmpBalances
                                If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                            Dim tmpAmount As Double = tmpProduct.Amount * (Time / tmpProduct.Time)
                            ' if ware does not exit in balance
                            If bFound = False Then
                                tmpBalances.Add(New user_balance_item With {
                                    .Ware = tmpProduct.Ware,
                                    .Time = Time
                                }, tmpProduct.Ware.Id)
                                tmpBalance = tmpBalances.Item(tmpProduct.Ware.Id)
                            End If

                            ' add value resource
                            Select Case tmpAmount
                                Case Is > 0
                                    tmpBalance.Debit += tmpAmount
                                Case Is < 0
                                    tmpBalance.Credit += tmpAmount
                            End Select
                        Next
                    End If
                Next
            Next

            ' Time 0 = shipyard
            colSource = Me.Shipyard_Resources(Time, CalculationStages.ForExistsStates)
            ' Only buildmodules on existing stages contribute here.
            If Not colSource Is Nothing Then
                For Each tmpProduct As user_product In colSource
                    bFound = False
                    For Each tmpBalance In tmpBalances
                        If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    Dim tmpAmount As Double = tmpProduct.Amount * (Time / tmpProduct.Time)
                    ' if ware does not exit in balance
                    If bFound = False Then
                        tmpBalances.Add(New user_balance_item With {
                            .Ware = tmpProduct.Ware,
                            .Time = Time
                        }, tmpProduct.Ware.Id)
                        tmpBalance = tmpBalances.Item(tmpProduct.Ware.Id)
                    End If

                    ' add value resource
                    Select Case tmpAmount
                        Case Is > 0
                            tmpBalance.Debit += tmpAmount
                        Case Is < 0
                            tmpBalance.Credit += tmpAmount
                    End Select
                Next
            End If

            Return tmpBalances
        End Get
    End Property

    ''' <summary>
    ''' The same balance split by ware group into four collections owned by the caller. Each
    ''' collection is created only when a ware of its group appears, so callers must allow Nothing.
    ''' Passing in existing collections adds to their items, which lets several stations be summed.
    ''' </summary>
    Public Sub Balances(ByVal Time As Integer,
                        ByRef Economies As Collection,
                        ByRef Weapons As Collection,
                        ByRef Drones As Collection,
                        ByRef Ships As Collection,
                        Optional ByVal OnlyProducingFabrics As Boolean = True)
        Dim tmpBalance As user_balance_item = Nothing
        Dim bFound As Boolean = False
        Dim colSource As Collection = Nothing
        Dim tmpWare As xr_ware = Nothing

        ' Without sequences nothing is added, not even shipyard needs, and the ByRef collections
        ' stay as they were.
        If Not mSequences Is Nothing Then
            For tmpLoop = 1 To 3
                For Each tmpSequence As user_sequence In mSequences
                    ' Reset for each sequence, so a skipped secondary source never reuses the
                    ' previous sequence's list.
                    colSource = Nothing
                    Select Case tmpLoop
                        Case 1
                            colSource = tmpSequence.Products(OnlyProducingFabrics)
                        Case 2
                            colSource = tmpSequence.Primary(OnlyProducingFabrics)
                        Case 3
                            If Specialist("secondaryresource") IsNot Nothing AndAlso Specialist("secondaryresource").Used = True Then
                                colSource = tmpSequence.Secondary(OnlyProducingFabrics)
                            End If
                    End Select

                    ' process resources
                    If Not colSource Is Nothing Then
                        For Each tmpProduct As user_product In colSource
                            ' The ware group decides the target collection; only Economy, Weapon,
                            ' Drone and Ship are sorted into one.
                            tmpWare = CType(xr.Wares.Item(tmpProduct.Ware.Id), xr_ware)
                            bFound = False

                            ' Only the collection of the ware's own group is searched for an
                            ' existing item.
                            Select Case tmpWare.Group
                                Case xr_ware.WareTypes.Economy
                                    If Not Economies Is Nothing Then
                                        For Each tmpBalance In Economies
                                            If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Weapon
                                    If Not Weapons Is Nothing Then
                                        For Each tmpBalance In Weapons
                                            If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Drone
                                    If Not Drones Is Nothing Then
                                        For Each tmpBalance In Drones
                                            If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Ship
                                    If Not Ships Is Nothing Then
                                        For Each tmpBalance In Ships
                                            If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                            End Select
                            ' Example: 40 per 300 s over Time 3600 gives 480.
                            Dim tmpAmount As Double = CDbl(tmpProduct.Amount * (Time / tmpProduct.Time))
                            ' if ware does not exit in balance
                            If bFound = False Then
                                Select Case tmpWare.Group
                                    Case xr_ware.WareTypes.Economy
                                        If Economies Is Nothing Then Economies = New Collection
                                        Economies.Add(New user_balance_item With {
                                                      .Ware = tmpProduct.Ware,
                                                      .Time = Time
                                                      }, tmpProduct.Ware.Id)
                                        ' Read back by key so the add below updates the new item.
                                        tmpBalance = CType(Economies(tmpProduct.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Weapon
                                        If Weapons Is Nothing Then Weapons = New Collection
                                        Weapons.Add(New user_balance_item With {
                                                      .Ware = tmpProduct.Ware,
                                                      .Time = Time
                                                      }, tmpProduct.Ware.Id)
                                        tmpBalance = CType(Weapons(tmpProduct.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Drone
                                        If Drones Is Nothing Then Drones = New Collection
                                        Drones.Add(New user_balance_item With {
                                                      .Ware = tmpProduct.Ware,
                                                      .Time = Time
                                                      }, tmpProduct.Ware.Id)
                                        tmpBalance = CType(Drones(tmpProduct.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Ship
                                        If Ships Is Nothing Then Ships = New Collection
                                        Ships.Add(New user_balance_item With {
                                                      .Ware = tmpProduct.Ware,
                                                      .Time = Time
                                                      }, tmpProduct.Ware.Id)
                                        tmpBalance = CType(Ships(tmpProduct.Ware.Id), user_balance_item)
                                End Select
                            End If

                            ' add value resource
                            Select Case tmpAmount
                                Case Is > 0
                                    tmpBalance.Debit += tmpAmount
                                Case Is < 0
                                    tmpBalance.Credit += tmpAmount
                            End Select
                        Next
                    End If
                Next
            Next

            ' Time 0 = shipyard
            colSource = Me.Shipyard_Resources(Time, CalculationStages.ForAllStages)
            ' Shipyard needs for all stages, sorted into the groups the same way as the sequence
            ' wares.
            If Not colSource Is Nothing Then
                For Each tmpProduct As user_product In colSource
                    tmpWare = CType(xr.Wares.Item(tmpProduct.Ware.Id), xr_ware)
                    bFound = False

                    Select Case tmpWare.Group
                        Case xr_ware.WareTypes.Economy
                            If Not Economies Is Nothing Then
                                For Each tmpBalance In Economies
                                    If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                        Case xr_ware.WareTypes.Weapon
                            If Not Weapons Is Nothing Then
                                For Each tmpBalance In Weapons
                                    If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                        Case xr_ware.WareTypes.Drone
                            If Not Drones Is Nothing Then
                                For Each tmpBalance In Drones
                                    If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                        Case xr_ware.WareTypes.Ship
                            If Not Ships Is Nothing Then
                                For Each tmpBalance In Ships
                                    If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                    End Select
                    Dim tmpAmount As Double = CDbl(tmpProduct.Amount * (Time / tmpProduct.Time))
                    ' if ware does not exit in balance
                    If bFound = False Then
                        Select Case tmpWare.Group
                            Case xr_ware.WareTypes.Economy
                                If Economies Is Nothing Then Economies = New Collection
                                Economies.Add(New user_balance_item With {
                                              .Ware = tmpProduct.Ware,
                                              .Time = Time
                                              }, tmpProduct.Ware.Id)
                                tmpBalance = CType(Economies(tmpProduct.Ware.Id), user_balance_item)
                            Case xr_ware.WareTypes.Weapon
                                If Weapons Is Nothing Then Weapons = New Collection
                                Weapons.Add(New user_balance_item With {
                                              .Ware = tmpProduct.Ware,
                                              .Time = Time
                                              }, tmpProduct.Ware.Id)
                                tmpBalance = CType(Weapons(tmpProduct.Ware.Id), user_balance_item)
                            Case xr_ware.WareTypes.Drone
                                If Drones Is Nothing Then Drones = New Collection
                                Drones.Add(New user_balance_item With {
                                              .Ware = tmpProduct.Ware,
                                              .Time = Time
                                              }, tmpProduct.Ware.Id)
                                tmpBalance = CType(Drones(tmpProduct.Ware.Id), user_balance_item)
                            Case xr_ware.WareTypes.Ship
                                If Ships Is Nothing Then Ships = New Collection
                                Ships.Add(New user_balance_item With {
                                              .Ware = tmpProduct.Ware,
                                              .Time = Time
                                              }, tmpProduct.Ware.Id)
                                tmpBalance = CType(Ships(tmpProduct.Ware.Id), user_balance_item)
                        End Select
                    End If

                    ' add value resource
                    Select Case tmpAmount
                        Case Is > 0
                            tmpBalance.Debit += tmpAmount
                        Case Is < 0
                            tmpBalance.Credit += tmpAmount
                    End Select
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Variant of Balances for existing stages only, together with their buildmodules.
    ''' </summary>
    Public Sub Balances_ForExistsStages(ByVal Time As Integer,
                        ByRef Economies As Collection,
                        ByRef Weapons As Collection,
                        ByRef Drones As Collection,
                        ByRef Ships As Collection,
                        Optional ByVal OnlyProducingFabrics As Boolean = True)
        Dim tmpBalance As user_balance_item = Nothing
        Dim bFound As Boolean = False
        Dim colSource As Collection = Nothing
        Dim tmpWare As xr_ware = Nothing

        If Not mSequences Is Nothing Then
            For tmpLoop = 1 To 3
                For Each tmpSequence As user_sequence In mSequences
                    colSource = Nothing
                    Select Case tmpLoop
                        Case 1
                            ' Products of existing stages only; the rest of the loop matches
                            ' Balances.
                            colSource = tmpSequence.Products_ForExistsStages(OnlyProducingFabrics)
                        Case 2
                            colSource = tmpSequence.Resources_ForExistsStages(user_sequence.ResourceType.Primary, OnlyProducingFabrics)
                        Case 3
                            ' Secondaries of existing stages count only while the
                            ' secondaryresource specialist exists and is on.
                            If Specialist("secondaryresource") IsNot Nothing AndAlso Specialist("secondaryresource").Used = True Then
                                colSource = tmpSequence.Resources_ForExistsStages(user_sequence.ResourceType.Secondary, OnlyProducingFabrics)
                            End If
                    End Select

                    ' process resources
                    If Not colSource Is Nothing Then
                        For Each tmpProduct As user_product In colSource
                            tmpWare = CType(xr.Wares.Item(tmpProduct.Ware.Id), xr_ware)
                            bFound = False

                            Select Case tmpWare.Group
                                Case xr_ware.WareTypes.Economy
                                    If Not Economies Is Nothing Then
                                        For Each tmpBalance In Economies
                                            If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Weapon
                                    If Not Weapons Is Nothing Then
                                        For Each tmpBalance In Weapons
                                            If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Drone
                                    If Not Drones Is Nothing Then
                                        For Each tmpBalance In Drones
                                            If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Ship
                                    If Not Ships Is Nothing Then
                                        For Each tmpBalance In Ships
                                            If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                            End Select
                            Dim tmpAmount As Double = CDbl(tmpProduct.Amount * (Time / tmpProduct.Time))
                            ' if ware does not exit in balance
                            If bFound = False Then
                                Select Case tmpWare.Group
                                    Case xr_ware.WareTypes.Economy
                                        If Economies Is Nothing Then Economies = New Collection
                                        Economies.Add(New user_balance_item With {
                                                      .Ware = tmpProduct.Ware,
                                                      .Time = Time
                                                      }, tmpProduct.Ware.Id)
                                        tmpBalance = CType(Economies(tmpProduct.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Weapon
                                        If Weapons Is Nothing Then Weapons = New Collection
                                        Weapons.Add(New user_balance_item With {
                                                      .Ware = tmpProduct.Ware,
                                                      .Time = Time
                                                      }, tmpProduct.Ware.Id)
                                        tmpBalance = CType(Weapons(tmpProduct.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Drone
                                        If Drones Is Nothing Then Drones = New Collection
                                        Drones.Add(New user_balance_item With {
                                                      .Ware = tmpProduct.Ware,
                                                      .Time = Time
                                                      }, tmpProduct.Ware.Id)
                                        tmpBalance = CType(Drones(tmpProduct.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Ship
                                        If Ships Is Nothing Then Ships = New Collection
                                        Ships.Add(New user_balance_item With {
                                                      .Ware = tmpProduct.Ware,
                                                      .Time = Time
                                                      }, tmpProduct.Ware.Id)
                                        tmpBalance = CType(Ships(tmpProduct.Ware.Id), user_balance_item)
                                End Select
                            End If

                            ' add value resource
                            Select Case tmpAmount
                                Case Is > 0
                                    tmpBalance.Debit += tmpAmount
                                Case Is < 0
                                    tmpBalance.Credit += tmpAmount
                            End Select
                        Next
                    End If
                Next
            Next

            ' Time 0 = shipyard
            colSource = Me.Shipyard_Resources(Time, CalculationStages.ForExistsStates)
            ' Buildmodules on existing stages only.
            If Not colSource Is Nothing Then
                For Each tmpProduct As user_product In colSource
                    tmpWare = CType(xr.Wares.Item(tmpProduct.Ware.Id), xr_ware)
                    bFound = False

                    Select Case tmpWare.Group
                        Case xr_ware.WareTypes.Economy
                            If Not Economies Is Nothing Then
                                For Each tmpBalance In Economies
                                    If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                        Case xr_ware.WareTypes.Weapon
                            If Not Weapons Is Nothing Then
                                For Each tmpBalance In Weapons
                                    If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                        Case xr_ware.WareTypes.Drone
                            If Not Drones Is Nothing Then
                                For Each tmpBalance In Drones
                                    If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                        Case xr_ware.WareTypes.Ship
                            If Not Ships Is Nothing Then
                                For Each tmpBalance In Ships
                                    If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                    End Select
                    Dim tmpAmount As Double = CDbl(tmpProduct.Amount * (Time / tmpProduct.Time))
                    ' if ware does not exit in balance
                    If bFound = False Then
                        Select Case tmpWare.Group
                            Case xr_ware.WareTypes.Economy
                                If Economies Is Nothing Then Economies = New Collection
                                Economies.Add(New user_balance_item With {
                                              .Ware = tmpProduct.Ware,
                                              .Time = Time
                                              }, tmpProduct.Ware.Id)
                                tmpBalance = CType(Economies(tmpProduct.Ware.Id), user_balance_item)
                            Case xr_ware.WareTypes.Weapon
                                If Weapons Is Nothing Then Weapons = New Collection
                                Weapons.Add(New user_balance_item With {
                                              .Ware = tmpProduct.Ware,
                                              .Time = Time
                                              }, tmpProduct.Ware.Id)
                                tmpBalance = CType(Weapons(tmpProduct.Ware.Id), user_balance_item)
                            Case xr_ware.WareTypes.Drone
                                If Drones Is Nothing Then Drones = New Collection
                                Drones.Add(New user_balance_item With {
                                              .Ware = tmpProduct.Ware,
                                              .Time = Time
                                              }, tmpProduct.Ware.Id)
                                tmpBalance = CType(Drones(tmpProduct.Ware.Id), user_balance_item)
                            Case xr_ware.WareTypes.Ship
                                If Ships Is Nothing Then Ships = New Collection
                                Ships.Add(New user_balance_item With {
                                              .Ware = tmpProduct.Ware,
                                              .Time = Time
                                              }, tmpProduct.Ware.Id)
                                tmpBalance = CType(Ships(tmpProduct.Ware.Id), user_balance_item)
                        End Select
                    End If

                    ' add value resource
                    Select Case tmpAmount
                        Case Is > 0
                            tmpBalance.Debit += tmpAmount
                        Case Is < 0
                            tmpBalance.Credit += tmpAmount
                    End Select
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Variant of Balances for stages that do not exist yet, together with their buildmodules.
    ''' </summary>
    Public Sub Balances_ForNewStages(ByVal Time As Integer,
                        ByRef Economies As Collection,
                        ByRef Weapons As Collection,
                        ByRef Drones As Collection,
                        ByRef Ships As Collection,
                        Optional ByVal OnlyProducingFabrics As Boolean = True)
        Dim tmpBalance As user_balance_item = Nothing
        Dim bFound As Boolean = False
        Dim colSource As Collection = Nothing
        Dim tmpWare As xr_ware = Nothing

        If Not mSequences Is Nothing Then
            For tmpLoop = 1 To 3
                For Each tmpSequence As user_sequence In mSequences
                    colSource = Nothing
                    Select Case tmpLoop
                        Case 1
                            ' Products of stages that do not exist yet; together with
                            ' Balances_ForExistsStages this splits the station's balance by stage
                            ' state.
                            colSource = tmpSequence.Products_ForNewStages(OnlyProducingFabrics)
                        Case 2
                            colSource = tmpSequence.Resources_ForNewStages(user_sequence.ResourceType.Primary, OnlyProducingFabrics)
                        Case 3
                            ' Secondaries of new stages follow the same specialist rule.
                            If Specialist("secondaryresource") IsNot Nothing AndAlso Specialist("secondaryresource").Used = True Then
                                colSource = tmpSequence.Resources_ForNewStages(user_sequence.ResourceType.Secondary, OnlyProducingFabrics)
                            End If
                    End Select

                    ' process resources
                    If Not colSource Is Nothing Then
                        For Each tmpProduct As user_product In colSource
                            tmpWare = CType(xr.Wares.Item(tmpProduct.Ware.Id), xr_ware)
                            bFound = False

                            Select Case tmpWare.Group
                                Case xr_ware.WareTypes.Economy
                                    If Not Economies Is Nothing Then
                                        For Each tmpBalance In Economies
                                            If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Weapon
                                    If Not Weapons Is Nothing Then
                                        For Each tmpBalance In Weapons
                                            If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Drone
                                    If Not Drones Is Nothing Then
                                        For Each tmpBalance In Drones
                                            If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case xr_ware.WareTypes.Ship
                                    If Not Ships Is Nothing Then
                                        For Each tmpBalance In Ships
                                            If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                            End Select
                            Dim tmpAmount As Double = CDbl(tmpProduct.Amount * (Time / tmpProduct.Time))
                            ' if ware does not exit in balance
                            If bFound = False Then
                                Select Case tmpWare.Group
                                    Case xr_ware.WareTypes.Economy
                                        If Economies Is Nothing Then Economies = New Collection
                                        Economies.Add(New user_balance_item With {
                                                      .Ware = tmpProduct.Ware,
                                                      .Time = Time
                                                      }, tmpProduct.Ware.Id)
                                        tmpBalance = CType(Economies(tmpProduct.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Weapon
                                        If Weapons Is Nothing Then Weapons = New Collection
                                        Weapons.Add(New user_balance_item With {
                                                      .Ware = tmpProduct.Ware,
                                                      .Time = Time
                                                      }, tmpProduct.Ware.Id)
                                        tmpBalance = CType(Weapons(tmpProduct.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Drone
                                        If Drones Is Nothing Then Drones = New Collection
                                        Drones.Add(New user_balance_item With {
                                                      .Ware = tmpProduct.Ware,
                                                      .Time = Time
                                                      }, tmpProduct.Ware.Id)
                                        tmpBalance = CType(Drones(tmpProduct.Ware.Id), user_balance_item)
                                    Case xr_ware.WareTypes.Ship
                                        If Ships Is Nothing Then Ships = New Collection
                                        Ships.Add(New user_balance_item With {
                                                      .Ware = tmpProduct.Ware,
                                                      .Time = Time
                                                      }, tmpProduct.Ware.Id)
                                        tmpBalance = CType(Ships(tmpProduct.Ware.Id), user_balance_item)
                                End Select
                            End If

                            ' add value resource
                            Select Case tmpAmount
                                Case Is > 0
                                    tmpBalance.Debit += tmpAmount
                                Case Is < 0
                                    tmpBalance.Credit += tmpAmount
                            End Select
                        Next
                    End If
                Next
            Next

            ' Time 0 = shipyard
            colSource = Me.Shipyard_Resources(Time, CalculationStages.ForNewStages)
            ' Buildmodules on new stages only.
            If Not colSource Is Nothing Then
                For Each tmpProduct As user_product In colSource
                    tmpWare = CType(xr.Wares.Item(tmpProduct.Ware.Id), xr_ware)
                    bFound = False

                    Select Case tmpWare.Group
                        Case xr_ware.WareTypes.Economy
                            If Not Economies Is Nothing Then
                                For Each tmpBalance In Economies
                                    If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                        Case xr_ware.WareTypes.Weapon
                            If Not Weapons Is Nothing Then
                                For Each tmpBalance In Weapons
                                    If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                        Case xr_ware.WareTypes.Drone
                            If Not Drones Is Nothing Then
                                For Each tmpBalance In Drones
                                    If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                        Case xr_ware.WareTypes.Ship
                            If Not Ships Is Nothing Then
                                For Each tmpBalance In Ships
                                    If tmpBalance.Ware.Id = tmpProduct.Ware.Id Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                    End Select
                    Dim tmpAmount As Double = CDbl(tmpProduct.Amount * (Time / tmpProduct.Time))
                    ' if ware does not exit in balance
                    If bFound = False Then
                        Select Case tmpWare.Group
                            Case xr_ware.WareTypes.Economy
                                If Economies Is Nothing Then Economies = New Collection
                                Economies.Add(New user_balance_item With {
                                              .Ware = tmpProduct.Ware,
                                              .Time = Time
                                              }, tmpProduct.Ware.Id)
                                tmpBalance = CType(Economies(tmpProduct.Ware.Id), user_balance_item)
                            Case xr_ware.WareTypes.Weapon
                                If Weapons Is Nothing Then Weapons = New Collection
                                Weapons.Add(New user_balance_item With {
                                              .Ware = tmpProduct.Ware,
                                              .Time = Time
                                              }, tmpProduct.Ware.Id)
                                tmpBalance = CType(Weapons(tmpProduct.Ware.Id), user_balance_item)
                            Case xr_ware.WareTypes.Drone
                                If Drones Is Nothing Then Drones = New Collection
                                Drones.Add(New user_balance_item With {
                                              .Ware = tmpProduct.Ware,
                                              .Time = Time
                                              }, tmpProduct.Ware.Id)
                                tmpBalance = CType(Drones(tmpProduct.Ware.Id), user_balance_item)
                            Case xr_ware.WareTypes.Ship
                                If Ships Is Nothing Then Ships = New Collection
                                Ships.Add(New user_balance_item With {
                                              .Ware = tmpProduct.Ware,
                                              .Time = Time
                                              }, tmpProduct.Ware.Id)
                                tmpBalance = CType(Ships(tmpProduct.Ware.Id), user_balance_item)
                        End Select
                    End If

                    ' add value resource
                    Select Case tmpAmount
                        Case Is > 0
                            tmpBalance.Debit += tmpAmount
                        Case Is < 0
                            tmpBalance.Credit += tmpAmount
                    End Select
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resource needs of producing buildmodule fabrics over time seconds, as negative amounts.
    ''' Returns Nothing unless the station is a shipyard with a zone and at least one producing
    ''' buildmodule. A time of 0 means one shipyard cycle of the cluster.
    ''' </summary>
    Private Function Shipyard_Resources(ByVal time As Integer, ByVal method As CalculationStages) As Collection
        ' Both guards run before any work, so a station that is not a shipyard or has no zone
        ' gives no shipyard needs anywhere.
        If IsShipyard = False Then Return Nothing
        If Me.Zone Is Nothing Then Return Nothing

        If time = 0 Then
            ' Example: time 0 with ShipyardTime 1800 becomes 1800, so the time factor below is 1.
            time = Me.Zone.Sector.Cluster.ShipyardTime
        End If

        Dim tmpProducts As Collection = Nothing
        Dim tmpResource As user_product = Nothing
        Dim tmpStorage As user_resource = Nothing
        ' Buildmodules are created fresh on every call, so their Resources start empty and do not
        ' pile up across calls.
        Dim colBuildModules As Collection = Shipyard_Buildmodules(method)
        Dim bFound As Boolean = False
        Dim component As xr_ware_production = Nothing
        Dim tmpAmount As Single = 0

        ' Nothing when no producing buildmodule has ships to make.
        If colBuildModules Is Nothing Then Return Nothing

        For Each tmpBuildmodule As user_buildmodule In colBuildModules
            ' Number of ship wares the component makes; each needed amount is split evenly over
            ' them.
            Dim shipCount As Integer = tmpBuildmodule.Ships.Count
            ' Sums the primary inputs of every production of the fabric's component, per ware.
            For Each component In tmpBuildmodule.Fabric.Component.Productions
                If Not component.Primary Is Nothing Then
                    ' add buildmodule primary resources
                    For Each tmpPrimary As xr_ware_resource In component.Primary
                        bFound = False
                        If Not tmpBuildmodule.Resources Is Nothing Then
                            For Each tmpStorage In tmpBuildmodule.Resources
                                If tmpStorage.Ware.Id = tmpPrimary.Ware Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If bFound = False Then
                            tmpStorage = New user_resource
                            tmpStorage.Amount = tmpPrimary.Amount
                            ' The entry holds the ware definition looked up from the resource's
                            ' ware id and is keyed by that id.
                            tmpStorage.Ware = CType(xr.Wares.Item(tmpPrimary.Ware), xr_ware)
                            If tmpBuildmodule.Resources Is Nothing Then tmpBuildmodule.Resources = New Collection
                            tmpBuildmodule.Resources.Add(tmpStorage, tmpPrimary.Ware)
                        Else
                            ' Example: two productions needing 50 and 70 of one ware give 120 for
                            ' this buildmodule.
                            tmpStorage.Amount += tmpPrimary.Amount
                        End If
                    Next
                End If
            Next
            If tmpBuildmodule.Resources IsNot Nothing Then
                For Each tmpStorage In tmpBuildmodule.Resources
                    bFound = False

                    If tmpProducts IsNot Nothing Then
                        For Each tmpResource In tmpProducts
                            If tmpStorage.Ware.Id = tmpResource.Ware.Id Then
                                bFound = True
                                Exit For
                            End If
                        Next
                    End If
                    ' Gives the share per ship, scaled to time and rounded to one decimal. For
                    ' example, 120 units for 4 ships with time 3600 and ShipyardTime 1800 give 120
                    ' / 4 * 2 = 60, stored as -60.
                    tmpAmount = CSng(Math.Round(tmpStorage.Amount / shipCount * (time / Me.Zone.Sector.Cluster.ShipyardTime), 1))
                    ' Stored negative, like every need in this class.
                    tmpAmount *= -1

                    If bFound = False Then
                        tmpResource = New user_product
                        tmpResource.Amount = tmpAmount
                        tmpResource.Effect = 1
                        tmpResource.Time = time
                        tmpResource.Ware = tmpStorage.Ware(CStr(1))
                        If tmpProducts Is Nothing Then tmpProducts = New Collection
                        tmpProducts.Add(tmpResource, tmpStorage.Ware.Id)
                    Else
                        ' The same ware from another buildmodule is summed here and averaged
                        ' below.
                        tmpResource.Amount += tmpAmount
                    End If
                Next
            End If
        Next

        ' do resources calculation for each ship
        If tmpProducts IsNot Nothing Then
            For Each tmpResource In tmpProducts
                ' Averages over the buildmodules. Two modules needing -60 each sum to -120, and
                ' -120 / 2 gives -60, again rounded to one decimal.
                tmpResource.Amount = CSng(tmpResource.Amount / colBuildModules.Count)
                ' Rounded again after averaging. Example: three modules summing -100 give -33.33,
                ' stored as -33.3.
                tmpResource.Amount = CSng(Math.Round(tmpResource.Amount, 1))
            Next
        End If

        Return tmpProducts
    End Function

    ''' <summary>
    ''' Lists producing buildmodule fabrics together with the ships their component makes.
    ''' ForExistsStates skips stages that do not exist yet, ForNewStages skips existing ones, and
    ''' ForAllStages takes both. A fabric whose component yields no products is left out.
    ''' </summary>
    Private Function Shipyard_Buildmodules(ByVal method As CalculationStages) As Collection
        ' Stays Nothing until the first buildmodule is found.
        Dim tmpLists As Collection = Nothing

        If Not mSequences Is Nothing Then
            For Each tmpSequence As user_sequence In mSequences
                If Not tmpSequence.Stages Is Nothing Then
                    For Each tmpStage As user_stage In tmpSequence.Stages
                        If tmpStage.HasFabric = True Then
                            ' check fabrics at this stage
                            If method = CalculationStages.ForExistsStates AndAlso tmpStage.Exists = False Then Continue For
                            If method = CalculationStages.ForNewStages AndAlso tmpStage.Exists = True Then Continue For
                            For Each tmpFabric As user_fabric In tmpStage.Fabrics
                                ' Only fabrics of type buildmodule in the Producing state count,
                                ' so a stopped or off buildmodule adds no needs.
                                If tmpFabric.Type = "buildmodule" And tmpFabric.State = user_fabric.ProductionState.Producing Then
                                    ' The component's products for this station give the ships the
                                    ' buildmodule makes; Nothing skips the fabric.
                                    Dim tmpProducts As Collection = user.Component_Products(Me, tmpFabric.Component)
                                    If Not tmpProducts Is Nothing Then
                                        Dim tmpBuildmodule As New user_buildmodule With {
                                            .Fabric = tmpFabric,
                                            .Ships = New Collection
                                        }
                                        For Each tmpProduct As user_product In tmpProducts
                                            ' Ships holds ware definitions without keys; only its
                                            ' Count is read in Shipyard_Resources.
                                            tmpBuildmodule.Ships.Add(xr.Wares(tmpProduct.Ware.Id))
                                        Next

                                        If tmpLists Is Nothing Then tmpLists = New Collection
                                        ' Added without a key; the Count of this collection is the
                                        ' divisor for averaging in Shipyard_Resources.
                                        tmpLists.Add(tmpBuildmodule)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If

        Return tmpLists
    End Function

#End Region

#Region "Properties Trade"

    ''' <summary>
    ''' Net trade per ware from offers: buy offers add a negative Credit and sell offers a positive
    ''' Debit, with Time 1 and Method "balance". Offers with amount 0 are skipped.
    ''' </summary>
    Public Function Balance_Offers(Optional ByVal AveragePriceCheckMask As String = "") As Collection
        ' Stays Nothing until the first kept offer, so the function returns Nothing when no offer
        ' passes.
        Dim tmpBalances As Collection = Nothing
        ' Either list may be Nothing; each is tested before use.
        Dim tmpOffersBuy As Collection = Offers.Buy()
        Dim tmpOffersSell As Collection = Offers.Sell()
        Dim tmpWare As xr_ware = Nothing
        Dim tmpAmount As Long = 0
        Dim tmpBalance As user_balance_item = Nothing
        Dim bFound As Boolean = False

        If tmpOffersBuy Is Nothing = False Then
            For Each tmpOfferItem As user_offers_item In tmpOffersBuy
                ' The ware must be known, since its Id and average price are read below.
                tmpWare = xr.Wares(tmpOfferItem.WareId)
                tmpAmount = tmpOfferItem.Amount
                If tmpAmount = 0 Then Continue For

                ' compare AveragePrice
                Dim bAveragePriceOK As Boolean = False
                ' The mask combines <, = and > against the ware's average price, so "<=" keeps
                ' offers at or below average. An empty mask keeps every offer.
                If Len(AveragePriceCheckMask) Then
                    ' InStr gives the character's position, 0 when absent, and And combines it
                    ' with the comparison. Example: mask > keeps a buy offer priced 120 against
                    ' average 100 and drops one priced 80.
                    If InStr(AveragePriceCheckMask, "<") And tmpOfferItem.Price < tmpWare.Price.Average Then bAveragePriceOK = True
                    If InStr(AveragePriceCheckMask, "=") And tmpOfferItem.Price = tmpWare.Price.Average Then bAveragePriceOK = True
                    If InStr(AveragePriceCheckMask, ">") And tmpOfferItem.Price > tmpWare.Price.Average Then bAveragePriceOK = True
                Else
                    bAveragePriceOK = True
                End If
                If bAveragePriceOK = False Then Continue For

                tmpBalance = Nothing
                bFound = False
                If Not tmpBalances Is Nothing Then
                    For Each tmpBalance In tmpBalances
                        If tmpBalance.Ware.Id = tmpWare.Id Then
                            bFound = True
                            Exit For
                        End If
                    Next
                End If

                ' Buys are stored as negative Credit. Example: buy offers of 500 and 200 for one
                ' ware give Credit -700.
                If bFound = False Then
                    If tmpBalances Is Nothing Then tmpBalances = New Collection
                    ' The item's Ware is a new xr_ware_production carrying the first offer's
                    ' amount, not the ware definition.
                    tmpBalances.Add(New user_balance_item With {
                               .Ware = New xr_ware_production With {
                                   .Id = tmpWare.Id,
                                   .Amount = tmpAmount,
                                   .Time = 1,
                                   .Method = "balance"
                               },
                               .Credit = tmpAmount * (-1)
                           }, tmpWare.Id)
                Else
                    tmpBalance.Credit += tmpAmount * (-1)
                End If
            Next
        End If

        If tmpOffersSell Is Nothing = False Then
            For Each tmpOfferItem As user_offers_item In tmpOffersSell
                tmpWare = xr.Wares(tmpOfferItem.WareId)
                tmpAmount = tmpOfferItem.Amount
                If tmpAmount = 0 Then Continue For

                ' compare AveragePrice
                Dim bAveragePriceOK As Boolean = False
                If Len(AveragePriceCheckMask) Then
                    If InStr(AveragePriceCheckMask, "<") And tmpOfferItem.Price < tmpWare.Price.Average Then bAveragePriceOK = True
                    If InStr(AveragePriceCheckMask, "=") And tmpOfferItem.Price = tmpWare.Price.Average Then bAveragePriceOK = True
                    If InStr(AveragePriceCheckMask, ">") And tmpOfferItem.Price > tmpWare.Price.Average Then bAveragePriceOK = True
                Else
                    bAveragePriceOK = True
                End If
                If bAveragePriceOK = False Then Continue For

                tmpBalance = Nothing
                bFound = False
                If Not tmpBalances Is Nothing Then
                    For Each tmpBalance In tmpBalances
                        If tmpBalance.Ware.Id = tmpWare.Id Then
                            bFound = True
                            Exit For
                        End If
                    Next
                End If

                ' Sells are stored as positive Debit. Example: sell offers of 200 and 300 for one
                ' ware give Debit 500.
                If bFound = False Then
                    If tmpBalances Is Nothing Then tmpBalances = New Collection
                    tmpBalances.Add(New user_balance_item With {
                               .Ware = New xr_ware_production With {
                                   .Id = tmpWare.Id,
                                   .Amount = tmpAmount,
                                   .Time = 1,
                                   .Method = "balance"
                               },
                               .Debit = tmpAmount
                           }, tmpWare.Id)
                Else
                    tmpBalance.Debit += tmpAmount
                End If
            Next
        End If

        Return tmpBalances
    End Function

    ''' <summary>
    ''' Same as Balance_Offers but split into four group collections owned by the caller and created
    ''' on first use; wares of other groups are ignored.
    ''' </summary>
    Public Sub Balance_Offers_Groups(ByRef Economies As Collection,
                                     ByRef Weapons As Collection,
                                     ByRef Drones As Collection,
                                     ByRef Ships As Collection,
                                     Optional ByVal AveragePriceCheckMask As String = "")
        Dim tmpOffersBuy As Collection = Offers.Buy()
        Dim tmpOffersSell As Collection = Offers.Sell()
        Dim tmpWare As xr_ware = Nothing
        Dim tmpAmount As Long = 0
        Dim tmpBalance As user_balance_item = Nothing
        Dim bFound As Boolean = False

        If tmpOffersBuy Is Nothing = False Then
            For Each tmpOfferItem As user_offers_item In tmpOffersBuy
                tmpWare = xr.Wares(tmpOfferItem.WareId)
                tmpAmount = tmpOfferItem.Amount
                If tmpAmount = 0 Then Continue For

                ' compare AveragePrice
                Dim bAveragePriceOK As Boolean = False
                If Len(AveragePriceCheckMask) Then
                    If InStr(AveragePriceCheckMask, "<") And tmpOfferItem.Price < tmpWare.Price.Average Then bAveragePriceOK = True
                    If InStr(AveragePriceCheckMask, "=") And tmpOfferItem.Price = tmpWare.Price.Average Then bAveragePriceOK = True
                    If InStr(AveragePriceCheckMask, ">") And tmpOfferItem.Price > tmpWare.Price.Average Then bAveragePriceOK = True
                Else
                    bAveragePriceOK = True
                End If
                If bAveragePriceOK = False Then Continue For

                tmpBalance = Nothing
                bFound = False
                ' The group chooses the target collection, and an existing item is searched only
                ' there.
                Select Case tmpWare.Group
                    Case xr_ware.WareTypes.Economy
                        If Not Economies Is Nothing Then
                            For Each tmpBalance In Economies
                                If tmpBalance.Ware.Id = tmpWare.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        ' Example: a first Economy buy offer of 400 creates Economies if needed
                        ' and adds an item with Credit -400.
                        If bFound = False Then
                            If Economies Is Nothing Then Economies = New Collection
                            Economies.Add(New user_balance_item With {
                                          .Ware = New xr_ware_production With {
                                              .Id = tmpWare.Id,
                                              .Amount = tmpAmount,
                                              .Time = 1,
                                              .Method = "balance"
                                          },
                                          .Credit = tmpAmount * (-1)
                                      }, tmpWare.Id)
                        Else
                            tmpBalance.Credit += tmpAmount * (-1)
                        End If
                    Case xr_ware.WareTypes.Weapon
                        If Not Weapons Is Nothing Then
                            For Each tmpBalance In Weapons
                                If tmpBalance.Ware.Id = tmpWare.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If bFound = False Then
                            If Weapons Is Nothing Then Weapons = New Collection
                            Weapons.Add(New user_balance_item With {
                                          .Ware = New xr_ware_production With {
                                              .Id = tmpWare.Id,
                                              .Amount = tmpAmount,
                                              .Time = 1,
                                              .Method = "balance"
                                          },
                                          .Credit = tmpAmount * (-1)
                                      }, tmpWare.Id)
                        Else
                            tmpBalance.Credit += tmpAmount * (-1)
                        End If
                    Case xr_ware.WareTypes.Drone
                        If Not Drones Is Nothing Then
                            For Each tmpBalance In Drones
                                If tmpBalance.Ware.Id = tmpWare.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If bFound = False Then
                            If Drones Is Nothing Then Drones = New Collection
                            Drones.Add(New user_balance_item With {
                                          .Ware = New xr_ware_production With {
                                              .Id = tmpWare.Id,
                                              .Amount = tmpAmount,
                                              .Time = 1,
                                              .Method = "balance"
                                          },
                                          .Credit = tmpAmount * (-1)
                                      }, tmpWare.Id)
                        Else
                            tmpBalance.Credit += tmpAmount * (-1)
                        End If
                    Case xr_ware.WareTypes.Ship
                        If Not Ships Is Nothing Then
                            For Each tmpBalance In Ships
                                If tmpBalance.Ware.Id = tmpWare.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If bFound = False Then
                            If Ships Is Nothing Then Ships = New Collection
                            Ships.Add(New user_balance_item With {
                                          .Ware = New xr_ware_production With {
                                              .Id = tmpWare.Id,
                                              .Amount = tmpAmount,
                                              .Time = 1,
                                              .Method = "balance"
                                          },
                                          .Credit = tmpAmount * (-1)
                                      }, tmpWare.Id)
                        Else
                            tmpBalance.Credit += tmpAmount * (-1)
                        End If
                End Select
            Next
        End If

        If tmpOffersSell Is Nothing = False Then
            For Each tmpOfferItem As user_offers_item In tmpOffersSell
                tmpWare = xr.Wares(tmpOfferItem.WareId)
                tmpAmount = tmpOfferItem.Amount
                If tmpAmount = 0 Then Continue For

                ' compare AveragePrice
                Dim bAveragePriceOK As Boolean = False
                If Len(AveragePriceCheckMask) Then
                    If InStr(AveragePriceCheckMask, "<") And tmpOfferItem.Price < tmpWare.Price.Average Then bAveragePriceOK = True
                    If InStr(AveragePriceCheckMask, "=") And tmpOfferItem.Price = tmpWare.Price.Average Then bAveragePriceOK = True
                    If InStr(AveragePriceCheckMask, ">") And tmpOfferItem.Price > tmpWare.Price.Average Then bAveragePriceOK = True
                Else
                    bAveragePriceOK = True
                End If
                If bAveragePriceOK = False Then Continue For

                tmpBalance = Nothing
                bFound = False
                ' Sell offers go to the same group collections, as Debit.
                Select Case tmpWare.Group
                    Case xr_ware.WareTypes.Economy
                        If Not Economies Is Nothing Then
                            For Each tmpBalance In Economies
                                If tmpBalance.Ware.Id = tmpWare.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If bFound = False Then
                            If Economies Is Nothing Then Economies = New Collection
                            Economies.Add(New user_balance_item With {
                                          .Ware = New xr_ware_production With {
                                              .Id = tmpWare.Id,
                                              .Amount = tmpAmount,
                                              .Time = 1,
                                              .Method = "balance"
                                          },
                                          .Debit = tmpAmount
                                      }, tmpWare.Id)
                        Else
                            tmpBalance.Debit += tmpAmount
                        End If
                    Case xr_ware.WareTypes.Weapon
                        If Not Weapons Is Nothing Then
                            For Each tmpBalance In Weapons
                                If tmpBalance.Ware.Id = tmpWare.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If bFound = False Then
                            If Weapons Is Nothing Then Weapons = New Collection
                            Weapons.Add(New user_balance_item With {
                                          .Ware = New xr_ware_production With {
                                              .Id = tmpWare.Id,
                                              .Amount = tmpAmount,
                                              .Time = 1,
                                              .Method = "balance"
                                          },
                                          .Debit = tmpAmount
                                      }, tmpWare.Id)
                        Else
                            tmpBalance.Debit += tmpAmount
                        End If
                    Case xr_ware.WareTypes.Drone
                        If Not Drones Is Nothing Then
                            For Each tmpBalance In Drones
                                If tmpBalance.Ware.Id = tmpWare.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If bFound = False Then
                            If Drones Is Nothing Then Drones = New Collection
                            Drones.Add(New user_balance_item With {
                                          .Ware = New xr_ware_production With {
                                              .Id = tmpWare.Id,
                                              .Amount = tmpAmount,
                                              .Time = 1,
                                              .Method = "balance"
                                          },
                                          .Debit = tmpAmount
                                      }, tmpWare.Id)
                        Else
                            tmpBalance.Debit += tmpAmount
                        End If
                    Case xr_ware.WareTypes.Ship
                        If Not Ships Is Nothing Then
                            For Each tmpBalance In Ships
                                If tmpBalance.Ware.Id = tmpWare.Id Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If bFound = False Then
                            If Ships Is Nothing Then Ships = New Collection
                            Ships.Add(New user_balance_item With {
                                          .Ware = New xr_ware_production With {
                                              .Id = tmpWare.Id,
                                              .Amount = tmpAmount,
                                              .Time = 1,
                                              .Method = "balance"
                                          },
                                          .Debit = tmpAmount
                                      }, tmpWare.Id)
                        Else
                            tmpBalance.Debit += tmpAmount
                        End If
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' A copy of the given trade wares: TradeWares drops wares and sets limits on it, so the bundled
    ''' trade data and the station's Trades stay as they were between calls.
    ''' </summary>
    Private Shared Function CopyTradeWares(ByVal source As Collection) As Collection
        If source Is Nothing Then Return Nothing
        Dim copy As New Collection
        For Each ware As xr_tradestation_ware In source
            ' Each copy is keyed by WareId, so TradeWares can remove entries by ware id and the
            ' sort can rebuild by it.
            copy.Add(New xr_tradestation_ware With {.WareId = ware.WareId, .AllowBuy = ware.AllowBuy, .AllowSell = ware.AllowSell, .Limit = ware.Limit}, ware.WareId)
        Next
        Return copy
    End Function

    ''' <summary>
    ''' Returns the station's trade wares as new copies ordered by Get_Lang text: the explicit
    ''' Trades when set, otherwise, for an NPC station, trade-station wares minus the station's own
    ''' products and needs. NPC stations also get limits from buy offers and current stock.
    ''' </summary>
    Public Function TradeWares() As Collection
        Dim tmpTradeWares As Collection = Nothing

        ' Trades, when set, overrides the derived list, whether or not the station is an NPC
        ' station.
        If Trades Is Nothing Then
            ' Without Trades and without an NPC zone the result stays Nothing.
            If mZone_For_NPC_Station IsNot Nothing Then
                Dim stationId As String = mId
                ' With a StationType, wares are looked up by type and no station id is passed.
                If StationType IsNot Nothing Then stationId = Nothing
                tmpTradeWares = CopyTradeWares(xr.TradeStations.GetTradestationWares(stationId, StationType))
                If Not tmpTradeWares Is Nothing Then
                    Dim tmpWares As Collection = Nothing
                    For tmpLoop = 1 To 2
                        Select Case tmpLoop
                            Case 1
                                ' All-fabric lists, so wares of fabrics that are not producing are
                                ' dropped too; the second pass reads the merged supply list.
                                tmpWares = mProductsALL
                            Case 2
                                tmpWares = Me.mResourcesALL
                        End Select
                        If Not tmpWares Is Nothing Then
                            For Each tmpProduct As user_product In tmpWares
                                ' Wares the station itself makes or uses are dropped from the
                                ' trade list. Collection.Remove raises for a missing key, and that
                                ' error is ignored here.
                                Try
                                    tmpTradeWares.Remove(tmpProduct.Ware.Id)
                                Catch ex As Exception

                                End Try
                            Next
                        End If
                    Next
                End If
            End If
        Else
            tmpTradeWares = CopyTradeWares(Trades)
        End If

        ' set limits
        If mZone_For_NPC_Station IsNot Nothing And tmpTradeWares IsNot Nothing And Offers IsNot Nothing Then
            ' Limits are set only for NPC stations. With a buy offer the limit becomes its desired
            ' amount plus the stock already in storage; without one, the stock is added to the
            ' current limit. Only the copies made above are changed.
            For Each tradeware As xr_tradestation_ware In tmpTradeWares
                Dim offerItem As user_offers_item = Offers.Buy(tradeware.WareId)
                If offerItem IsNot Nothing Then
                    ' Example: with a buy offer desiring 1000 and 250 in storage, the limit ends
                    ' as 1250.
                    tradeware.Limit = offerItem.Desired
                End If
                ' Example: without a buy offer, a limit of 500 and 100 in storage give 600.
                tradeware.Limit += GetExistsWare(tradeware.WareId)
            Next
        End If

        ' SORT by language
        If tmpTradeWares IsNot Nothing Then
            Dim chain As New SortedList(Of String, xr_tradestation_ware)
            For Each tmpLoopWare As xr_tradestation_ware In tmpTradeWares
                ' Every ware id must be known, and a repeated Get_Lang text makes SortedList.Add
                ' raise.
                chain.Add(xr.Get_Lang(xr.Wares(tmpLoopWare.WareId).name), tmpLoopWare)
            Next
            tmpTradeWares = New Collection
            For Each tmpResultLoop As KeyValuePair(Of String, xr_tradestation_ware) In chain
                tmpTradeWares.Add(tmpResultLoop.Value, tmpResultLoop.Value.WareId)
            Next
        End If

        Return tmpTradeWares
    End Function

    ''' <summary>
    ''' Returns the station's buy price when one above 0 is set, otherwise the ware's average price,
    ''' and 0 for an unknown ware.
    ''' </summary>
    Public Property Price_Buy(ByVal wareId As String) As Long
        Get
            Dim ware As xr_ware = xr.Wares(wareId)
            Dim tmpPrice As user_station_price = Nothing
            Dim bFound As Boolean = False

            ' An unknown ware reads as 0, before Prices is searched.
            If ware Is Nothing Then Return 0
            If Prices IsNot Nothing Then
                For Each tmpPrice In Prices
                    If tmpPrice.WareId = wareId Then
                        bFound = True
                        Exit For
                    End If
                Next
            End If
            ' Example: a stored buy of 0 with a sell of 500 reads as the ware's average price.
            If bFound Then
                If tmpPrice.Buy > 0 Then
                    Return tmpPrice.Buy
                Else
                    Return ware.Price.Average
                End If
            Else
                Return ware.Price.Average
            End If
        End Get
        Set(value As Long)
            ' Setting clamps the price to the ware's Min and Max; for example, Min 100 and Max 200
            ' turn 250 into 200. A value of 0 or less clears the buy price, but the entry is
            ' removed only when the sell price is also 0. Prices becomes Nothing once empty, so
            ' readers must check for Nothing.
            Dim ware As xr_ware = xr.Wares(wareId)
            Dim tmpPrice As user_station_price = Nothing
            Dim Price As Long = value
            Dim bFound As Boolean = False

            ' An unknown ware is ignored and no entry is made.
            If ware Is Nothing Then Return
            If Prices IsNot Nothing Then
                For Each tmpPrice In Prices
                    If tmpPrice.WareId = wareId Then
                        bFound = True
                        Exit For
                    End If
                Next
            End If
            If bFound Then
                If Price > 0 Then
                    If Price < ware.Price.Min Then Price = ware.Price.Min
                    If Price > ware.Price.Max Then Price = ware.Price.Max
                    tmpPrice.Buy = Price
                Else
                    tmpPrice.Buy = 0
                    If tmpPrice.Sell = 0 Then
                        Prices.Remove(tmpPrice.WareId)
                        If Prices.Count = 0 Then Prices = Nothing
                    End If
                End If
            Else
                ' A new entry is made only for a positive price, so setting 0 on a ware without an
                ' entry changes nothing.
                If Price > 0 Then
                    If Price < ware.Price.Min Then Price = ware.Price.Min
                    If Price > ware.Price.Max Then Price = ware.Price.Max
                    tmpPrice = New user_station_price With {
                        .WareId = wareId,
                        .Buy = Price
                    }
                    If Prices Is Nothing Then Prices = New Collection
                    Prices.Add(tmpPrice, tmpPrice.WareId)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as Price_Buy, for the sell price.
    ''' </summary>
    Public Property Price_Sell(ByVal wareId As String) As Long
        Get
            Dim ware As xr_ware = xr.Wares(wareId)
            Dim tmpPrice As user_station_price = Nothing
            Dim bFound As Boolean = False

            If ware Is Nothing Then Return 0
            If Prices IsNot Nothing Then
                For Each tmpPrice In Prices
                    If tmpPrice.WareId = wareId Then
                        bFound = True
                        Exit For
                    End If
                Next
            End If
            If bFound Then
                If tmpPrice.Sell > 0 Then
                    Return tmpPrice.Sell
                Else
                    ' A stored sell of 0, which an entry holding only a buy price has, reads as
                    ' the average.
                    Return ware.Price.Average
                End If
            Else
                Return ware.Price.Average
            End If
        End Get
        Set(value As Long)
            ' Same rules as the Price_Buy setter with buy and sell swapped.
            Dim ware As xr_ware = xr.Wares(wareId)
            Dim tmpPrice As user_station_price = Nothing
            Dim Price As Long = value
            Dim bFound As Boolean = False

            If ware Is Nothing Then Return
            If Prices IsNot Nothing Then
                For Each tmpPrice In Prices
                    If tmpPrice.WareId = wareId Then
                        bFound = True
                        Exit For
                    End If
                Next
            End If
            If bFound Then
                If Price > 0 Then
                    If Price < ware.Price.Min Then Price = ware.Price.Min
                    If Price > ware.Price.Max Then Price = ware.Price.Max
                    tmpPrice.Sell = Price
                Else
                    tmpPrice.Sell = 0
                    If tmpPrice.Buy = 0 Then
                        Prices.Remove(tmpPrice.WareId)
                        If Prices.Count = 0 Then Prices = Nothing
                    End If
                End If
            Else
                ' Example: with Min 100 and Max 200, setting 50 on a ware without an entry stores
                ' a sell of 100.
                If Price > 0 Then
                    If Price < ware.Price.Min Then Price = ware.Price.Min
                    If Price > ware.Price.Max Then Price = ware.Price.Max
                    tmpPrice = New user_station_price With {
                        .WareId = wareId,
                        .Sell = Price
                    }
                    If Prices Is Nothing Then Prices = New Collection
                    Prices.Add(tmpPrice, tmpPrice.WareId)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sums stock over every stage that has storage, whether the stage is used or not.
    ''' </summary>
    Public Function GetExistsWare(ByVal WareId As String) As Long
        Dim tmpAmount As Long = 0

        If mSequences IsNot Nothing Then
            For Each tmpSequence As user_sequence In mSequences
                If tmpSequence.Stages IsNot Nothing Then
                    For Each tmpStage As user_stage In tmpSequence.Stages
                        If tmpStage.HasStorage Then
                            For Each tmpStorage As user_storage In tmpStage.Storages
                                ' Each storage reports its own stock of the ware, and the amounts
                                ' are summed as Long.
                                tmpAmount += tmpStorage.GetWareExist(WareId)
                            Next
                        End If
                    Next
                End If
            Next
        End If
        Return tmpAmount
    End Function

    ''' <summary>
    ''' Takes one hour (3600 s) of every ware over all fabrics, with secondaries included even when
    ''' the specialist is off. A ware with any Debit counts as a product with that amount; otherwise
    ''' its Credit, turned positive, is the needed amount.
    ''' </summary>
    Public Function GetReservedWares() As Collection
        Dim tmpWare As xr_ware = Nothing
        Dim tmpWares As Collection = Nothing
        ' One hour over all fabrics, with secondaries included whenever the station has the
        ' secondaryresource specialist.
        Dim tmpBalances As Collection = Balance_New(3600, True, False)
        ' Storages builds a new collection on each read.
        Dim tmpStorages As Collection = Storages
        Dim tmpExists As Long
        Dim tmpAmount As Long
        Dim bIsProduct As Boolean

        '   1) evaluate necesary wares amount
        If tmpBalances Is Nothing Or tmpStorages Is Nothing Then Return Nothing
        ' Every balanced ware gets an entry, with its current stock from the storages.
        For Each tmpBalance As user_balance_item In tmpBalances
            tmpWare = xr.Wares(tmpBalance.Ware.Id)
            tmpExists = GetExistsWare(tmpBalance.Ware.Id)
            ' Wares unknown to the ware list are skipped.
            If tmpWare Is Nothing Then Continue For
            If tmpWares Is Nothing Then tmpWares = New Collection
            tmpAmount = 0
            bIsProduct = False
            If tmpBalance.Debit > 0 Then
                ' Example: Debit 300 and Credit -120 give Amount 300 as a product; Debit 0 and
                ' Credit -120 give Amount 120 as a resource.
                tmpAmount = CLng(tmpBalance.Debit)
                bIsProduct = True
            Else
                tmpAmount = CLng(-tmpBalance.Credit)
            End If
            ' Reserved starts at 0; StoragesReserve sets it later.
            tmpWares.Add(New user_storage_ware With {
                .Amount = tmpAmount,
                .Exists = tmpExists,
                .Reserved = 0,
                .Ware = tmpWare,
                .IsProduct = bIsProduct
            }, tmpWare.Id)
        Next

        ' SORT by language
        If tmpWares IsNot Nothing Then
            Dim chain As New SortedList(Of String, user_storage_ware)
            For Each tmpStorageware As user_storage_ware In tmpWares
                ' The ware id is appended so two wares with the same translated name still get
                ' distinct keys.
                chain.Add(xr.Get_Lang(tmpStorageware.Ware.Name) & " _" & tmpStorageware.Ware.Id, tmpStorageware)
            Next
            tmpWares = New Collection
            For Each tmpResultLoop As KeyValuePair(Of String, user_storage_ware) In chain
                ' Stored again under ware id after ordering.
                tmpWares.Add(tmpResultLoop.Value, tmpResultLoop.Value.Ware.Id)
            Next
        End If

        Return tmpWares
    End Function

    ''' <summary>
    ''' Volume is amount times unit volume. With a CargoType, only wares whose Transport occurs
    ''' inside CargoType are counted.
    ''' </summary>
    Public Function WaresVolume(ByVal ReservedWares As Collection, Optional ByVal CargoType As String = "") As Long
        Dim tmpVolume As Long = 0

        If ReservedWares Is Nothing Then Return 0

        For Each tmpWare As user_storage_ware In ReservedWares
            If CargoType = "" Then
                ' Example: 300 units of volume 10 add 3000.
                tmpVolume += tmpWare.Amount * tmpWare.Ware.Volume
            Else
                ' The test is whether the ware's Transport text occurs inside CargoType, the same
                ' test StoragesReserve uses.
                If InStr(CargoType, tmpWare.Ware.Transport) Then
                    tmpVolume += tmpWare.Amount * tmpWare.Ware.Volume
                End If
            End If
        Next

        WaresVolume = tmpVolume
    End Function

    ''' <summary>
    ''' An empty CargoType sums all cargo bays; otherwise only bays whose type equals CargoType
    ''' exactly are counted.
    ''' </summary>
    Public Function StoragesVolume(Optional ByVal CargoType As String = "") As Long
        Dim tmpLoop As Collection = Nothing
        Dim tmpVolume As Long = 0
        Dim tmpVolumeWithoutReserve As Long = 0

        tmpLoop = Storages
        If tmpLoop Is Nothing Then Return 0
        For Each tmpPart As xr_part_cargobay In tmpLoop
            tmpVolumeWithoutReserve += tmpPart.Cargo
            ' Example: one bay type of 6000 and another of 4000 give 10000 with no CargoType, and
            ' 6000 when the first type is passed.
            If CargoType <> "" AndAlso tmpPart.Type = CargoType Then
                tmpVolume += tmpPart.Cargo
            End If
        Next
        If CargoType = "" Then
            StoragesVolume = tmpVolumeWithoutReserve
        Else
            StoragesVolume = tmpVolume
        End If
    End Function

    ''' <summary>
    ''' Splits the reserved wares over the cargo-bay types: for each type it records capacity, a
    ''' loading factor and a reserve factor, and writes each ware's Reserved amount as one hour of
    ''' that ware stretched by the reserve factor.
    ''' </summary>
    Public Function StoragesReserve() As Collection
        '   1) get exists storages
        '   2) get reserved wares
        '   3) compute if transport types
        '      uniquely define resource flows
        '      evaluate storage loaded factor
        '      evaluate storage reserve factor
        '      evaluate ware resererve amount

        Dim tmpCollection As New Collection
        ' One hour of each ware the station makes or needs, together with its current stock.
        Dim tmpWares As Collection = GetReservedWares()
        Dim tmpLoadFactor As Double = 0
        Dim tmpReserveFactor As Double = 0
        ' Total volume of all those wares, whatever their transport.
        Dim tmpVolume As Long = WaresVolume(tmpWares)
        ' One entry per cargo type, already merged by Storages.
        Dim tmpCol As Collection = Storages
        Dim tmpPartFactor As Single
        Dim tmpStorage As user_station_storage

        ' Returns Nothing when there are no reserved wares, no cargo bays, or the wares need no
        ' volume; the last case also keeps the division below from dividing by 0.
        If tmpWares Is Nothing Or tmpCol Is Nothing Or tmpVolume = 0 Then Return Nothing

        ' The load factor is total cargo volume over the volume one hour of wares needs. For
        ' example, 10000 cargo for 4000 volume of wares gives 2.5.
        tmpLoadFactor = CDbl(StoragesVolume()) / CDbl(tmpVolume)
        ' With no cargo volume at all there is nothing to reserve.
        If tmpLoadFactor = 0 Then Return Nothing
        ' Rounded to five decimals before it scales the types.
        tmpLoadFactor = Math.Round(tmpLoadFactor, 5)
        For Each tmpPart As xr_part_cargobay In tmpCol
            ' tmpLoadFactor is for all cargo types together, we need perform calculation for each type
            tmpPartFactor = CSng(WaresVolume(tmpWares, tmpPart.Type) * tmpLoadFactor / tmpPart.Cargo)
            tmpPartFactor = CSng(Math.Round(tmpPartFactor, 5))
            ' A part factor above 1 means this type's wares, scaled by the load factor, would
            ' exceed its cargo, so the reserve factor is cut to make them fit exactly. For
            ' example, type wares 3000 with load 2.5 and cargo 5000 give a part factor of 7500 /
            ' 5000 = 1.5 and a reserve of 2.5 / 1.5 = 1.66667, and 3000 * 1.66667 = 5000.
            If tmpPartFactor > 1 Then
                tmpReserveFactor = tmpLoadFactor / tmpPartFactor
            Else
                tmpReserveFactor = tmpLoadFactor
            End If
            tmpReserveFactor = Math.Round(tmpReserveFactor, 5)

            ' LoadingFactor is reported capped at 1, after the reserve factor has already been
            ' taken from the uncapped value.
            If tmpPartFactor > 1 Then tmpPartFactor = 1
            tmpStorage = New user_station_storage With {
                .ReserveFactor = tmpReserveFactor,
                .LoadingFactor = tmpPartFactor,
                .Type = tmpPart.Type,
                .Volume = tmpPart.Cargo,
                .Wares = New Collection
            }

            For Each tmpWare As user_storage_ware In tmpWares
                ' Same InStr test as WaresVolume, so the wares listed match the volume counted for
                ' this type.
                If InStr(tmpPart.Type, tmpWare.Ware.Transport) Then
                    ' Reserved is written on the user_storage_ware object itself, so a ware
                    ' matching several cargo types keeps the value of the last type processed. For
                    ' example, Amount 300 with factor 1.66667 gives 500 after truncation.
                    tmpWare.Reserved = CLng(Math.Truncate(tmpWare.Amount * tmpReserveFactor))
                    tmpStorage.Wares.Add(tmpWare, tmpWare.Ware.Id)
                End If
            Next
            ' Keyed by type; a ware whose transport matches several types appears in each of their
            ' Wares.
            tmpCollection.Add(tmpStorage, tmpStorage.Type)
        Next
        Return tmpCollection
    End Function

    ''' <summary>
    ''' A ware is a product when the station makes it on any fabric, or when a trade ware allows
    ''' selling it.
    ''' </summary>
    Public Function IsProduct(ByVal wareId As String) As Boolean
        Dim tmpTrades As Collection = Nothing

        ' mProductsALL is already netted, so a ware the station makes but consumes in full is not
        ' found here.
        If mProductsALL IsNot Nothing Then
            For Each tmpUserProduct As user_product In mProductsALL
                If tmpUserProduct.Ware.Id = wareId Then Return True
            Next
        End If

        ' TradeWares rebuilds and sorts its list on each call.
        tmpTrades = TradeWares()
        If tmpTrades IsNot Nothing Then
            For Each tmpTradeWare As xr_tradestation_ware In tmpTrades
                If tmpTradeWare.WareId = wareId And tmpTradeWare.AllowSell = True Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' A ware is a resource when the station consumes it, holds a secondary flag for it whether
    ''' used or not, or has a trade ware allowing it to be bought.
    ''' </summary>
    Public Function IsResource(ByVal wareId As String) As Boolean
        Dim tmpTrades As Collection = Nothing

        ' mResourcesALL is the merged supply list of all fabrics.
        If mResourcesALL IsNot Nothing Then
            For Each tmpUserProduct As user_product In mResourcesALL
                If tmpUserProduct.Ware.Id = wareId Then Return True
            Next
        End If

        ' Any flag counts, including flags of unused stages and flags switched off.
        If SecondaryResourcesFlags IsNot Nothing Then
            For Each tmpUserFlag As user_secondaryresource_flag In SecondaryResourcesFlags
                If tmpUserFlag.Id = wareId Then Return True
            Next
        End If

        tmpTrades = TradeWares()
        If tmpTrades IsNot Nothing Then
            For Each tmpTradeWare As xr_tradestation_ware In tmpTrades
                If tmpTradeWare.WareId = wareId And tmpTradeWare.AllowBuy = True Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds the secondary-resource flags from the station definition. Existing flags keep Used
    ''' and are first marked not Initialized. Only wares that are secondary inputs of a used stage
    ''' are marked Initialized again, and new ones start unused, so a user's choice survives a stage
    ''' being switched off.
    ''' </summary>
    Private Sub InitializeSecondaryResourcesFlags()
        ' Without a definition for Id the flags are left exactly as they are.
        Dim sourceStation As xr_station = user.Station_GetById(Id)

        If sourceStation IsNot Nothing Then
            If mSecondaryResourceFlags Is Nothing Then
                ' A station without flags starts with an empty collection.
                mSecondaryResourceFlags = New Collection
            Else
                For Each tmpFlag As user_secondaryresource_flag In mSecondaryResourceFlags
                    tmpFlag.Initialized = False
                Next
            End If
            If sourceStation.Sequences IsNot Nothing Then
                For Each tmpSequence As xr_sequence In sourceStation.Sequences
                    If tmpSequence.Stages IsNot Nothing Then
                        For Each tmpstage As xr_stage In tmpSequence.Stages
                            ' Stage use comes from this station's sequence with the same id and
                            ' its stage with the matching index.
                            Dim stageUsed As Boolean = False
                            If mSequences IsNot Nothing Then
                                For Each userSequence As user_sequence In mSequences
                                    If userSequence.Id = tmpSequence.Id And userSequence.Stages IsNot Nothing Then
                                        For Each userStage As user_stage In userSequence.Stages
                                            ' Definition stage ids are numeric and match the user
                                            ' stage indexes.
                                            If userStage.Index = CInt(tmpstage.Id) And userStage.Used Then
                                                stageUsed = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                            If tmpstage.Components IsNot Nothing Then
                                For Each tmpComponent As xr_component In tmpstage.Components
                                    If tmpComponent.Productions IsNot Nothing Then
                                        For Each production As xr_ware_production In tmpComponent.Productions
                                            ' Example: a used stage whose production lists a
                                            ' secondary ware adds a flag with Used False the first
                                            ' time, and a later rebuild only marks it Initialized.
                                            If production.Secondary IsNot Nothing AndAlso production.Secondary.Count > 0 And stageUsed Then
                                                For Each tmpSecondary As xr_ware_resource In production.Secondary
                                                    Dim foundedFlag As Boolean = False
                                                    For Each flag As user_secondaryresource_flag In mSecondaryResourceFlags
                                                        If flag.Id = tmpSecondary.Ware Then
                                                            ' An existing flag keeps its Used value and is
                                                            ' marked Initialized again.
                                                            flag.Initialized = True
                                                            foundedFlag = True
                                                            Exit For
                                                        End If
                                                    Next
                                                    If foundedFlag = False Then
                                                        mSecondaryResourceFlags.Add(New user_secondaryresource_flag With {
                                                            .Id = tmpSecondary.Ware,
                                                            .Used = False,
                                                            .Initialized = True
                                                        }, tmpSecondary.Ware)
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If

            ' SORT by language
            If mSecondaryResourceFlags IsNot Nothing AndAlso mSecondaryResourceFlags.Count > 0 Then
                ' Flags of stages no longer used stay in the list, with Initialized False.
                Dim chain As New SortedList(Of String, user_secondaryresource_flag)
                For Each flag As user_secondaryresource_flag In mSecondaryResourceFlags
                    ' Every flag id must be a known ware, and a repeated Get_Lang text makes
                    ' SortedList.Add raise.
                    chain.Add(xr.Get_Lang(xr.Wares(flag.Id).Name), flag)
                Next
                mSecondaryResourceFlags = New Collection
                For Each tmpResultLoop As KeyValuePair(Of String, user_secondaryresource_flag) In chain
                    mSecondaryResourceFlags.Add(tmpResultLoop.Value, tmpResultLoop.Value.Id)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Per-ware secondary flags, keyed by ware id after each rebuild; SecondaryUsed decides which
    ''' secondaries enter the lists.
    ''' </summary>
    Private mSecondaryResourceFlags As Collection = Nothing

    ''' <summary>
    ''' Direct access to the flag collection; Clone uses it to give the copy its own flags.
    ''' </summary>
    Public Property SecondaryResourcesFlags As Collection
        Get
            Return mSecondaryResourceFlags
        End Get
        Set(ByVal value As Collection)
            mSecondaryResourceFlags = value
        End Set
    End Property

    ''' <summary>
    ''' An unknown ware id reads as not used.
    ''' </summary>
    Public Property SecondaryUsed(ByVal ResourceId As String) As Boolean
        Get
            If mSecondaryResourceFlags IsNot Nothing Then
                For Each tmpFlag As user_secondaryresource_flag In mSecondaryResourceFlags
                    If tmpFlag.Id = ResourceId Then Return tmpFlag.Used
                Next
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Without flags, setting does nothing.
            If mSecondaryResourceFlags IsNot Nothing Then
                For Each tmpFlag As user_secondaryresource_flag In mSecondaryResourceFlags
                    ' Acts only on a real change of value.
                    If tmpFlag.Id = ResourceId And tmpFlag.Used <> value Then
                        tmpFlag.Used = value
                        If Specialist("secondaryresource") IsNot Nothing Then
                            ' Assigning the specialist's Used to itself runs its setter again
                            ' without changing the value.
                            Specialist("secondaryresource").Used = Specialist("secondaryresource").Used
                        End If
                        ' The complex is only marked changed; this setter does not call Initialize
                        ' itself, so the station's secondary lists follow on the next Initialize.
                        If mComplex IsNot Nothing Then
                            mComplex.IsChanged = True
                        End If
                    End If
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' True when any secondary flag belonged to a used stage at the last rebuild.
    ''' </summary>
    Public ReadOnly Property SecondaryAviable As Boolean
        Get
            Dim aviable As Boolean = False
            If mSecondaryResourceFlags IsNot Nothing Then
                For Each tmpFlag As user_secondaryresource_flag In mSecondaryResourceFlags
                    ' Stops at the first flag marked Initialized.
                    If tmpFlag.Initialized Then
                        aviable = True
                        Exit For
                    End If
                Next
            End If
            Return aviable
        End Get
    End Property

    ''' <summary>
    ''' WaresId is a space-separated list of ware ids. Outer spaces are trimmed, and ids already in
    ''' Trades are not added again.
    ''' </summary>
    Public Sub AddTrades(ByVal WaresId As String)
        Dim tmpPos As Integer
        Dim tmpWaresId As String
        Dim tmpWaresIdCollection As String
        Dim bFounded As Boolean

        If WaresId Is Nothing Then Return

        tmpWaresIdCollection = Trim(WaresId)
        tmpWaresId = ""
        tmpPos = 0
        bFounded = False
        Do
            ' Splits on the first space each time. Example: w1 w2 yields w1, then w2, after which
            ' the remaining text is empty and the loop ends.
            tmpPos = InStr(tmpWaresIdCollection, " ")
            If tmpPos > 0 Then
                tmpWaresId = Strings.Mid(tmpWaresIdCollection, 1, tmpPos - 1)
                tmpWaresIdCollection = Strings.Mid(tmpWaresIdCollection, tmpPos + 1)
            Else
                tmpWaresId = tmpWaresIdCollection
                tmpWaresIdCollection = ""
            End If
            bFounded = False
            If Trades IsNot Nothing Then
                For Each tmpTrade As xr_tradestation_ware In Trades
                    If tmpTrade.WareId = tmpWaresId Then
                        ' The scan continues after a match; the flag simply stays True.
                        bFounded = True
                    End If
                Next
            End If
            If bFounded = False Then
                If Trades Is Nothing = True Then Trades = New Collection
                ' New trade wares carry only WareId; SetTradesOperation and SetTradesLimit fill in
                ' the rest.
                Trades.Add(New xr_tradestation_ware With {
                    .WareId = tmpWaresId
                }, tmpWaresId)
            End If
        Loop While Len(tmpWaresIdCollection)
    End Sub

    ''' <summary>
    ''' Only the exact lowercase words buy and sell have an effect. They only grant a permission and
    ''' never clear one, and ids not in Trades are ignored.
    ''' </summary>
    Public Sub SetTradesOperation(ByVal WaresId As String, ByVal Operation As String)
        Dim tmpPos As Integer
        Dim tmpWaresId As String
        Dim tmpWaresIdCollection As String

        If WaresId Is Nothing Or Operation Is Nothing Then Return

        tmpWaresIdCollection = Trim(WaresId)
        tmpWaresId = ""
        tmpPos = 0
        Do
            tmpPos = InStr(tmpWaresIdCollection, " ")
            If tmpPos > 0 Then
                tmpWaresId = Strings.Mid(tmpWaresIdCollection, 1, tmpPos - 1)
                tmpWaresIdCollection = Strings.Mid(tmpWaresIdCollection, tmpPos + 1)
            Else
                tmpWaresId = tmpWaresIdCollection
                tmpWaresIdCollection = ""
            End If
            If Not Trades Is Nothing Then
                For Each tmpTrade As xr_tradestation_ware In Trades
                    If tmpTrade.WareId = tmpWaresId Then
                        ' Example: SetTradesOperation("w1 w2", "buy") sets AllowBuy on both wares
                        ' when both are in Trades.
                        Select Case Operation
                            Case "buy"
                                tmpTrade.AllowBuy = True
                            Case "sell"
                                tmpTrade.AllowSell = True
                        End Select
                    End If
                Next
            End If
        Loop While Len(tmpWaresIdCollection)
    End Sub

    ''' <summary>
    ''' Amounts of 0 or less are ignored, so a limit cannot be cleared through this method.
    ''' </summary>
    Public Sub SetTradesLimit(ByVal WaresId As String, ByVal Amount As Long)
        Dim tmpPos As Integer
        Dim tmpWaresId As String
        Dim tmpWaresIdCollection As String

        ' Returns before parsing when there are no ids or the amount is 0 or less.
        If WaresId Is Nothing Or Amount <= 0 Then Return

        tmpWaresIdCollection = Trim(WaresId)
        tmpWaresId = ""
        tmpPos = 0
        Do
            tmpPos = InStr(tmpWaresIdCollection, " ")
            If tmpPos > 0 Then
                tmpWaresId = Strings.Mid(tmpWaresIdCollection, 1, tmpPos - 1)
                tmpWaresIdCollection = Strings.Mid(tmpWaresIdCollection, tmpPos + 1)
            Else
                tmpWaresId = tmpWaresIdCollection
                tmpWaresIdCollection = ""
            End If
            If Not Trades Is Nothing Then
                For Each tmpTrade As xr_tradestation_ware In Trades
                    If tmpTrade.WareId = tmpWaresId Then
                        ' Stores the limit on the Trades entry itself; TradeWares later adds stock
                        ' to copies only, so this stored value stays as set.
                        tmpTrade.Limit = Amount
                    End If
                Next
            End If
        Loop While Len(tmpWaresIdCollection)
    End Sub

#End Region

End Class
