' Models one zone of the universe map: its identity strings, position, parent sector, and
' collections of connections, build slots, NPC stations and gates. Some values fall back up the
' hierarchy when unset: owner falls back to the sector, and sunlight to the sector and then the
' cluster. The properties about the player's stations read Form_Main.SelectedComplex on every call
' and look stations up by this zone's Key, so their answers follow whichever complex is selected.
' Size derives a bounding box from the positions of the zone's contents and caches it on first
' read. WareAvailable and WareNeeded scan NPC stations, user stations and sector mining resources,
' and skip NPC owners by their faction relation.
Option Explicit On
Option Infer Off

Public Class xr_universe_zone
    ''' <summary>
    ''' Held as Object and converted with CType in the Id, Key and Ref properties. Key is the value
    ''' the user-station lookups pass to StationsByZone.
    ''' </summary>
    Private mId, mKey, mRef As Object
    Private mName As String
    Private mDescription As String
    ''' <summary>
    ''' Created with the zone, so Position holds an object from the start until a caller assigns
    ''' another.
    ''' </summary>
    Private mPosition As New xr_universe_position
    ''' <summary>
    ''' Nothing until assigned. Owner and Sunlight fall back to the sector, and WareAvailable reads
    ''' its mining resources only when it is set.
    ''' </summary>
    Private mSector As xr_universe_sector = Nothing
    ''' <summary>
    ''' Holds objects of several types. Size uses only the buildcons, jump beacons and wormholes
    ''' among them.
    ''' </summary>
    Private mConnections As New Collection ' xr_universe_connection
    Private mBuildcons As New Collection ' xr_universe_buildcon
    ''' <summary>
    ''' Build slots that may carry an NPC station. An entry counts as a station only when its
    ''' NPC_Station is set.
    ''' </summary>
    Private mBuildconsNPC As New Collection ' xr_universe_buildcon
    ''' <summary>
    ''' Zero means unset, so the Sunlight getter then falls back to the sector and cluster.
    ''' </summary>
    Private mSunlight As Single = 0
    Private mNPC_Stations As New Collection  ' xr_universe_station
    Private mGates As New Collection  ' xr_universe_zone_gate
    ''' <summary>
    ''' Stays Nothing until the Size getter first runs, which fills it and keeps it.
    ''' </summary>
    Private mSize As xr_universe_size

    ''' <summary>
    ''' Declared without an instance; nothing in this class creates or reads it.
    ''' </summary>
    Public Buildanchors As Collection   ' Break point for build of zone
    Public UnknownGatePosition As Collection    ' List of unknown gate positions

    Private mOwner As String = Nothing
    ''' <summary>
    ''' Returns only the owner set on this zone, without the sector fallback, so it is Nothing when
    ''' only the sector supplies an owner.
    ''' </summary>
    Public Function GetOwnerValue() As String
        Return mOwner
    End Function
    Public Property Owner() As String
        Get
            ' Falls back to the sector's owner only when none was set here. With no sector either,
            ' the result is Nothing.
            If mOwner Is Nothing And Not mSector Is Nothing Then Return mSector.Owner
            Return mOwner
        End Get
        Set(ByVal value As String)
            mOwner = value
        End Set
    End Property

    Public ReadOnly Property HasUserStations() As Boolean
        Get
            ' True whenever StationsByZone returns a collection for this zone's Key, even an empty
            ' one. False when no complex is selected.
            Dim complex As user_complex = Form_Main.SelectedComplex
            If Not (complex Is Nothing) Then
                If Not (complex.StationsByZone(CType(mKey, String)) Is Nothing) Then
                    Return True
                End If
            End If
            Return False
        End Get
    End Property
    Public ReadOnly Property UserStations() As Collection
        Get
            Dim complex As user_complex = Form_Main.SelectedComplex
            If Not (complex Is Nothing) Then
                Return complex.StationsByZone(CType(mKey, String))
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property HasExistsStations() As Boolean
        Get
            ' Returns True at the first station whose Exists flag is set.
            Dim complex As user_complex = Form_Main.SelectedComplex
            If Not (complex Is Nothing) Then
                Dim zone As Collection = complex.StationsByZone(CType(mKey, String))
                If Not (zone Is Nothing) Then
                    For Each station As user_station In zone
                        If station.Exists Then Return True
                    Next
                End If
            End If
            Return False
        End Get
    End Property
    Public ReadOnly Property UserStationsCount() As Integer
        Get
            ' Counts every user station in the zone, whatever its Exists flag. ExistsStationsCount
            ' counts only the existing ones.
            Dim complex As user_complex = Form_Main.SelectedComplex
            If Not (complex Is Nothing) Then
                Dim zone As Collection = complex.StationsByZone(CType(mKey, String))
                If Not (zone Is Nothing) Then
                    Return zone.Count
                End If
            End If
            Return 0
        End Get
    End Property
    Public ReadOnly Property ExistsStationsCount() As Integer
        Get
            Dim sum As Integer = 0
            Dim complex As user_complex = Form_Main.SelectedComplex
            If Not (complex Is Nothing) Then
                Dim zone As Collection = complex.StationsByZone(CType(mKey, String))
                If Not (zone Is Nothing) Then
                    For Each station As user_station In zone
                        If station.Exists Then sum += 1
                    Next
                End If
            End If
            Return sum
        End Get
    End Property
    Public ReadOnly Property NPCStationsCount() As Integer
        Get
            ' Counts every entry of NPC_Stations plus the BuildconsNPC entries that have a station
            ' attached. For example, 2 NPC stations and 3 NPC buildcons, of which 1 has a station,
            ' give 3.
            Dim sum As Integer = 0
            For Each station As xr_universe_npc_station In NPC_Stations
                sum += 1
            Next
            For Each buildcon As xr_universe_buildcon In BuildconsNPC
                If Not IsNothing(buildcon.NPC_Station) Then sum += 1
            Next
            Return sum
        End Get
    End Property
    Public Function HasSpecialist(ByVal SpecialistId As String) As Boolean
        ' Checks the same two station sources as NPCStationsCount and returns True at the first
        ' station that reports the specialist.
        For Each npc_station As xr_universe_npc_station In NPC_Stations
            If npc_station.HasSpecialist(SpecialistId) Then Return True
        Next
        For Each buildcon As xr_universe_buildcon In BuildconsNPC
            If Not IsNothing(buildcon.NPC_Station) Then
                If buildcon.NPC_Station.HasSpecialist(SpecialistId) Then Return True
            End If
        Next
        Return False
    End Function
    Public ReadOnly Property EmptyBuildcons() As Integer
        Get
            ' Gives the build slots minus the selected complex's user stations in this zone; for
            ' example, 5 buildcons and 2 user stations give 3. The value is not clamped, so more
            ' stations than buildcons gives a negative count. With no complex selected, it is the
            ' full buildcon count.
            If Not (mBuildcons Is Nothing) Then
                Dim sum As Integer = mBuildcons.Count

                Dim complex As user_complex = Form_Main.SelectedComplex
                If Not (complex Is Nothing) Then
                    Dim zone As Collection = complex.StationsByZone(CType(mKey, String))
                    If Not (zone Is Nothing) Then
                        sum -= zone.Count
                    End If
                End If
                Return sum
            End If
            Return 0
        End Get
    End Property
    Public Property Id() As String
        Get
            ' CType of an unset Object field yields Nothing here, as it does for Key and Ref.
            Return CType(mId, String)
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property
    Public Property Key() As String
        Get
            Return CType(mKey, String)
        End Get
        Set(ByVal value As String)
            mKey = value
        End Set
    End Property
    Public Property Ref() As String
        Get
            Return CType(mRef, String)
        End Get
        Set(ByVal value As String)
            mRef = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property
    Public ReadOnly Property SystemName() As String
        Get
            ' Looks up the display text for mName through xr.Get_Lang, then prefixes nine spaces.
            Dim langName As String = xr.Get_Lang(mName)
            Return Space(9) & langName
        End Get
    End Property
    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property
    Public Property Sunlight() As Single
        Get
            ' Trace: zone 0, sector 0 and cluster 1.5 return 1.5; zone 0 and sector 0.8 return
            ' 0.8; any nonzero zone value wins. With no sector, an unset zone returns 0.
            If mSunlight = 0 Then
                If Not (mSector Is Nothing) Then
                    If mSector.Sunlight = 0 Then Return mSector.Cluster.Sunlight
                    Return mSector.Sunlight
                Else
                    Return mSunlight
                End If
            Else
                Return mSunlight
            End If
        End Get
        Set(ByVal value As Single)
            mSunlight = value
        End Set
    End Property
    Public Property Position() As xr_universe_position
        Get
            Return mPosition
        End Get
        Set(ByVal value As xr_universe_position)
            mPosition = value
        End Set
    End Property
    Public Property Sector() As xr_universe_sector
        Get
            Return mSector
        End Get
        Set(ByVal value As xr_universe_sector)
            mSector = value
        End Set
    End Property
    Public Property Connections() As Collection ' of xr_universe_connection objects
        Get
            Return mConnections
        End Get
        Set(ByVal value As Collection)
            mConnections = value
        End Set
    End Property
    Public ReadOnly Property Buildcons() As Collection
        Get
            ' Returns the live collection, so callers add and remove buildcons through it
            ' directly.
            Return mBuildcons
        End Get
    End Property
    ''' <summary>
    ''' Default property, so zone(key) finds a buildcon by key. The comparison ignores case through
    ''' LCase, the first match wins, and Nothing means no match.
    ''' </summary>
    Default Public ReadOnly Property Buildcon(ByVal key As String) As xr_universe_buildcon
        Get
            If Not (mBuildcons Is Nothing) Then
                For Each ut As xr_universe_buildcon In mBuildcons
                    If LCase(ut.Key) = LCase(key) Then
                        Return ut
                    End If
                Next
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Matches only when all three coordinates are exactly equal, so a position that differs on any
    ''' axis, however slightly, finds nothing.
    ''' </summary>
    Public ReadOnly Property BuildconByPos(ByVal position As xr_universe_position) As xr_universe_buildcon
        Get
            If Not (mBuildcons Is Nothing) Then
                For Each ut As xr_universe_buildcon In mBuildcons

                    With ut.Position
                        If .X = position.X And .Y = position.Y And .Z = position.Z Then
                            Return ut
                        End If
                    End With

                Next
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property BuildconsNPC() As Collection
        Get
            Return mBuildconsNPC
        End Get
    End Property
    Public ReadOnly Property NPC_Stations() As Collection
        Get
            Return mNPC_Stations
        End Get
    End Property
    ''' <summary>
    ''' Matches the station's Connection string without regard to case; the first match wins.
    ''' </summary>
    Public ReadOnly Property NPC_Station(ByVal connection As String) As xr_universe_npc_station
        Get
            For Each stat As xr_universe_npc_station In mNPC_Stations
                If LCase(stat.Connection) = LCase(connection) Then
                    Return stat
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Property Gates() As Collection
        Get
            Return mGates
        End Get
        Set(ByVal value As Collection)
            mGates = value
        End Set
    End Property
    ''' <summary>
    ''' Computes an axis-aligned box around the zone's contents on first read and caches it in
    ''' mSize. Later changes to the collections do not alter the cached box.
    ''' </summary>
    Public ReadOnly Property Size() As xr_universe_size
        Get
            If Not IsNothing(mSize) Then Return mSize

            mSize = New xr_universe_size

            ' found records whether any position has been seen yet. The first position seeds both
            ' corners, and later ones only widen them.
            Dim found As Boolean = False
            Dim minPos As New xr_universe_position
            Dim maxPos As New xr_universe_position

            ' Among the connections, only buildcons, jump beacons and wormholes contribute.
            ' Because conn is typed Object, the access to its Position is late bound.
            For Each conn As Object In mConnections
                If TypeOf conn Is xr_universe_buildcon Or _
                    TypeOf conn Is xr_universe_jumpbeacon Or _
                    TypeOf conn Is xr_universe_wormhole Then
                    If found = False Then
                        With conn.Position
                            maxPos.X = .X
                            minPos.X = .X
                            maxPos.Y = .Y
                            minPos.Y = .Y
                            maxPos.Z = .Z
                            minPos.Z = .Z
                            found = True
                        End With
                    Else
                        With conn.Position
                            If .X > maxPos.X Then
                                maxPos.X = .X
                            End If
                            If .X < minPos.X Then
                                minPos.X = .X
                            End If
                            If .Y > maxPos.Y Then
                                maxPos.Y = .Y
                            End If
                            If .Y < minPos.Y Then
                                minPos.Y = .Y
                            End If
                            If .Z > maxPos.Z Then
                                maxPos.Z = .Z
                            End If
                            If .Z < minPos.Z Then
                                minPos.Z = .Z
                            End If
                        End With
                    End If
                End If
            Next

            ' Buildcons, NPC stations and gates are then folded into the same running corners, so
            ' the box covers objects from all four sources.
            For Each buildcon As xr_universe_buildcon In mBuildcons
                If found = False Then
                    With buildcon.Position
                        maxPos.X = .X
                        minPos.X = .X
                        maxPos.Y = .Y
                        minPos.Y = .Y
                        maxPos.Z = .Z
                        minPos.Z = .Z
                        found = True
                    End With
                Else
                    With buildcon.Position
                        If .X > maxPos.X Then
                            maxPos.X = .X
                        End If
                        If .X < minPos.X Then
                            minPos.X = .X
                        End If
                        If .Y > maxPos.Y Then
                            maxPos.Y = .Y
                        End If
                        If .Y < minPos.Y Then
                            minPos.Y = .Y
                        End If
                        If .Z > maxPos.Z Then
                            maxPos.Z = .Z
                        End If
                        If .Z < minPos.Z Then
                            minPos.Z = .Z
                        End If
                    End With
                End If
            Next
            For Each npcStat As xr_universe_npc_station In mNPC_Stations
                If found = False Then
                    With npcStat.Position
                        maxPos.X = .X
                        minPos.X = .X
                        maxPos.Y = .Y
                        minPos.Y = .Y
                        maxPos.Z = .Z
                        minPos.Z = .Z
                        found = True
                    End With
                Else
                    With npcStat.Position
                        If .X > maxPos.X Then
                            maxPos.X = .X
                        End If
                        If .X < minPos.X Then
                            minPos.X = .X
                        End If
                        If .Y > maxPos.Y Then
                            maxPos.Y = .Y
                        End If
                        If .Y < minPos.Y Then
                            minPos.Y = .Y
                        End If
                        If .Z > maxPos.Z Then
                            maxPos.Z = .Z
                        End If
                        If .Z < minPos.Z Then
                            minPos.Z = .Z
                        End If
                    End With
                End If
            Next
            For Each gate As xr_universe_zone_gate In mGates
                If found = False Then
                    With gate.Position
                        maxPos.X = .X
                        minPos.X = .X
                        maxPos.Y = .Y
                        minPos.Y = .Y
                        maxPos.Z = .Z
                        minPos.Z = .Z
                        found = True
                    End With
                Else
                    With gate.Position
                        If .X > maxPos.X Then
                            maxPos.X = .X
                        End If
                        If .X < minPos.X Then
                            minPos.X = .X
                        End If
                        If .Y > maxPos.Y Then
                            maxPos.Y = .Y
                        End If
                        If .Y < minPos.Y Then
                            minPos.Y = .Y
                        End If
                        If .Z > maxPos.Z Then
                            maxPos.Z = .Z
                        End If
                        If .Z < minPos.Z Then
                            minPos.Z = .Z
                        End If
                    End With
                End If
            Next
            ' The box is stored as its minimum corner plus its extents. Positions (0,0,0) and
            ' (100,-50,20) give X=0, Y=-50, Z=0, Width=100, Height=50 and Length=20. If nothing
            ' contributed, both corners keep their freshly constructed values.
            With mSize
                .X = minPos.X
                .Y = minPos.Y
                .Z = minPos.Z
                .Width = maxPos.X - minPos.X
                .Height = maxPos.Y - minPos.Y
                .Length = maxPos.Z - minPos.Z
            End With

            Return mSize
        End Get
    End Property
    Public ReadOnly Property HasShipyards() As Boolean
        Get
            ' Scans the NPC stations, the stations on buildcons, and the NPC stations on NPC
            ' buildcons. Each Exit For leaves only its own loop, so later loops still run, and a
            ' True result stays True.
            Dim result As Boolean = False

            If Not IsNothing(mNPC_Stations) Then
                For Each npcStat As xr_universe_npc_station In mNPC_Stations
                    If Not IsNothing(npcStat.Station) Then
                        If npcStat.Station.IsShipyard Then
                            result = True
                            Exit For
                        End If
                    End If
                Next
            End If
            If Not IsNothing(mBuildcons) Then
                For Each buildcon As xr_universe_buildcon In mBuildcons
                    If Not IsNothing(buildcon.Station) Then
                        If buildcon.Station.IsShipyard Then
                            result = True
                            Exit For
                        End If
                    End If
                Next
            End If
            If Not IsNothing(mBuildconsNPC) Then
                For Each buildcon As xr_universe_buildcon In mBuildconsNPC
                    If Not IsNothing(buildcon.NPC_Station) Then
                        If buildcon.NPC_Station.Station.IsShipyard Then
                            result = True
                            Exit For
                        End If
                    End If
                Next
            End If
            Return result

        End Get
    End Property
    ''' <summary>
    ''' Returns True at the first source that supplies the ware. The sources are checked in order:
    ''' NPC stations, the selected complex's user stations, NPC stations on buildcons, then the
    ''' sector's mining resources.
    ''' </summary>
    Public Function WareAvailable(ByVal wareId As String, ByVal factionId As String, ByVal CheckReputation As Boolean) As Boolean
        If Not (mNPC_Stations Is Nothing) Then
            For Each npc_station As xr_universe_npc_station In mNPC_Stations
                ' Reputation is checked only when requested and when the station has an owner. An
                ' owner missing from Factions leaves the station counted. A relation of -10 or
                ' lower skips the station, while -9 keeps it.
                If CheckReputation And Not (npc_station.Owner Is Nothing) Then
                    Dim owner As xr_universe_faction = CType(Form_Main.SelectedUniverse.Galaxy.Factions(npc_station.Owner), xr_universe_faction)
                    If Not (owner Is Nothing) Then
                        If owner.Relation(factionId) <= -10 Then Continue For
                    End If
                End If
                If npc_station.Station.IsProduct(wareId) Then Return True
            Next
        End If
        If Not (mBuildcons Is Nothing) Then
            For Each buildcon As xr_universe_buildcon In mBuildcons
                ' User stations are matched to this zone by Id, not by the Key used with
                ' StationsByZone. This pass runs only when the zone has at least one buildcon, and
                ' it repeats the same check for each one.
                If Not (Form_Main.SelectedComplex Is Nothing) Then
                    With Form_Main.SelectedComplex
                        If Not (.Stations Is Nothing) Then
                            For Each uStat As user_station In .Stations
                                If Not (uStat.Zone Is Nothing) Then
                                    If uStat.Zone.Id = Id And uStat.IsProduct(wareId) Then Return True
                                End If
                            Next
                        End If
                    End With
                End If
            Next
        End If
        If Not (mBuildconsNPC Is Nothing) Then
            For Each buildcon As xr_universe_buildcon In mBuildconsNPC
                If Not (buildcon.NPC_Station Is Nothing) Then
                    ' This relation filter applies whether or not CheckReputation is set, and an
                    ' owner missing from Factions counts as acceptable.
                    Dim owner As xr_universe_faction = CType(Form_Main.SelectedUniverse.Galaxy.Factions(buildcon.NPC_Station.Owner), xr_universe_faction)
                    If owner Is Nothing OrElse owner.Relation(factionId) > -10 Then
                        If buildcon.NPC_Station.Station.IsProduct(wareId) Then Return True
                    End If
                End If
            Next
        End If
        If Not (mSector Is Nothing) Then
            ' Check mining resources
            Dim resources As Collection = mSector.MiningResources()
            If Not (resources Is Nothing) Then
                For Each ware As xr_ware In resources
                    If ware.Id = wareId Then Return True
                Next
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Mirrors WareAvailable with IsResource in place of IsProduct, so it answers whether some
    ''' station in the zone consumes the ware. It has no mining-resource pass.
    ''' </summary>
    Public Function WareNeeded(ByVal wareId As String, ByVal factionId As String, ByVal CheckReputation As Boolean) As Boolean
        If Not (mNPC_Stations Is Nothing) Then
            For Each npc_station As xr_universe_npc_station In mNPC_Stations
                If CheckReputation And Not (npc_station.Owner Is Nothing) Then
                    Dim owner As xr_universe_faction = CType(Form_Main.SelectedUniverse.Galaxy.Factions(npc_station.Owner), xr_universe_faction)
                    If Not (owner Is Nothing) Then
                        If owner.Relation(factionId) <= -10 Then Continue For
                    End If
                End If
                If npc_station.Station.IsResource(wareId) Then Return True
            Next
        End If
        If Not (mBuildcons Is Nothing) Then
            For Each buildcon As xr_universe_buildcon In mBuildcons
                ' As in WareAvailable, stations are matched to this zone by Id, and this pass runs
                ' only when the zone has buildcons.
                If Not (Form_Main.SelectedComplex Is Nothing) Then
                    With Form_Main.SelectedComplex
                        If Not (.Stations Is Nothing) Then
                            For Each uStat As user_station In .Stations
                                If Not (uStat.Zone Is Nothing) Then
                                    If uStat.Zone.Id = Id And uStat.IsResource(wareId) Then Return True
                                End If
                            Next
                        End If
                    End With
                End If
            Next
        End If
        If Not (mBuildconsNPC Is Nothing) Then
            For Each buildcon As xr_universe_buildcon In mBuildconsNPC
                If Not (buildcon.NPC_Station Is Nothing) Then
                    ' As in WareAvailable, this filter ignores CheckReputation and treats an owner
                    ' missing from Factions as acceptable.
                    Dim owner As xr_universe_faction = CType(Form_Main.SelectedUniverse.Galaxy.Factions(buildcon.NPC_Station.Owner), xr_universe_faction)
                    If owner Is Nothing OrElse owner.Relation(factionId) > -10 Then
                        If buildcon.NPC_Station.Station.IsResource(wareId) Then Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function
End Class
