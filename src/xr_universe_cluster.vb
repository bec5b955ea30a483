''' <summary>
''' Models one cluster of the universe. It holds identity strings, a position, a parent galaxy, and
''' collections of sectors, highways, regions and resources. Most station, trader, specialist and
''' ware queries walk mSectors and either sum the per-sector answers or return True at the first
''' sector that reports a match. Ware availability also consults MiningResources, which merges the
''' resources of each region into one list keyed by ware Id. Size is computed once from the sector
''' positions and cached in mSize, so sectors added later do not change it.
''' </summary>
Public Class xr_universe_cluster
    ''' <summary>
    ''' Id, key and ref are stored as Object but are only set and read through the String properties
    ''' below.
    ''' </summary>
    Private mId As Object
    Private mKey As Object
    Private mRef As Object
    Private mName As String
    Private mShortName As String
    Private mDescription As String
    ''' <summary>
    ''' Starts as a new position, so Position is not Nothing unless a caller sets it to Nothing.
    ''' </summary>
    Private mPosition As New xr_universe_position
    ''' <summary>
    ''' Parent galaxy; stays Nothing until the Galaxy property is set.
    ''' </summary>
    Private mGalaxy As xr_universe_galaxy = Nothing
    Private mSecHighWays As New Collection
    Private mSectors As New Collection

    Private mSunlight As Single
    ''' <summary>
    ''' Cache for Size; it is Nothing until Size is first read.
    ''' </summary>
    Private mSize As xr_universe_size

    ''' <summary>
    ''' Replaced by Get_MiningResources each time that property is read.
    ''' </summary>
    Private mResources As New Collection
    Private mRegions As New Collection

    ' Eigenschaften
    Public ReadOnly Property ShipyardTime As Integer
        Get
            ' The Id is lowercased before matching, so the match ignores case. Any other id,
            ' including an empty one, gets the default value.
            Select Case LCase(mId)
                Case "cluster_b_macro"
                    Return 1800
                Case "cluster_d_macro"
                    Return 10800
                Case Else
                    Return 900
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Stops at the first sector that reports user stations; with no sectors the answer is False.
    ''' </summary>
    Public ReadOnly Property HasUserStations As Boolean
        Get
            If Not mSectors Is Nothing Then
                For Each xSector As xr_universe_sector In mSectors
                    If xSector.HasUserStations Then Return True
                Next
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Flattens the user stations of all sectors into one Collection keyed by each station's Key.
    ''' It returns Nothing, not an empty collection, when no sector yields a station, so callers
    ''' must test for Nothing. Collection.Add rejects a key it already holds, so two stations with
    ''' the same Key in different sectors raise an error here.
    ''' </summary>
    Public ReadOnly Property UserStations
        Get
            Dim xCLStations As Collection = Nothing
            Dim xSector As xr_universe_sector
            Dim xSeStations As Collection
            If Not mSectors Is Nothing Then
                For Each xSector In mSectors
                    xSeStations = xSector.UserStations
                    If Not xSeStations Is Nothing Then
                        For Each xStation As user_station In xSeStations
                            If xCLStations Is Nothing Then xCLStations = New Collection
                            xCLStations.Add(xStation, xStation.Key)
                        Next
                    End If
                Next
            End If

            Return xCLStations
        End Get
    End Property

    Public ReadOnly Property HasExistsStations As Boolean
        Get
            If Not mSectors Is Nothing Then
                For Each xSector As xr_universe_sector In mSectors
                    If xSector.HasExistsStations Then Return True
                Next
            End If

            Return False
        End Get
    End Property

    Public ReadOnly Property UserStationsCount As Integer
        Get
            Dim mCount As Integer = 0

            If Not mSectors Is Nothing Then
                ' The loop reads the Sectors property, which returns the same mSectors collection
                ' that was tested for Nothing above.
                For Each xSector As xr_universe_sector In Sectors
                    mCount += xSector.UserStationsCount
                Next
            End If

            Return mCount
        End Get
    End Property

    Public ReadOnly Property ExistsStationsCount As Integer
        Get
            Dim mCount As Integer = 0

            If Not mSectors Is Nothing Then
                For Each xSector As xr_universe_sector In Sectors
                    mCount += xSector.ExistsStationsCount
                Next
            End If

            Return mCount
        End Get
    End Property

    Public ReadOnly Property NPCStationsCount As Integer
        Get
            Dim xCount As Integer = 0

            If Not mSectors Is Nothing Then
                For Each xSector As xr_universe_sector In Sectors
                    xCount += xSector.NPCStationsCount
                Next
            End If

            Return xCount
        End Get
    End Property

    ''' <summary>
    ''' True as soon as one sector reports the specialist. The id is passed through unchanged, so
    ''' any case handling is left to the sector.
    ''' </summary>
    Public Function HasSpecialist(SpecialistId As String) As Boolean

        If Not mSectors Is Nothing Then
            For Each xSector As xr_universe_sector In Sectors
                If xSector.HasSpecialist(SpecialistId) Then Return True
            Next
        End If

        Return False
    End Function

    Public ReadOnly Property EmptyBuildcons As Integer
        Get
            Dim xCount As Integer = 0
            If Not mSectors Is Nothing Then
                For Each xSector As xr_universe_sector In mSectors
                    xCount += xSector.EmptyBuildcons
                Next
            End If

            Return xCount
        End Get
    End Property

    Public Property Id As String
        Get
            Return mId
        End Get
        Set(value As String)
            mId = value
        End Set
    End Property

    Public Property Key As String
        Get
            Return mKey
        End Get
        Set(value As String)
            mKey = value
        End Set
    End Property

    Public Property Ref As String
        Get
            Return mRef
        End Get
        Set(value As String)
            mRef = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return mName
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a display label from the translated name, adding the translated short name in
    ''' parentheses when one is set. Only the text before the first "(" of the short name is kept.
    ''' For example, a name translating to Alpha and a short name translating to AB (x) give InStr 4
    ''' and Left 3, producing "   Alpha (AB )" with three leading spaces. Len of Nothing is 0, so an
    ''' unset short name skips the suffix.
    ''' </summary>
    Public ReadOnly Property SystemName As String
        Get
            Dim xName As String = xr.Get_Lang(mName)
            If Len(mShortName) Then
                Dim xShortName As String = xr.Get_Lang(mShortName)
                If InStr(xShortName, "(") Then xShortName = Left(xShortName, InStr(xShortName, "(") - 1)
                xName = xName + " (" + xShortName + ")"
            End If
            Return Space(3) + xName
        End Get
    End Property

    ''' <summary>
    ''' Falls back to the translated full name when no short name is set, and cuts the translated
    ''' short name at its first "(" the same way SystemName does. The setter stores the untranslated
    ''' value.
    ''' </summary>
    Public Property ShortName As String
        Get
            If Len(mShortName) Then
                Dim xShortName As String = xr.Get_Lang(mShortName)
                If Not InStr(xShortName, "(") = 0 Then xShortName = Left(xShortName, InStr(xShortName, "(") - 1)
                Return xShortName
            Else
                Return xr.Get_Lang(mName)
            End If
        End Get
        Set(value As String)
            mShortName = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return mDescription
        End Get
        Set(value As String)
            mDescription = value
        End Set
    End Property

    Public Property Sunlight As Single
        Get
            Return mSunlight
        End Get
        Set(value As Single)
            mSunlight = value
        End Set
    End Property

    Public Property Position As xr_universe_position
        Get
            Return mPosition
        End Get
        Set(value As xr_universe_position)
            mPosition = value
        End Set
    End Property

    Public Property Galaxy As xr_universe_galaxy
        Get
            Return mGalaxy
        End Get
        Set(value As xr_universe_galaxy)
            mGalaxy = value
        End Set
    End Property

    Public ReadOnly Property Sectors As Collection
        Get
            Return mSectors
        End Get
    End Property

    ''' <summary>
    ''' Matches Key without regard to case. If no sector matches, the lookup goes to the
    ''' Collection's own key index, which raises an error when that key was not used on Add.
    ''' </summary>
    Public ReadOnly Property Sectors(SectorKey As String) As xr_universe_sector
        Get
            Dim xSector As xr_universe_sector

            For Each xSector In mSectors
                If LCase(xSector.Key) = LCase(SectorKey) Then Return xSector
            Next

            Return mSectors(SectorKey)
        End Get
    End Property

    ''' <summary>
    ''' Default property, so cluster(key) behaves the same as Sectors(key).
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal SectorKey As String) As xr_universe_sector
        Get
            Return Sectors(SectorKey)
        End Get
    End Property

    ''' <summary>
    ''' Matches on Id rather than Key, ignoring case, and returns Nothing when no sector matches.
    ''' Unlike GetSectorByConnection, it does not check mSectors for Nothing first.
    ''' </summary>
    Public ReadOnly Property GetSectorById(SectorId As String)
        Get
            For Each xSector As xr_universe_sector In mSectors
                If LCase(xSector.Id) = LCase(SectorId) Then Return xSector
            Next

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Compares the connection name with each sector's Key, the same match Sectors(key) uses. It
    ''' returns Nothing instead of falling back to the collection index.
    ''' </summary>
    Public ReadOnly Property GetSectorByConnection(connection As String) As xr_universe_sector
        Get
            If Not mSectors Is Nothing Then
                For Each xSector As xr_universe_sector In mSectors
                    If LCase(xSector.Key) = LCase(connection) Then Return xSector
                Next
            End If
            Return Nothing
        End Get
    End Property

    Public Property SecHighWays As Collection
        Get
            Return mSecHighWays
        End Get
        Set(value As Collection)
            mSecHighWays = value
        End Set
    End Property

    ''' <summary>
    ''' Collection indexes are 1-based, so valid values run from 1 to Count; any index outside that
    ''' range returns Nothing instead of raising an error.
    ''' </summary>
    Public ReadOnly Property SecHighWays(Index As Integer) As xr_universe_sechighway
        Get
            If Index >= 1 And Index <= mSecHighWays.Count Then
                Return mSecHighWays(Index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Compares keys with plain =, unlike the LCase comparisons used for sectors; returns Nothing
    ''' when the key is absent.
    ''' </summary>
    Public ReadOnly Property SecHighWays(SecHighWayKey As String) As xr_universe_sechighway
        Get
            Dim xSecHighWay As xr_universe_sechighway

            For Each xSecHighWay In mSecHighWays
                If xSecHighWay.Key = SecHighWayKey Then Return xSecHighWay
            Next

            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GetSecHighWaysById(SecHighWayId As String) As xr_universe_sechighway
        Get
            Dim xSecHighWay As xr_universe_sechighway

            For Each xSecHighWay In mSecHighWays
                If xSecHighWay.Id = SecHighWayId Then Return xSecHighWay
            Next

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Computes the axis-aligned bounding box of all sector positions on first read and caches it.
    ''' The first sector seeds both the minimum and the maximum, and later sectors widen them. For
    ''' example, sector X values 10, -5 and 30 give X = -5 and Width = 35. With no sectors, the
    ''' result takes its values from freshly constructed positions.
    ''' </summary>
    Public ReadOnly Property Size As xr_universe_size
        Get
            If Not IsNothing(mSize) Then Return mSize

            mSize = New xr_universe_size

            ' A flag is used instead of a sentinel value so that any coordinate, including a
            ' negative one, can seed the box.
            Dim pmSizeStarted As Boolean = False
            Dim pmSizeMin As New xr_universe_position
            Dim pmSizeMax As New xr_universe_position

            Dim xSector As xr_universe_sector

            For Each xSector In mSectors
                If Not pmSizeStarted Then
                    With xSector.Position
                        pmSizeMax.X = .X
                        pmSizeMin.X = .X
                        pmSizeMax.Y = .Y
                        pmSizeMin.Y = .Y
                        pmSizeMax.Z = .Z
                        pmSizeMin.Z = .Z
                    End With
                    pmSizeStarted = True
                Else
                    With xSector.Position
                        If .X > pmSizeMax.X Then pmSizeMax.X = .X
                        If .X < pmSizeMin.X Then pmSizeMin.X = .X

                        If .Y > pmSizeMax.Y Then pmSizeMax.Y = .Y
                        If .Y < pmSizeMin.Y Then pmSizeMin.Y = .Y

                        If .Z > pmSizeMax.Z Then pmSizeMax.Z = .Z
                        If .Z < pmSizeMin.Z Then pmSizeMin.Z = .Z
                    End With
                End If
            Next

            ' The origin is the minimum corner; Width, Height and Length are the extents along X,
            ' Y and Z.
            With mSize
                .X = pmSizeMin.X
                .Y = pmSizeMin.Y
                .Z = pmSizeMin.Z

                .Width = pmSizeMax.X - pmSizeMin.X
                .Height = pmSizeMax.Y - pmSizeMin.Y
                .Length = pmSizeMax.Z - pmSizeMin.Z
            End With

            Return mSize
        End Get
    End Property

    Public Property Resources As Collection
        Get
            Return mResources
        End Get
        Set(value As Collection)
            mResources = value
        End Set
    End Property

    Public Property Regions As Collection
        Get
            Return mRegions
        End Get
        Set(value As Collection)
            mRegions = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a new collection, possibly empty, of the regions that hold at least one resource;
    ''' items are added without keys.
    ''' </summary>
    Public ReadOnly Property Get_RegionsWithResources As Collection
        Get
            Dim xColl As New Collection

            For Each xRegion As xr_universe_region In mRegions
                If xRegion.Resources.Count > 0 Then
                    xColl.Add(xRegion)
                End If
            Next

            Return xColl
        End Get
    End Property

    ''' <summary>
    ''' Merges the resources of each region into one collection keyed by ware Id, keeping the first
    ''' ware seen for each Id. The linear scan before Add keeps duplicates out, which also stops
    ''' Collection.Add from meeting a repeated key. Returns Nothing when no region holds a resource.
    ''' </summary>
    Public Function MiningResources() As Collection
        Dim MiningWare As xr_ware
        Dim xColl1 As Collection = Nothing
        Dim WareFound As Boolean

        Dim xRegion As xr_universe_region
        Dim TestWare As xr_ware
        For Each xRegion In mRegions
            For Each TestWare In xRegion.Resources
                WareFound = False
                If Not IsNothing(xColl1) Then
                    For Each MiningWare In xColl1
                        If MiningWare.Id = TestWare.Id Then
                            WareFound = True
                            Exit For
                        End If
                    Next
                End If
                If Not WareFound Then
                    If IsNothing(xColl1) Then xColl1 = New Collection
                    xColl1.Add(TestWare, TestWare.Id)
                End If
            Next
        Next

        Return xColl1
    End Function

    ''' <summary>
    ''' Rebuilds mResources from the regions on every read, then returns a new collection sorted by
    ''' translated ware name and keyed by Id. Returns an empty collection when there are no
    ''' resources, but Nothing when Regions was set to Nothing.
    ''' </summary>
    Public ReadOnly Property Get_MiningResources As Collection
        Get
            If IsNothing(mRegions) Then Return Nothing

            ' This assignment overwrites any collection that was set through the Resources
            ' property.
            mResources = MiningResources()

            ' übernehmen und sortieren
            If Not IsNothing(mResources) Then
                Dim xColl As Collection = Nothing
                ' SortedList keys must be unique, so two wares whose names translate to the same
                ' text make Add raise an error.
                Dim xNewOrder As New SortedList(Of String, xr_ware)
                Dim nWare As xr_ware

                For Each nWare In mResources
                    xNewOrder.Add(xr.Get_Lang(nWare.Name), nWare)
                Next

                xColl = New Collection
                For Each xKeyValue As KeyValuePair(Of String, xr_ware) In xNewOrder
                    xColl.Add(xKeyValue.Value, xKeyValue.Value.Id)
                Next
                Return xColl
            Else
                Return New Collection
            End If
        End Get
    End Property

    ''' <summary>
    ''' Region resources are checked first and match on ware Id alone, ignoring faction and
    ''' reputation. The sectors are asked, with all three arguments, only when no region resource
    ''' matches.
    ''' </summary>
    Public Function WareAvailable(wareId As String, factionId As String, CheckReputation As Boolean) As Boolean
        Dim xMiningWare As xr_ware
        Dim xMiningWares As Collection = MiningResources()

        If Not xMiningWares Is Nothing Then
            For Each xMiningWare In xMiningWares
                If xMiningWare.Id = wareId Then Return True
            Next
        End If

        If Not mSectors Is Nothing Then
            For Each xSector As xr_universe_sector In mSectors
                If xSector.WareAvailable(wareId, factionId, CheckReputation) Then Return True
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' True at the first sector that needs the ware. Unlike WareAvailable, region resources are not
    ''' consulted.
    ''' </summary>
    Public Function WareNeeded(wareId As String, factionId As String, CheckReputation As Boolean) As Boolean

        If Not mSectors Is Nothing Then
            For Each xSector As xr_universe_sector In mSectors
                If xSector.WareNeeded(wareId, factionId, CheckReputation) Then Return True
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Keeps scanning after a match, so HasShipyards is evaluated on every sector. The result is
    ''' True if any sector has a shipyard.
    ''' </summary>
    Public ReadOnly Property HasShipyards As Boolean
        Get
            Dim pmHasShipyards As Boolean = False

            If Not IsNothing(mSectors) Then
                Dim xSector As xr_universe_sector
                For Each xSector In mSectors
                    If xSector.HasShipyards Then
                        pmHasShipyards = True
                    End If
                Next
            End If

            Return pmHasShipyards
        End Get
    End Property

    ''' <summary>
    ''' Totals each sector's count as a Long. The default empty WareId is passed to each sector
    ''' unchanged, and the sector decides what it means.
    ''' </summary>
    Public Function TradersNPC(Optional ByVal WareId As String = "") As Long
        Dim mReturn As Long = 0

        If Not mSectors Is Nothing Then
            For Each xSector As xr_universe_sector In mSectors
                mReturn += xSector.TradersNPC(WareId)
            Next
        End If

        Return mReturn
    End Function

    ''' <summary>
    ''' Sums the same way as TradersNPC, but through the sector's ware-specific count.
    ''' </summary>
    Public Function TradersNPC_Ware(WareId As String) As Long
        Dim mReturn As Long = 0

        If Not mSectors Is Nothing Then
            For Each xSector As xr_universe_sector In mSectors
                mReturn += xSector.TradersNPC_Ware(WareId)
            Next
        End If

        Return mReturn
    End Function

    ''' <summary>
    ''' Sums user traders across sectors and passes WareId through unchanged, mirroring TradersNPC.
    ''' </summary>
    Public Function TradersUser(Optional ByVal WareId As String = "") As Long
        Dim mReturn As Long = 0

        If Not mSectors Is Nothing Then
            For Each xSector As xr_universe_sector In mSectors
                mReturn += xSector.TradersUser(WareId)
            Next
        End If

        Return mReturn
    End Function

    Public Function TradersUser_Ware(WareId As String) As Long
        Dim mReturn As Long = 0

        If Not mSectors Is Nothing Then
            For Each xSector As xr_universe_sector In mSectors
                mReturn += xSector.TradersUser_Ware(WareId)
            Next
        End If

        Return mReturn
    End Function

End Class
