''' <summary>
''' Models a galaxy as a tree of clusters, sectors and zones, next to a flat list of jump ways and
''' an optional list of factions, and answers questions about it by walking that tree. Most counters
''' and flags ask each cluster and sum or combine the answers, while key lookups compare
''' case-insensitively and return the first match or Nothing. ChangeNPCStations and
''' NPCStationWithSpecialists go down every level to NPC stations, both those listed in a zone
''' directly and those held by NPC build sites. InitializeJumpways needs clusters and jump ways
''' filled first, because it resolves each destination through the tree to link a gate to its jump
''' way. Size is worked out once from cluster positions and then cached. A small specialist class
''' with an id, a name and an effects collection follows.
''' </summary>
Public Class xr_universe_galaxy
#Region "Свойства"
    Private mId As String
    Private mRef As String
    Private mName As String
    ''' <summary>
    ''' Created in the constructor and handed out as is by Clusters, so callers fill the galaxy by
    ''' adding xr_universe_cluster items to this same collection.
    ''' </summary>
    Private mClusters As Collection
    Private mJumpways As Collection
    ''' <summary>
    ''' Filled lazily by Size and never cleared here, so clusters added after the first call to Size
    ''' do not change the cached bounds.
    ''' </summary>
    Private mSize As xr_universe_size
    ''' <summary>
    ''' Stays Nothing until assigned from outside; until then Faction returns Nothing for every id.
    ''' </summary>
    Public Factions As Collection = Nothing
    Public IsStandartGalaxy As Boolean = True
#End Region
#Region "Собственности"
    ''' <summary>
    ''' Walks every NPC station and switches specialists and fabrics on its flags: secondary with
    ''' secondaryFlag sets only the "secondaryresource" specialist, specilistes with specilistesFlag
    ''' sets every other specialist except "sunlight", and turnOnFabrics sets fabrics of used stages
    ''' to Producing.
    ''' </summary>
    Public Sub ChangeNPCStations(turnOnFabrics As Boolean, secondary As Boolean, secondaryFlag As Boolean, specilistes As Boolean, specilistesFlag As Boolean)
        ' With all three switches off nothing could change, so the walk is skipped; the two Flag
        ' values only matter when their switch is on.
        If (Not turnOnFabrics And Not secondary And Not specilistes) Then : Exit Sub : End If
        ' NPCStationsCount walks all clusters once, which spares the nested loops when the galaxy
        ' has no NPC stations.
        If (Not NPCStationsCount > 0) Then : Exit Sub : End If
        For Each cluster As xr_universe_cluster In mClusters
            For Each sector As xr_universe_sector In cluster.Sectors
                For Each zone As xr_universe_zone In sector.Zones
                    If (zone.NPCStationsCount > 0) Then
                        For Each station As xr_universe_npc_station In zone.NPC_Stations
                            If (Not station.Station Is Nothing) Then
                                If (Not station.Station.Specialists Is Nothing) Then
                                    For Each specialist As user_specialist In station.Station.Specialists
                                        ' Example with secondary=True, secondaryFlag=False,
                                        ' specilistes=True, specilistesFlag=True:
                                        ' "secondaryresource" gets Used=False, "sunlight" is left
                                        ' unchanged, and every other specialist gets Used=True;
                                        ' Continue For skips the generic assignment below for the
                                        ' first two ids.
                                        Select Case specialist.Id
                                            Case "secondaryresource"
                                                If (secondary) Then
                                                    specialist.Used = secondaryFlag
                                                    Continue For
                                                Else : Continue For
                                                End If
                                            Case "sunlight"
                                                Continue For
                                        End Select
                                        If (specilistes) Then
                                            specialist.Used = specilistesFlag
                                        End If
                                    Next
                                End If
                                ' Fabric switching applies only to stations in zone.NPC_Stations;
                                ' the build-site stations handled below only have their
                                ' specialists changed.
                                If (turnOnFabrics AndAlso station.Station.HasFabrics = True) Then
                                    For Each seq As user_sequence In station.Station.Sequences
                                        For Each stage As user_stage In seq.Stages
                                            ' Or does not short-circuit, so HasFabric is still
                                            ' called on unused stages; either test failing skips
                                            ' the stage.
                                            If (Not stage.Used Or Not stage.HasFabric()) Then : Continue For : End If
                                            For Each fabric As user_fabric In stage.Fabrics
                                                ' A fabric in the Calculating state keeps that
                                                ' state, while every other state becomes Producing.
                                                If (fabric.State <> user_fabric.ProductionState.Calculating) Then : fabric.State = user_fabric.ProductionState.Producing : End If
                                            Next
                                        Next
                                    Next
                                End If
                            End If
                        Next
                    End If
                    ' This block runs even when the zone's own NPCStationsCount is zero, because
                    ' stations on NPC build sites are reached through the buildcon and not through
                    ' NPC_Stations.
                    If Not zone.BuildconsNPC Is Nothing Then
                        For Each buildcon As xr_universe_buildcon In zone.BuildconsNPC
                            If (Not buildcon.NPC_Station Is Nothing) Then
                                If (Not buildcon.NPC_Station.Station Is Nothing) Then
                                    If (Not buildcon.NPC_Station.Station.Specialists Is Nothing) Then
                                        For Each specialist As user_specialist In buildcon.NPC_Station.Station.Specialists
                                            Select Case specialist.Id
                                                Case "secondaryresource"
                                                    If (secondary) Then
                                                        specialist.Used = secondaryFlag
                                                        Continue For
                                                    Else : Continue For
                                                    End If
                                                Case "sunlight"
                                                    Continue For
                                            End Select
                                            If (specilistes) Then
                                                specialist.Used = specilistesFlag
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            Next
        Next
    End Sub
