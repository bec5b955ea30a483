''' <summary>
''' Models a ware and the data attached to it: price bounds, a component reference, production
''' methods and where the ware can be found. Each xr_ware holds a Collection of xr_ware_production
''' entries. Each production holds Collections of xr_ware_resource inputs (primary and secondary)
''' and xr_ware_effect entries, and these can be read by string key or by 1-based index. Group
''' classifies a ware from substrings of its Id, and Get_AviableZones folds its zone list into a
''' cluster, sector and zone tree. IsResource scans xr.Wares for wares whose productions consume
''' this one, while most other members are plain get/set wrappers over private fields.
''' </summary>
Public Class xr_ware

    Public Enum WareTypes
        Economy = 0
        Weapon = 1
        Drone = 2
        Ship = 3
    End Enum


    Private mId As String
    Private mName As String
    Private mDescription As String
    Private mTransport As String
    Private mSize As String
    Private mSpecialist As String
    Private mVolume As Integer
    Private mTags As String

    ''' <summary>
    ''' Price and Component start as new empty objects, so their getters are non-null until a setter
    ''' assigns Nothing.
    ''' </summary>
    Private mPrice As New xr_ware_price
    ''' <summary>
    ''' The three Collections are exposed only through read-only properties, so callers fill them by
    ''' adding to the returned reference rather than by replacing them.
    ''' </summary>
    Private mProductions As New Collection
    Private mComponent As New xr_ware_component
    Private mAviableOnStations As New Collection
    Private mAviableInZones As New Collection
    Private mGroup As String

    ' -------------------------------------------

    Public Property Id As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    ''' <summary>
    ''' Derived from mId on every read rather than stored. The tests run in order and a later match
    ''' overwrites an earlier one, so Ship beats Drone, which beats Weapon, which beats Economy. For
    ''' example, an id containing both "turret" and "shp" yields Ship.
    ''' </summary>
    Public ReadOnly Property Group As WareTypes
        Get

            ' Zero is Economy, which is returned when none of the tests below match.
            Dim wareGroup As WareTypes = 0

            ' InStr gives 0 when the text is absent and a position otherwise. Or on these Integers
            ' is bitwise, so any nonzero result counts as True.
            If InStr(mId, "turret") Or InStr(mId, "missile") Or InStr(mId, "torpedo") Then
                wareGroup = WareTypes.Weapon
            End If

            ' This is an exact comparison, unlike the substring tests around it.
            If mId = "shieldgenerator" Then
                wareGroup = WareTypes.Weapon
            End If

            If InStr(mId, "drp") Then
                wareGroup = WareTypes.Drone
            End If

            If InStr(mId, "shp") Then
                wareGroup = WareTypes.Ship
            End If

            Return wareGroup

        End Get

    End Property

    Public Property Description As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property

    Public Property Transport As String
        Get
            Return mTransport
        End Get
        Set(ByVal value As String)
            mTransport = value
        End Set
    End Property

    Public Property Size As String
        Get
            Return mSize
        End Get
        Set(ByVal value As String)
            mSize = value
        End Set
    End Property

    Public Property Specialist As String
        Get
            Return mSpecialist
        End Get
        Set(ByVal value As String)
            mSpecialist = value
        End Set
    End Property

    Public Property Volume As Integer
        Get
            Return mVolume
        End Get
        Set(ByVal value As Integer)
            mVolume = value
        End Set
    End Property

    Public Property Tags As String
        Get
            Return mTags
        End Get
        Set(ByVal value As String)
            mTags = value
        End Set
    End Property

    Public Property Price As xr_ware_price
        Get
            Return mPrice
        End Get
        Set(ByVal value As xr_ware_price)
            mPrice = value
        End Set
    End Property

    Public ReadOnly Property Productions As Collection
        Get
            Return mProductions
        End Get
    End Property

    ''' <summary>
    ''' An exact Method match is returned as soon as it is seen. Otherwise, if any production has
    ''' Method "default", the default entry is returned, else Nothing. For example, with productions
    ''' "default" and "teladi", asking for "argon" returns the default entry.
    ''' </summary>
    Public ReadOnly Property Productions(ByVal Method As String) As xr_ware_production
        Get

            Dim pm As xr_ware_production
            Dim exists As Boolean = False

            For Each pm In mProductions
                If pm.Method = "default" Then
                    exists = True
                End If
                If pm.Method = Method Then
                    Return pm
                End If
            Next

            If exists Then
                ' This reads by Collection key, not by Method, so it relies on the default
                ' production having been added under the key "default".
                Return mProductions("default")
            End If

            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' As the default indexer, ware("method") behaves exactly like Productions("method"), including
    ''' the fallback.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Method As String) As xr_ware_production
        Get
            Return Productions(Method)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As xr_ware_production
        Get
            ' The index goes straight to the Collection, which is 1-based and has no range guard
            ' here, unlike the production indexers below.
            Return mProductions(Index)
        End Get
    End Property

    Public Property Component As xr_ware_component
        Get
            Return mComponent
        End Get
        Set(ByVal value As xr_ware_component)
            mComponent = value
        End Set
    End Property

    Public ReadOnly Property AviableOnStation As Collection
        Get
            Return mAviableOnStations
        End Get
    End Property

    Public ReadOnly Property AviableInZones As Collection
        Get
            Return mAviableInZones
        End Get
    End Property

    ''' <summary>
    ''' Groups mAviableInZones into a three-level tree: clusters keyed by cluster Id, each holding
    ''' sectors keyed by sector Id, each holding zone objects keyed by zone Id. It returns Nothing
    ''' when the ware lists no zones. For example, zones A and B in sector S and zone D in sector T,
    ''' all in cluster C, give one node C with S(A, B) and T(D).
    ''' </summary>
    Public ReadOnly Property Get_AviableZones As user_sorted_collection
        Get

            If mAviableInZones.Count > 0 Then

                Dim zones As New user_sorted_collection
                Dim cluster As xr_universe_cluster = Nothing
                Dim clusterItem As user_sorted_collection = Nothing
                Dim sector As xr_universe_sector = Nothing
                Dim sectorItem As user_sorted_collection = Nothing
                Dim zone As xr_universe_zone = Nothing

                For Each zone In mAviableInZones
                    ' Every zone must carry a Sector that has a Cluster, because both are
                    ' dereferenced here.
                    cluster = zone.Sector.Cluster
                    sector = zone.Sector

                    Dim clusterExists As Boolean = False
                    If Not IsNothing(zones.Items) Then
                        ' A linear scan on Id decides whether to create a node. An existing node
                        ' is then fetched by key, which works because each node is added under its
                        ' own Id.
                        For Each item As user_sorted_collection In zones.Items
                            If item.Id = cluster.Id Then
                                clusterExists = True
                                Exit For
                            End If
                        Next
                    End If

                    If Not clusterExists Then
                        clusterItem = New user_sorted_collection With {.Name = cluster.Name, .Id = cluster.Id}
                        zones.Items.Add(clusterItem, cluster.Id)
                    Else
                        clusterItem = zones.Items(cluster.Id)
                    End If

                    Dim sectorExists As Boolean = False
                    If Not IsNothing(clusterItem.Items) Then
                        For Each item As user_sorted_collection In clusterItem.Items
                            If item.Id = sector.Id Then
                                sectorExists = True
                                Exit For
                            End If
                        Next
                    End If

                    If Not sectorExists Then
                        sectorItem = New user_sorted_collection With {.Name = sector.Name, .Id = sector.Id}
                        clusterItem.Items.Add(sectorItem, sector.Id)
                    Else
                        sectorItem = clusterItem.Items(sector.Id)
                    End If

                    Dim zoneExists As Boolean = False
                    If Not IsNothing(sectorItem.Items) Then
                        ' Items at this level are xr_universe_zone objects rather than nested
                        ' collections. A zone listed twice in mAviableInZones is added only once.
                        For Each item As xr_universe_zone In sectorItem.Items
                            If item.Id = zone.Id Then
                                zoneExists = True
                                Exit For
                            End If
                        Next
                    End If

                    If Not zoneExists Then
                        sectorItem.Items.Add(zone, zone.Id)
                    End If
                Next

                Return zones

            End If

            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' Returns the ids of wares that name this ware as a primary or secondary input in any
    ''' production. It returns Nothing when xr.Wares is Nothing or nothing matches. Candidates are
    ''' filtered first: Size must not be "part", Transport must not be inventory, equipment or ship,
    ''' and Name must lack "Test" and contain "{".
    ''' </summary>
    Public Function IsResource() As Collection

        If xr.Wares Is Nothing Then Return Nothing

        Dim res As Collection = Nothing
        ' Keys control the order of the result; values are the ware ids that end up in it.
        Dim wl As New SortedList(Of String, String)
        For Each ware As xr_ware In xr.Wares
            If ware.Size <> "part" Then
                ' The empty Then branch skips these transport types, and all the work happens in
                ' the Else branch.
                If ware.Transport = "inventory" Or ware.Transport = "equipment" Or ware.Transport = "ship" Then
                Else
                    If InStr(ware.Name, "Test") = 0 Then
                        If InStr(ware.Name, "{") > 0 Then
                            If Not ware.Productions Is Nothing Then

                                For Each Production As xr_ware_production In ware.Productions

                                    If Not Production.Primary Is Nothing Then
                                        ' Each production is checked in full, so a ware that uses
                                        ' this one in any of its methods qualifies.
                                        For Each res2 As xr_ware_resource In Production.Primary
                                            If res2.Ware = Me.mId Then
                                                ' A ware that uses this one in several productions,
                                                ' or in both lists, is added once. The check is on
                                                ' the value because the key is the translated name
                                                ' followed by the id, not the id alone.
                                                If wl.ContainsValue(ware.Id) = False Then
                                                    wl.Add(xr.Get_Lang(xr.Wares(ware.Id).Name) & vbTab & ware.Id, ware.Id)
                                                End If
                                            End If
                                        Next
                                    End If

                                    If Not Production.Secondary Is Nothing Then
                                        For Each res2 As xr_ware_resource In Production.Secondary
                                            If res2.Ware = Me.mId Then
                                                If wl.ContainsValue(ware.Id) = False Then
                                                    wl.Add(xr.Get_Lang(xr.Wares(ware.Id).Name) & vbTab & ware.Id, ware.Id)
                                                End If
                                            End If
                                        Next
                                    End If

                                Next

                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' Enumerating the SortedList yields entries in key order, so ids come out sorted by the
        ' name text first. Each id is also its own Collection key, and res stays Nothing when wl
        ' is empty.
        For Each de In wl
            If res Is Nothing Then res = New Collection
            res.Add(de.Value, de.Value)
        Next

        Return res

    End Function

