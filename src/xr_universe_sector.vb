' Models a sector that holds identifying text, a position, its parent cluster and collections of
' highways, regions and zones. Most station, specialist, ware and shipyard questions are answered
' by looping over the zones and either summing each zone's answer or stopping at the first zone
' that says yes. Size builds a bounding box from zone positions on first read and caches it.
' MiningResources uses that box and the cluster's regions to collect distinct wares from regions
' close enough to the sector, and Get_MiningResources re-sorts that result by localized name.
' Trader counters split the assigned trader collection by whether Owner equals "player".
Imports System.Math

Public Class xr_universe_sector

    'invariant
    Private mId As Object
    Private mKey As Object
    Private mRef As Object
    Private mName As String
    Private mShortName As String
    Private mDescription As String
    Private mPosition As New xr_universe_position
    Private mCluster As xr_universe_cluster
    ''' <summary>
    ''' The highway and region collections start empty but can be replaced through their setters.
    ''' The zone collection is created here and never replaced in this class, so zone loops run over
    ''' at worst an empty collection.
    ''' </summary>
    Private mHighWays As New Collection
    Private mRegions As New Collection
    Private mZones As New Collection
    Private mSunlight As Single
    ''' <summary>
    ''' Cache for Size; stays Nothing until Size is first read and is never cleared afterwards.
    ''' </summary>
    Private mSize As xr_universe_size
    ''' <summary>
    ''' Overwritten on every read of Get_MiningResources with the unsorted result of
    ''' MiningResources.
    ''' </summary>
    Private mResources As New Collection

    'variant
    Public Owner As String
    ''' <summary>
    ''' Stays Nothing until Traders is assigned; every trader counter then returns 0.
    ''' </summary>
    Private mTraders As Collection = Nothing
    'user stations
    Public ReadOnly Property HasUserStations As Boolean
        Get
            If mZones IsNot Nothing Then
                For Each zone As xr_universe_zone In mZones
                    If zone.HasUserStations Then Return True
                Next
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Merges each zone's user stations into one collection keyed by station.Key. It returns
    ''' Nothing rather than an empty collection when no zone has any. Two stations sharing a Key
    ''' would make Collection.Add raise an error.
    ''' </summary>
    Public ReadOnly Property UserStations As Object
        Get
            Dim cList As Collection = Nothing
            If mZones IsNot Nothing Then
                For Each zone As xr_universe_zone In mZones
                    Dim zList As Collection = zone.UserStations
                    If zList IsNot Nothing Then
                        For Each station As user_station In zList
                            ' The list is created only on the first station, which is what lets
                            ' callers tell "none" apart by testing for Nothing.
                            If IsNothing(cList) Then cList = New Collection
                            cList.Add(station, station.Key)
                        Next
                    End If
                Next
            End If
            Return cList
        End Get
    End Property
    Public ReadOnly Property HasExistsStations As Boolean
        Get
            If mZones IsNot Nothing Then
                For Each zone As xr_universe_zone In mZones
                    If zone.HasExistsStations Then Return True
                Next
            End If
            Return False
        End Get
    End Property
    Public ReadOnly Property UserStationsCount As Integer
        Get
            Dim c As Integer = 0
            If mZones IsNot Nothing Then
                For Each zone As xr_universe_zone In mZones
                    c = c + zone.UserStationsCount
                Next
            End If
            Return c
        End Get
    End Property
    Public ReadOnly Property ExistsStationsCount As Integer
        Get
            Dim c As Integer = 0
            If mZones IsNot Nothing Then
                For Each zone As xr_universe_zone In mZones
                    c = c + zone.ExistsStationsCount
                Next
            End If
            Return c
        End Get
    End Property
    Public ReadOnly Property NPCStationsCount As Integer
        Get
            Dim c As Integer = 0
            If mZones IsNot Nothing Then
                For Each zone As xr_universe_zone In Zones
                    c = c + zone.NPCStationsCount
                Next
            End If
            Return c
        End Get
    End Property

    ''' <summary>
    ''' True as soon as any zone reports the specialist; later zones are not asked.
    ''' </summary>
    Public Function HasSpecialist(ByVal SpecialistId As String) As Boolean
        If mZones IsNot Nothing Then
            For Each zone As xr_universe_zone In Zones
                If zone.HasSpecialist(SpecialistId) Then Return True
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Sum of every zone's own empty-buildcon count; 0 when there are no zones.
    ''' </summary>
    Public ReadOnly Property EmptyBuildcons As Integer
        Get
            Dim c As Integer = 0
            If mZones IsNot Nothing Then
                For Each zone As xr_universe_zone In mZones
                    c = c + zone.EmptyBuildcons
                Next
            End If
            Return c
        End Get
    End Property

    Public Property Id As String
        Get
            Return mId
        End Get
        Set (ByVal value As String)
            mId = value
        End Set
    End Property
    Public Property Key As String
        Get
            Return mKey
        End Get
        Set (ByVal value As String)
            mKey = value
        End Set
    End Property
    Public Property Ref As String
        Get
            Return mRef
        End Get
        Set (ByVal value As String)
            mRef = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return mName
        End Get
        Set (ByVal value As String)
            mName = value
        End Set
    End Property
    ''' <summary>
    ''' Localized name, with the localized short name in parentheses when a short name is stored. It
    ''' always carries a six-space prefix. Example: if Get_Lang gives "Alpha" and "AB (x)", the
    ''' result is "      Alpha (AB )", keeping the space before the cut.
    ''' </summary>
    Public ReadOnly Property SystemName As String
        Get
            Dim tName As String = xr.Get_Lang(mName)
            If Len(mShortName) = 0 Then
            Else
                Dim tShortName As String = xr.Get_Lang(mShortName)
                ' InStr returns 0 (False) when there is no "(", otherwise a 1-based position.
                ' Left(..., pos - 1) therefore drops the "(" and everything after it.
                If InStr(tShortName, "(") Then tShortName = Left(tShortName, InStr(tShortName, "(") - 1)
                tName = tName & " (" & tShortName & ")"
            End If
            Return Space(6) & tName
        End Get
    End Property
    ''' <summary>
    ''' The getter falls back to the localized full name when no short name is stored, and otherwise
    ''' trims from the first "(". The setter stores raw text, so a value read back can differ from
    ''' the one written.
    ''' </summary>
    Public Property ShortName As String
        Get
            If Len(mShortName) = 0 Then
                Return xr.Get_Lang(mName)
            Else
                Dim tShortName As String = xr.Get_Lang(mShortName)
                If InStr(tShortName, "(") Then tShortName = Left(tShortName, InStr(tShortName, "(") - 1)
                Return tShortName
            End If

        End Get
        Set (ByVal value As String)
            mShortName = value
        End Set
    End Property
    Public Property Description As String
        Get
            Return mDescription
        End Get
        Set (ByVal value As String)
            mDescription = value
        End Set
    End Property

    Public Property Sunlight As Single
        Get
            Return mSunlight
        End Get
        Set (ByVal value As Single)
            mSunlight = value
        End Set
    End Property
    Public Property Position As xr_universe_position
        Get
            Return mPosition
        End Get
        Set (ByVal value As xr_universe_position)
            mPosition = value
        End Set
    End Property
    Public Property Cluster As xr_universe_cluster
        Get
            Return mCluster
        End Get
        Set (ByVal value As xr_universe_cluster)
            mCluster = value
        End Set
    End Property
    Public Property HighWays As Collection
        Get
            Return mHighWays
        End Get
        Set (ByVal value As Collection)
            mHighWays = value
        End Set
    End Property
    Public Property Regions As Collection
        Get
            Return mRegions
        End Get
        Set (ByVal value As Collection)
            mRegions = value
        End Set
    End Property

    Public ReadOnly Property Zones As Collection
        Get
            Return mZones
        End Get
    End Property
    ''' <summary>
    ''' Case-insensitive linear scan on zone.Key. It returns Nothing when nothing matches. The
    ''' default Item property delegates here, so sector("key") finds a zone.
    ''' </summary>
    Public ReadOnly Property Zones(ByVal Key As String) As xr_universe_zone
        Get
            If IsNothing(mZones) Then
                Return Nothing
            Else
                For Each zone As xr_universe_zone In mZones
                    If LCase(zone.Key) = LCase(Key) Then Return zone
                Next
                Return Nothing
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Key As String) As xr_universe_zone
        Get
            Return Zones(Key)
        End Get
    End Property

    ''' <summary>
    ''' Matches on zone.Id rather than Key, also ignoring case; Nothing if no zone matches.
    ''' </summary>
    ReadOnly Property GetZoneById(ByVal ZoneId As String) As xr_universe_zone
        Get
            For Each zone As xr_universe_zone In mZones
                If LCase(zone.Id) = LCase(ZoneId) Then Return zone
            Next
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Requires exact equality of all three coordinates, so positions that differ only by rounding
    ''' do not match.
    ''' </summary>
    ReadOnly Property GetZoneByPosition(position As xr_universe_position) As xr_universe_zone
        Get
            If mZones IsNot Nothing Then
                For Each zone As xr_universe_zone In mZones
                    If zone.Position.X = position.X And zone.Position.Y = position.Y And zone.Position.Z = position.Z Then Return zone
                Next
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Same case-insensitive match on zone.Key as the keyed Zones property.
    ''' </summary>
    ReadOnly Property GetZoneByConnection(connection As String) As xr_universe_zone
        Get
            If mZones IsNot Nothing Then
                For Each zone As xr_universe_zone In mZones
                    If LCase(zone.Key) = LCase(connection) Then Return zone
                Next
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Bounding box of zone positions. X, Y and Z hold the lower corner; Width, Height and Length
    ''' hold the extents. Example: zones at (0,0,0) and (10,-5,20) give X=0, Y=-5, Z=0, Width=10,
    ''' Height=5, Length=20. Once computed it is cached, so zones added later are not reflected.
    ''' With no zones, both corners keep the values of a fresh xr_universe_position.
    ''' </summary>
    Public ReadOnly Property Size As xr_universe_size
        Get
            If Not IsNothing(mSize) Then Return mSize
            mSize = New xr_universe_size
            ' The first zone seeds both corners; each later zone only widens them.
            Dim bFirst As Boolean = False
            Dim lowerEdge As New xr_universe_position
            Dim upperEdge As New xr_universe_position
            For Each zone As xr_universe_zone In mZones
                If bFirst = False Then
                    With zone.Position
                        upperEdge.X = .X : lowerEdge.X = .X
                        upperEdge.Y = .Y : lowerEdge.Y = .Y
                        upperEdge.Z = .Z : lowerEdge.Z = .Z
                    End With
                    bFirst = True
                Else
                    With zone.Position
                        If .X > upperEdge.X Then upperEdge.X = .X
                        If .X < lowerEdge.X Then lowerEdge.X = .X
                        If .Y > upperEdge.Y Then upperEdge.Y = .Y
                        If .Y < lowerEdge.Y Then lowerEdge.Y = .Y
                        If .Z > upperEdge.Z Then upperEdge.Z = .Z
                        If .Z < lowerEdge.Z Then lowerEdge.Z = .Z
                    End With
                End If
            Next
            With mSize
                .X = lowerEdge.X
                .Y = lowerEdge.Y
                .Z = lowerEdge.Z
                .Width = upperEdge.X - lowerEdge.X
                .Height = upperEdge.Y - lowerEdge.Y
                .Length = upperEdge.Z - lowerEdge.Z
            End With
            Return mSize
        End Get
    End Property

    'resources
    Public Function MiningResources() As Collection
        ' Walks every region of the parent cluster. A region counts when the distance between its
        ' position and the sector position is at most its half-size plus the sector's extent.
        ' Wares of counted regions are collected once each by Id, in first-seen order. The result
        ' is Nothing when there is no cluster, no regions or no match.
        Dim cList As Collection = Nothing
        Dim region As xr_universe_region
        Dim dX, dY, dZ As Double
        Dim dSectorHalf, dRegionHalf As Double
        Dim bSector As Boolean
        Dim regionSize As xr_universe_size
        Dim ware, wareInList As xr_ware
        Dim bInList As Boolean
        If IsNothing(mCluster) Then Return Nothing

        If IsNothing(mCluster.Regions) Then Return Nothing

        cList = Nothing

        For Each region In mCluster.Regions

            'step 1. check that sectors boundary match the sphere of the region
            Dim regionCentre As New xr_universe_position
            regionCentre.X = region.Position.X : regionCentre.Y = region.Position.Y : regionCentre.Z = region.Position.Z
            ' The sector term takes the largest of Size's full Width, Height and Length without
            ' halving, unlike dRegionHalf below.
            dSectorHalf = Size.Width
            If Size.Height > dSectorHalf Then dSectorHalf = Size.Height
            If Size.Length > dSectorHalf Then dSectorHalf = Size.Length

            ' The offset is measured from the sector's Position, not from the lower corner held in
            ' Size.
            dX = region.Position.X - mPosition.X
            dY = region.Position.Y - mPosition.Y
            dZ = region.Position.Z - mPosition.Z
            bSector = False

            ' Sphere regions use their Radius; any other boundary uses half of the region's
            ' largest dimension. Example: with a sector extent of 20 and a sphere radius of 5, a
            ' distance of 24 is counted (24 <= 25) and a distance of 26 is not.
            Select Case region.BoundaryClass
                Case "sphere"
                    If Sqrt(dX * dX +
                            dY * dY +
                            dZ * dZ) <= (region.Radius + dSectorHalf) Then
                        bSector = True
                    End If
                Case Else
                    regionSize = region.Size
                    dRegionHalf = regionSize.Width / 2
                    If regionSize.Height / 2 > dRegionHalf Then dRegionHalf = regionSize.Height / 2
                    If regionSize.Length / 2 > dRegionHalf Then dRegionHalf = regionSize.Length / 2
                    'check distances
                    If Sqrt(dX * dX +
                            dY * dY +
                            dZ * dZ) <= (dRegionHalf + dSectorHalf) Then
                        bSector = True
                    End If
            End Select

            'step 2. region boundaries interact with sector
            If bSector Then
                '>> Add resources of this region to the list of available resources.
                For Each ware In region.Resources
                    '>> Add ware to list if not already.
                    bInList = False
                    ' Linear scan for an existing ware with the same Id. This keeps cList.Add
                    ' below from failing on a duplicate key when regions share wares.
                    If Not IsNothing(cList) Then
                        For Each wareInList In cList
                            If wareInList.Id = ware.Id Then
                                bInList = True
                                Exit For
                            End If
                        Next
                    End If
                    If Not bInList Then
                        If IsNothing(cList) Then cList = New Collection
                        cList.Add(ware, ware.Id)
                    End If
                Next
            End If
        Next

        Return cList
    End Function
    ''' <summary>
    ''' Recomputes MiningResources on every read rather than reusing mResources, then returns a new
    ''' collection ordered by localized ware name and keyed by Id. SortedList.Add raises an error if
    ''' two wares share a localized name.
    ''' </summary>
    Public ReadOnly Property Get_MiningResources() As Collection
        Get
            If IsNothing(mCluster) Then Return Nothing

            If IsNothing(mCluster.Regions) Then Return Nothing

            '>> Caching.
            mResources = MiningResources()
            If Not IsNothing(mResources) Then
                Dim wList As Collection = Nothing
                ' create list for sorting of resources by their names
                Dim sl As New SortedList(Of String, xr_ware)

                For Each ware As xr_ware In mResources
                    sl.Add(xr.Get_Lang(ware.Name), ware)
                Next
                ' loop resources by its names
                wList = New Collection
                ' Enumerating a SortedList yields its pairs in ascending key order, which sets the
                ' output order.
                For Each kvp As KeyValuePair(Of String, xr_ware) In sl
                    wList.Add(kvp.Value, kvp.Value.Id)
                Next
                Return wList
            Else
                Return Nothing
            End If

        End Get
    End Property
    ''' <summary>
    ''' A ware found in nearby mining regions counts as available regardless of faction or
    ''' reputation. Only otherwise are the zones asked, with both filters passed on.
    ''' </summary>
    Public Function WareAvailable(ByVal wareId As String,
                                  ByVal factionId As String,
                                  ByVal CheckReputation As Boolean) As Boolean
        Dim resourceList As Collection = MiningResources()
        If Not resourceList Is Nothing Then
            For Each mWare As xr_ware In resourceList
                If mWare.Id = wareId Then Return True
            Next
        End If
        If mZones Is Nothing Then Return False
        For Each zone As xr_universe_zone In mZones
            If zone.WareAvailable(wareId, factionId, CheckReputation) Then Return True
        Next
        Return False
    End Function
    'stations buys ware
    Public Function WareNeeded(ByVal wareId As String,
                               ByVal factionId As String,
                               ByVal CheckReputation As Boolean) As Boolean
        ' Only zones are consulted here; mining regions play no part in demand.
        If mZones Is Nothing Then Return False

        For Each zone As xr_universe_zone In mZones
            If zone.WareNeeded(wareId,
                               factionId,
                               CheckReputation) Then Return True
        Next

        Return False
    End Function

    'returns zone Ids (can be more than one)
    Public Function Get_RegionNearestZoneId(ByVal region As xr_universe_region) As Collection
        'check distances for seraching the nearest to the cluster central point

        Dim cList As New Collection()
        ' Computes the region's offset from the sector position, then the straight-line distance
        ' from that offset to each zone Position. It keeps the Ids of all zones tied at the
        ' minimum, starting a new list whenever a strictly closer zone appears. Example: an offset
        ' of (10,0,0) with zones at (8,0,0) and (12,0,0) returns both Ids. With no zones the
        ' result is an empty collection, not Nothing.
        Dim vDistance As New xr_universe_position
        Dim regionSize As xr_universe_size = region.Size
        Dim dMin, dMinCurrent As Double
        Dim dX, dY, dZ As Double
        Dim bFirst As Boolean
        'cluster central point
        vDistance.X = region.Position.X - mPosition.X
        vDistance.Y = region.Position.Y - mPosition.Y
        vDistance.Z = region.Position.Z - mPosition.Z
        bFirst = False
        'minimal distance
        If Not IsNothing(mZones) Then
            For Each zone As xr_universe_zone In mZones
                ' to central point
                dX = vDistance.X - zone.Position.X
                dY = vDistance.Y - zone.Position.Y
                dZ = vDistance.Z - zone.Position.Z
                dMinCurrent = Sqrt(dX * dX +
                                   dY * dY +
                                   dZ * dZ)

                If Not bFirst Then
                    ' The first zone sets the starting minimum unconditionally, so dMin never
                    ' compares against its default of 0.
                    dMin = dMinCurrent : cList.Add(zone.Id)
                    bFirst = True
                Else
                    If dMinCurrent < dMin Then
                        dMin = dMinCurrent : cList = New Collection : cList.Add(zone.Id)
                    ElseIf dMinCurrent = dMin Then
                        cList.Add(zone.Id)
                    End If
                End If
            Next
        End If
        Return cList
    End Function
    ''' <summary>
    ''' Scans every zone without stopping early; the result is True if any zone reports a shipyard.
    ''' </summary>
    Public ReadOnly Property HasShipyards As Boolean
        Get
            Dim bHas As Boolean = False
            If Not IsNothing(mZones) Then
                For Each zone As xr_universe_zone In mZones
                    If zone.HasShipyards() Then bHas = True
                Next
            End If
            Return bHas
        End Get
    End Property

    Public Sub New()
    End Sub
    Public Property Traders As Collection
        Get
            Return mTraders
        End Get
        Set(value As Collection)
            mTraders = value
        End Set
    End Property
    ''' <summary>
    ''' Counts traders whose Owner is anything but "player". When WareId is given, only traders
    ''' carrying a positive amount of that ware are counted.
    ''' </summary>
    Public Function TradersNPC(ByVal Optional WareId As String = "") As Long
        Dim c As Long = 0
        If mTraders IsNot Nothing Then
            For Each trader As user_trade_ship In mTraders
                If trader.Owner <> "player" Then
                    If WareId = "" Then
                        c = c + 1
                    Else
                        If trader.WareAmount(WareId) > 0 Then c = c + 1
                    End If
                End If
            Next
        End If
        Return c
    End Function
    ''' <summary>
    ''' Sums the non-player traders' amounts of the ware instead of counting ships.
    ''' </summary>
    Public Function TradersNPC_Ware(ByVal WareId As String) As Long
        Dim c As Long = 0
        If mTraders IsNot Nothing Then
            For Each trader As user_trade_ship In mTraders
                If trader.Owner <> "player" Then
                    c = c + trader.WareAmount(WareId)
                End If
            Next
        End If
        Return c
    End Function
    ''' <summary>
    ''' Mirror of TradersNPC for traders whose Owner is exactly "player".
    ''' </summary>
    Public Function TradersUser(  Optional WareId As String="") As Long
        Dim c As Long = 0
        If mTraders IsNot Nothing Then
            For Each trader As user_trade_ship In mTraders
                If trader.Owner = "player" Then
                    If WareId = "" Then
                        c = c + 1
                    Else
                        If trader.WareAmount(WareId) > 0 Then c = c + 1
                    End If
                End If
            Next
        End If
        Return c
    End Function
    ''' <summary>
    ''' Total amount of the ware carried by traders owned by "player"; 0 when Traders is unset.
    ''' </summary>
    Public Function TradersUser_Ware(  WareId As String) As Long
        Dim c As Long = 0
        If mTraders IsNot Nothing Then
            For Each trader As user_trade_ship In mTraders
                If trader.Owner = "player" Then
                    c = c + trader.WareAmount(WareId)

                End If
            Next
        End If
        Return c
    End function
End Class