#End Region
#Region "Свойства"
    ''' <summary>
    ''' Есть ли строения игрока
    ''' </summary>
    Public ReadOnly Property HasUserStations As Boolean
        Get
            ' Stops at the first cluster that reports user stations; with no clusters the answer
            ' is False.
            If Not mClusters Is Nothing Then
                For Each item As xr_universe_cluster In mClusters
                    If (item.HasUserStations) Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Строения игрока
    ''' </summary>
    Public ReadOnly Property UserStations
        Get
            ' Stays Nothing when no user station exists, so callers get Nothing rather than an
            ' empty collection; the property is untyped and returns Object.
            Dim result As Collection = Nothing
            If Not mClusters Is Nothing Then
                For Each cluster As xr_universe_cluster In mClusters
                    Dim stations As Collection = cluster.UserStations
                    If (Not stations Is Nothing) Then
                        For Each station As user_station In stations
                            If (result Is Nothing) Then : result = New Collection() : End If
                            ' Each station is stored under its Key, so two stations sharing a key
                            ' across clusters make Collection.Add throw.
                            result.Add(station, station.Key)
                        Next
                    End If
                Next
            End If
            Return result
        End Get
    End Property
    ''' <summary>
    ''' Есть ли существующие строения
    ''' </summary>
    Public ReadOnly Property HasExistsStations As Boolean
        Get
            ' Same early-exit scan as HasUserStations, but asks each cluster about existing
            ' stations.
            If Not mClusters Is Nothing Then
                For Each item As xr_universe_cluster In mClusters
                    If (item.HasExistsStations) Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Количество строений игрока
    ''' </summary>
    Public ReadOnly Property UserStationsCount As Integer
        Get
            ' Sums the per-cluster counts; the null check reads mClusters while the loop reads the
            ' Clusters property, and both are the same collection.
            Dim nResult As Integer = 0
            If (Not mClusters Is Nothing) Then
                For Each cluster As xr_universe_cluster In Clusters
                    nResult += cluster.UserStationsCount
                Next
            End If
            Return nResult
        End Get
    End Property
    ''' <summary>
    ''' Количество существующих строений
    ''' </summary>
    Public ReadOnly Property ExistsStationsCount As Integer
        Get
            Dim nResult As Integer = 0
            If (Not mClusters Is Nothing) Then
                For Each cluster As xr_universe_cluster In Clusters
                    nResult += cluster.ExistsStationsCount
                Next
            End If
            Return nResult
        End Get
    End Property
    ''' <summary>
    ''' Количество строений NPC
    ''' </summary>
    Public ReadOnly Property NPCStationsCount As Integer
        Get
            Dim nResult As Integer = 0
            If (Not mClusters Is Nothing) Then
                For Each cluster As xr_universe_cluster In Clusters
                    nResult += cluster.NPCStationsCount
                Next
            End If
            Return nResult
        End Get
    End Property
    ''' <summary>
    ''' Возвращает NPC станции в определённой галактике с конкретным специалистом
    ''' </summary>
    Public Function NPCStationWithSpecialists(SpecialistId As String) As Collection
        ' Clusters, sectors and zones that report no such specialist are pruned before any station
        ' is checked; the result is Nothing when nothing matches, and items are added without
        ' keys.
        Dim result As Collection = Nothing
        If Not mClusters Is Nothing Then
            For Each cluster As xr_universe_cluster In mClusters
                If (cluster.HasSpecialist(SpecialistId) = True) Then
                    For Each sector As xr_universe_sector In cluster.Sectors
                        If (sector.HasSpecialist(SpecialistId)) Then
                            For Each zone As xr_universe_zone In sector.Zones
                                If (zone.HasSpecialist(SpecialistId)) Then
                                    If Not zone.NPC_Stations Is Nothing Then
                                        For Each station As xr_universe_npc_station In zone.NPC_Stations
                                            If (station.HasSpecialist(SpecialistId) = True) Then
                                                If (result Is Nothing) Then : result = New Collection() : End If
                                                result.Add(station)
                                            End If
                                        Next
                                    End If
                                    ' Build-site stations are tested through their NPC_Station,
                                    ' and sites without one are skipped.
                                    If Not zone.BuildconsNPC Is Nothing Then
                                        For Each buildcon As xr_universe_buildcon In zone.BuildconsNPC
                                            If (Not buildcon.NPC_Station Is Nothing) Then
                                                If (buildcon.NPC_Station.HasSpecialist(SpecialistId)) Then
                                                    If (result Is Nothing) Then
                                                        result = New Collection()
                                                    End If
                                                    result.Add(buildcon.NPC_Station)
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Количество зон в галактике
    ''' </summary>
    Public ReadOnly Property ZonesCount As Integer
        Get
            ' Adds the sizes of every sector's zone collection; clusters or sectors whose
            ' collections are Nothing add zero.
            Dim nResult As Integer = 0
            If (Not mClusters Is Nothing) Then
                For Each cluster As xr_universe_cluster In Clusters
                    If (Not cluster.Sectors Is Nothing) Then
                        For Each sector As xr_universe_sector In cluster.Sectors
                            If (Not sector.Zones Is Nothing) Then
                                nResult += sector.Zones.Count
                            End If
                        Next
                    End If
                Next
            End If
            Return nResult
        End Get
    End Property
    ''' <summary>
    ''' Получение зоны по её имени
    ''' </summary>
    Default Public ReadOnly Property GetZoneByConnection(connection As String) As xr_universe_zone
        Get
            ' As the default property, galaxy("key") reaches this lookup; keys compare after
            ' LCase, so "Zone01" and "zone01" match the same zone.
            If Not mClusters Is Nothing Then
                For Each cluster As xr_universe_cluster In mClusters
                    If Not cluster.Sectors Is Nothing Then
                        For Each sector As xr_universe_sector In cluster.Sectors
                            If Not sector.Zones Is Nothing Then
                                For Each zone As xr_universe_zone In sector.Zones
                                    If LCase(zone.Key) = LCase(connection) Then : Return zone : End If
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
    ''' Поиск сектора по имени
    ''' </summary>
    Public ReadOnly Property GetSectorByConnection(connection As String) As xr_universe_sector
        Get
            If Not mClusters Is Nothing Then
                For Each cluster As xr_universe_cluster In mClusters
                    If Not cluster.Sectors Is Nothing Then
                        For Each sector As xr_universe_sector In cluster.Sectors
                            ' A sector is only compared when its Zones collection is set, so
                            ' sectors with Zones Nothing are never returned.
                            If Not sector.Zones Is Nothing Then
                                If LCase(sector.Key) = LCase(connection) Then : Return sector : End If
                            End If
                        Next
                    End If
                Next
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Количество пустых строительных площадок
    ''' </summary>
    Public ReadOnly Property EmptyBuildcons As Integer
        Get
            Dim nResult As Integer = 0
            If (Not mClusters Is Nothing) Then
                For Each item As xr_universe_cluster In mClusters
                    nResult += item.EmptyBuildcons
                Next
            End If
            Return nResult
        End Get
    End Property
    ''' <summary>
    ''' Кодовое имя галактики
    ''' </summary>
    Public Property Id() As String
        Get
            Return mId
        End Get
        Set(value As String)
            mId = value
        End Set
    End Property
    ''' <summary>
    ''' Ссылка на код галактики в текстовой базе данных
    ''' </summary>
    Public Property Ref() As String
        Get
            Return mRef
        End Get
        Set(value As String)
            mRef = value
        End Set
    End Property
    ''' <summary>
    ''' Название галактики
    ''' </summary>
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property
    ''' <summary>
    ''' Имя галактики, которое видит игрок
    ''' </summary>
    Public ReadOnly Property SystemName As String
        Get
            ' Passes the stored name through Get_Lang to get the text shown to the player.
            Return Get_Lang(mName)
        End Get
    End Property
    ''' <summary>
    ''' Созвездия
    ''' </summary>
    Public ReadOnly Property Clusters As Collection
        Get
            Return mClusters
        End Get
    End Property
    ''' <summary>
    ''' Возвращает конкретный кластер
    ''' </summary>
    Public ReadOnly Property Clusters(ClusterKey As String) As xr_universe_cluster
        Get
            ' Loops mClusters without a null check and relies on the constructor having created
            ' it; the match is on Key, case-insensitive.
            For Each item As xr_universe_cluster In mClusters
                If LCase(item.Key) = LCase(ClusterKey) Then
                    Return item
                End If
            Next
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Возвращает Кластер по его вещественному имени Id
    ''' </summary>
    Public ReadOnly Property GetClusterById(ClusterId As String) As xr_universe_cluster
        Get
            ' Matches on the cluster's Id rather than its Key, again ignoring case.
            For Each item As xr_universe_cluster In mClusters
                If LCase(item.Id) = LCase(ClusterId) Then
                    Return item
                End If
            Next
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Возвращает кластер по имени соединения
    ''' </summary>
    Public ReadOnly Property GetClusterByConnection(сonnection As String) As xr_universe_cluster
        Get
            ' Same Key match as Clusters(key) but guarded against a Nothing collection;
            ' InitializeJumpways resolves destinations through it.
            If Not mClusters Is Nothing Then
                For Each cluster As xr_universe_cluster In mClusters
                    If LCase(cluster.Key) = LCase(сonnection) Then
                        Return cluster
                    End If
                Next
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Все точки перемещения
    ''' </summary>
    Public Property JumpWays() As Collection
        Get
            Return mJumpways
        End Get
        Set(value As Collection)
            mJumpways = value
        End Set
    End Property
    ''' <summary>
    ''' Возвращение конкретной точки перемещения
    ''' </summary>
    Public ReadOnly Property JumpWays(Index As Integer) As xr_universe_jumpway
        Get
            ' VB Collection indexes start at 1; with three jump ways, Index 0 or 4 returns Nothing
            ' instead of throwing.
            If Index >= 1 And Index <= mJumpways.Count Then
                Return mJumpways.Item(Index)
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Возвращение конкретной точки перемещения
    ''' </summary>
    Public ReadOnly Property JumpWays(JumpWayKey As String) As xr_universe_jumpway
        Get
            For Each jumpway As xr_universe_jumpway In mJumpways
                ' Unlike the cluster, sector and zone lookups, this key comparison is
                ' case-sensitive.
                If jumpway.Key = JumpWayKey Then
                    Return jumpway
                End If
            Next
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Размер галактики
    ''' </summary>
    Public ReadOnly Property Size() As xr_universe_size
        Get
            ' Returns the cached bounds, so the loop below runs only on the first call.
            If Not IsNothing(mSize) Then
                Return mSize
            End If
            mSize = New xr_universe_size
            ' False until the first cluster seeds both corners, so later clusters are compared
            ' against real coordinates and not against fresh position objects.
            Dim m As Boolean = False
            Dim m_min As xr_universe_position = New xr_universe_position
            Dim m_max As xr_universe_position = New xr_universe_position
            For Each item As xr_universe_cluster In mClusters
                If Not m Then
                    Dim position As xr_universe_position = item.Position
                    m_max.X = position.X
                    m_min.X = position.X
                    m_max.Y = position.Y
                    m_min.Y = position.Y
                    m_max.Z = position.Z
                    m_min.Z = position.Z
                    position = Nothing
                    m = True
                Else
                    Dim position As xr_universe_position = item.Position
                    If position.X > m_max.X Then : m_max.X = position.X : End If
                    If position.X < m_min.X Then : m_min.X = position.X : End If
                    If position.Y > m_max.Y Then : m_max.Y = position.Y : End If
                    If position.Y < m_min.Y Then : m_min.Y = position.Y : End If
                    If position.Z > m_max.Z Then : m_max.Z = position.Z : End If
                    If position.Z < m_min.Z Then : m_min.Z = position.Z : End If
                    position = Nothing
                End If
            Next
            ' The box starts at the minimum corner and spans max minus min; clusters at X = -10, 5
            ' and 20 give X = -10 and Width = 30. With no clusters both corners stay as newly
            ' created positions.
            With mSize
                .X = m_min.X
                .Y = m_min.Y
                .Z = m_min.Z
                .Width = m_max.X - m_min.X
                .Height = m_max.Y - m_min.Y
                .Length = m_max.Z - m_min.Z
            End With
            Return mSize
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Конструктор класса
    ''' </summary>
    Sub New()
        ' Both collections exist from construction, so lookups that loop without null checks do
        ' not fail on an empty galaxy.
        mClusters = New Collection
        mJumpways = New Collection
    End Sub
    ''' <summary>
    ''' Выставление точек перехода между зонами
    ''' </summary>
    Public Sub InitializeJumpways()
        ' Each destination is resolved cluster, then sector, then zone, then gate by its Id; a
        ' missing level leaves that destination unlinked without error, and a gate named by
        ' several jump ways ends up holding the last one.
        If (Not mJumpways Is Nothing) Then
            For Each item As xr_universe_jumpway In mJumpways
                If Not item.Destinations Is Nothing Then
                    For Each dest In item.Destinations
                        Dim cluster As xr_universe_cluster = GetClusterByConnection(dest.Cluster)
                        Dim sector As xr_universe_sector = Nothing
                        Dim zone As xr_universe_zone = Nothing
                        Dim gate As xr_universe_zone_gate = Nothing
                        If (Not cluster Is Nothing) Then : sector = cluster.GetSectorByConnection(dest.Sector) : End If
                        If (Not sector Is Nothing) Then : zone = sector.GetZoneByConnection(dest.Zone) : End If
                        If (Not zone Is Nothing) Then : gate = zone.Gates(dest.Id) : End If
                        If (Not gate Is Nothing) Then : gate.Way = item : End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Количество работающих торговых кораблей у NPC
    ''' </summary>
    Public Function TradersNPC(Optional WareId As String = "") As Int64
        ' An empty WareId is passed through unchanged, and each cluster decides what it means;
        ' totals are Int64.
        Dim lResult As Int64 = 0
        If Not mClusters Is Nothing Then
            For Each item As xr_universe_cluster In mClusters
                lResult += item.TradersNPC(WareId)
            Next
        End If
        Return lResult
    End Function
    ''' <summary>
    ''' Количество грузоперевозчиков у NPC заданного товара
    ''' </summary>
    Public Function TradersNPC_Ware(WareId As String) As Int64
        ' Sums each cluster's carrier count for the given ware.
        Dim lResult As Int64 = 0
        If Not mClusters Is Nothing Then
            For Each item As xr_universe_cluster In mClusters
                lResult += item.TradersNPC_Ware(WareId)
            Next
        End If
        Return lResult
    End Function
    ''' <summary>
    ''' Количество работающих торговых кораблей у игрока
    ''' </summary>
    Public Function TradersUser(Optional WareId As String = "") As Int64
        ' Same summing as TradersNPC, but over each cluster's count for the player.
        Dim lResult As Int64 = 0
        If Not mClusters Is Nothing Then
            For Each item As xr_universe_cluster In mClusters
                lResult += item.TradersUser(WareId)
            Next
        End If
        Return lResult
    End Function
    ''' <summary>
    ''' Количество грузоперевозчиков у игрока заданного товара
    ''' </summary>
    Public Function TradersUser_Ware(WareId As String) As Int64
        ' Sums each cluster's count of the player's carriers for the given ware.
        Dim lResult As Int64 = 0
        If Not mClusters Is Nothing Then
            For Each item As xr_universe_cluster In mClusters
                lResult += item.TradersUser_Ware(WareId)
            Next
        End If
        Return lResult
    End Function
    ''' <summary>
    ''' Returns the first faction whose Id equals factionId exactly, case-sensitive, or Nothing when
    ''' none matches or Factions is unset.
    ''' </summary>
    Public Function Faction(factionId As String) As xr_universe_faction
        If Not Factions Is Nothing Then
            For Each item As xr_universe_faction In Factions
                If (item.Id = factionId) Then : Return item : End If
            Next
        End If
        Return Nothing
    End Function
End Class
''' <summary>
''' Класс описания специалиста
''' </summary>
Public Class xr_specialist
#Region "Свойства"
    Private mId As String
    Private mName As String
    ''' <summary>
    ''' Created in the constructor and exposed only through the read-only Effects, so callers add
    ''' effects to this same instance.
    ''' </summary>
    Private mEffects As Collection
    ''' <summary>
    ''' Кодовое имя специалиста
    ''' </summary>
    Public Property Id() As String
        Get
            Return mId
        End Get
        Set(value As String)
            mId = value
        End Set
    End Property

    ''' <summary>
    ''' Название специалиста
    ''' </summary>
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property
    ''' <summary>
    ''' Эффекты, которые оказывает специалист на склад, если использует его
    ''' </summary>
    Public ReadOnly Property Effects As Collection
        Get
            Return mEffects
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Конструктор класса
    ''' </summary>
    Sub New()
        ' Ensures Effects is never Nothing for a newly built specialist.
        mEffects = New Collection
    End Sub
End Class