End Class

''' <summary>
''' Pairs a Ref string with an integer Amount, with no checks on either.
''' </summary>
Public Class xr_ware_component

    Private mRef As String
    Private mAmount As Integer

    Public Property Ref As String
        Get
            Return mRef
        End Get
        Set(ByVal value As String)
            mRef = value
        End Set
    End Property

    Public Property Amount As Integer
        Get
            Return mAmount
        End Get
        Set(ByVal value As Integer)
            mAmount = value
        End Set
    End Property

End Class

''' <summary>
''' One effect of a production: a Type string used for lookup and a Single Product value.
''' </summary>
Public Class xr_ware_effect

    Private mType As String
    Private mProduct As Single

    Public Property Type As String
        Get
            Return mType
        End Get
        Set(ByVal value As String)
            mType = value
        End Set
    End Property

    Public Property Product As Single
        Get
            Return mProduct
        End Get
        Set(ByVal value As Single)
            mProduct = value
        End Set
    End Property

End Class

''' <summary>
''' Holds Min, Average and Max as Long. No ordering among the three is enforced here.
''' </summary>
Public Class xr_ware_price

    Private mMin As Long
    Private mAverage As Long
    Private mMax As Long

    Public Property Min As Long
        Get
            Return mMin
        End Get
        Set(ByVal value As Long)
            mMin = value
        End Set
    End Property

    Public Property Average As Long
        Get
            Return mAverage
        End Get
        Set(ByVal value As Long)
            mAverage = value
        End Set
    End Property

    Public Property Max As Long
        Get
            Return mMax
        End Get
        Set(ByVal value As Long)
            mMax = value
        End Set
    End Property

End Class

''' <summary>
''' One production method of a ware: its Method key and display name, Time and Amount, and
''' Collections of primary inputs, secondary inputs and effects.
''' </summary>
Public Class xr_ware_production

    Private mId As String
    Private mName As String
    Private mTime As Integer
    Private mAmount As Integer
    Private mMethod As String
    Private mMethodName As String
    Private mPrimary As New Collection
    Private mSecondary As New Collection
    Private mEffects As New Collection

    Public Property Id As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Public Property Time As Integer
        Get
            Return mTime
        End Get
        Set(ByVal value As Integer)
            mTime = value
        End Set
    End Property

    Public Property Amount As Integer
        Get
            Return mAmount
        End Get
        Set(ByVal value As Integer)
            mAmount = value
        End Set
    End Property

    Public Property Method As String
        Get
            Return mMethod
        End Get
        Set(ByVal value As String)
            mMethod = value
        End Set
    End Property

    Public Property MethodName As String
        Get
            Return mMethodName
        End Get
        Set(ByVal value As String)
            mMethodName = value
        End Set
    End Property

    Public ReadOnly Property Primary As Collection
        Get
            Return mPrimary
        End Get
    End Property

    ''' <summary>
    ''' The default indexer searches only Primary, matching the resource's Ware id and returning the
    ''' first hit or Nothing. Secondary inputs are reached through Secondary(WareId).
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal WareId As String) As xr_ware_resource
        Get
            For Each r As xr_ware_resource In mPrimary
                If r.Ware = WareId Then Return r
            Next
            Return Nothing
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As xr_ware_resource
        Get
            Dim res As xr_ware_resource = Nothing
            ' The index is kept within 1..Count to match the Collection's 1-based indexing, so 0
            ' or an index past the end returns Nothing instead of raising.
            If Index > 0 And Index <= mPrimary.Count Then
                res = mPrimary.Item(Index)
            End If
            Return res
        End Get
    End Property

    Public ReadOnly Property Secondary As Collection
        Get
            Return mSecondary
        End Get
    End Property

    ''' <summary>
    ''' Returns the first secondary input whose Ware equals WareId, or Nothing.
    ''' </summary>
    Public ReadOnly Property Secondary(ByVal WareId As String) As xr_ware_resource
        Get
            For Each r As xr_ware_resource In mSecondary
                If r.Ware = WareId Then Return r
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Uses the same 1..Count guard as the primary indexer.
    ''' </summary>
    Public ReadOnly Property Secondary(ByVal Index As Integer) As xr_ware_resource
        Get
            Dim res As xr_ware_resource = Nothing
            If Index > 0 And Index <= mSecondary.Count Then
                res = mSecondary.Item(Index)
            End If
            Return res
        End Get
    End Property

    Public ReadOnly Property Effects As Collection
        Get
            Return mEffects
        End Get
    End Property

    ''' <summary>
    ''' Returns the first effect whose Type equals EffectType, or Nothing if none does.
    ''' </summary>
    Public ReadOnly Property Effects(ByVal EffectType As String) As xr_ware_effect
        Get
            For Each r As xr_ware_effect In mEffects
                If r.Type = EffectType Then Return r
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Effects(ByVal Index As Integer) As xr_ware_effect
        Get
            ' An out-of-range index, including 0, returns Nothing.
            If Index > 0 And Index <= mEffects.Count Then
                Return mEffects.Item(Index)
            End If
            Return Nothing
        End Get
    End Property

End Class

''' <summary>
''' One input of a production. Ware holds a ware id that is compared against xr_ware.Id in
''' IsResource and in the lookups above.
''' </summary>
Public Class xr_ware_resource

    Private mWare As String
    Private mAmount As Integer

    Public Property Ware As String
        Get
            Return mWare
        End Get
        Set(value As String)
            mWare = value
        End Set
    End Property

    Public Property Amount As Integer
        Get
            Return mAmount
        End Get
        Set(value As Integer)
            mAmount = value
        End Set
    End Property

End Class
