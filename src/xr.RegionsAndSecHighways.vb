' Parses game XML definition files with XmlTextReader and merges what it reads into the module's
' shared galaxy model in xr.StandartGalaxy, and into collections such as xr.Regions and
' NPC_Stations. Region definitions are first collected into xr.Regions, keyed by name. Set_Regions
' then copies them onto the matching regions of each cluster, so the reading has to happen first.
' Read_SecHighWays fills the entry and exit point positions and the spline data of highways that
' already exist in the clusters, and Set_SecHighWay_Gate uses those points to attach an entry gate
' and an exit gate to the nearest zone at each end. The station, secret ship and drop readers each
' turn one macro file into a single object, and every reader reports a missing file or malformed
' XML in a message box and returns False or Nothing.
Imports System.Xml

Partial Module xr

#Region "Generate data"


#Region "Read_Region_Defenitions"
    ''' <summary>
    ''' Collects every &lt;region&gt; element of the file into xr.Regions, keyed by its name
    ''' attribute. Returns False if the file is missing or the XML cannot be parsed, and True once
    ''' the whole file has been read, even if it held no regions.
    ''' </summary>
    Private Function Read_Region_Defenitions(ByVal FilePath As String) As Boolean
        Dim Strim As XmlTextReader = Nothing
        Dim Galaxy As xr_universe_galaxy = xr.StandartGalaxy
        Dim Region As xr_universe_region = Nothing
        Dim RegionSplinetube As xr_universe_position = Nothing

        ' A missing file is reported with its path and nothing is read, so xr.Regions is left as
        ' it was.
        If Not IO.File.Exists(FilePath) Then
            MsgBox(Localize.Text("[1001, 302]:  ") & vbLf & FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return False
        Else
            Strim = New XmlTextReader(FilePath)
            ' Because whitespace nodes are suppressed, each Read lands on an element or end tag,
            ' and the end-tag tests in the inner loops depend on that. Setting XmlResolver to
            ' Nothing stops the reader from fetching external DTDs or entities.
            Strim.WhitespaceHandling = WhitespaceHandling.None
            Strim.XmlResolver = Nothing

            Do While Not Strim.EOF

                ' Only this outer Read is guarded; an XmlException raised by a Read inside the
                ' nested loops below is not caught here and propagates to the caller.
                Try
                    Strim.Read()
                Catch ex As System.Xml.XmlException
                    MsgBox(Localize.Text("[1001,301]: ") & vbLf & ex.Message, MsgBoxStyle.Critical)
                    ' A parse error also drops the whole galaxy model, so callers see no
                    ' xr.StandartGalaxy after a failed read, not a partly merged one.
                    xr.StandartGalaxy = Nothing
                    Strim.Close()
                    Return False
                End Try

                With Strim

                    If .IsStartElement Then

                        Select Case .Name
                            Case "region"
                                ' Each <region> start tag creates a fresh object, and its name
                                ' attribute later serves as the collection key.
                                Region = New xr_universe_region
                                With Strim
                                    Region.Name = .GetAttribute("name")
                                    ' Consumes the region's child elements until the reader
                                    ' reaches a node named region, which, with whitespace
                                    ' suppressed, is the closing </region> tag.
                                    Do
                                        Strim.Read()
                                        If .IsStartElement Then
                                            Select Case .Name
                                                Case "boundary"
                                                    Region.BoundaryClass = .GetAttribute("class")
                                                Case "splineposition"
                                                    RegionSplinetube = New xr_universe_position
                                                    ' Val parses the leading numeric text with '.' as
                                                    ' the decimal separator whatever the culture, and
                                                    ' gives 0 for an empty or missing attribute; for
                                                    ' example, x="12.5" gives 12.5.
                                                    RegionSplinetube.X = Val(Strim.GetAttribute("x"))
                                                    RegionSplinetube.Y = Val(Strim.GetAttribute("y"))
                                                    RegionSplinetube.Z = Val(Strim.GetAttribute("z"))
                                                    Region.SplinetubesPoints.Add(RegionSplinetube)
                                                Case "size"
                                                    ' Unlike the spline points, these attributes are
                                                    ' assigned as the raw strings GetAttribute returns,
                                                    ' so any conversion depends on the declared types of
                                                    ' these properties.
                                                    Region.Radius = .GetAttribute("r")
                                                    Region.Linear = .GetAttribute("linear")
                                                    Region.X = .GetAttribute("x")
                                                    Region.Y = .GetAttribute("y")
                                                    Region.Z = .GetAttribute("z")
                                                Case "damage"
                                                    ' The mere presence of a damage element marks the
                                                    ' region as dangerous; its attributes are not read.
                                                    Region.Danger = True
                                                ' Both nebula and asteroid elements name a ware
                                                ' through their resource attribute. The ware is
                                                ' searched linearly in xr.Wares, and an ID with no
                                                ' match there is skipped without a message.
                                                Case "nebula", "asteroid"
                                                    Dim WareId As String = .GetAttribute("resource")
                                                    Dim Ware As xr_ware = Nothing
                                                    Dim FoundedWare As Boolean = False
                                                    For Each qWare As xr_ware In xr.Wares
                                                        If qWare.Id = WareId Then
                                                            Ware = qWare
                                                            FoundedWare = True
                                                            Exit For
                                                        End If
                                                    Next
                                                    If FoundedWare Then
                                                        ' The check comes before Add because Collection.Add
                                                        ' throws an ArgumentException on an existing key.
                                                        ' Two asteroid fields with the same resource
                                                        ' therefore leave a single entry.
                                                        Dim FoundedResource As Boolean = False
                                                        For Each Resource As xr_ware In Region.Resources
                                                            If Resource.Id = Ware.Id Then
                                                                FoundedResource = True
                                                                Exit For
                                                            End If
                                                        Next
                                                        If Not FoundedResource Then
                                                            Region.Resources.Add(Ware, Ware.Id)
                                                        End If
                                                    End If
                                            End Select
                                        End If
                                    Loop Until .Name = "region"
                                    ' The collection is created lazily when the first region is
                                    ' stored.
                                    If xr.Regions Is Nothing Then
                                        xr.Regions = New Collection
                                    End If
                                    ' Region names act as unique keys across all files read into
                                    ' xr.Regions; a repeated name makes this Add throw an
                                    ' ArgumentException.
                                    xr.Regions.Add(Region, Region.Name)
                                End With
                        End Select
                    End If
                End With
            Loop

            Strim.Close()
            Return True
        End If

    End Function
#End Region

#Region "Set_Regions"
    ''' <summary>
    ''' Copies the definitions in xr.Regions onto the region objects already present in each cluster
    ''' of the standard galaxy, matching them by name. It must run after Read_Region_Defenitions has
    ''' filled xr.Regions.
    ''' </summary>
    Private Sub Set_Regions()
        Dim Galaxy As xr_universe_galaxy = xr.StandartGalaxy
        Dim Cluster As xr_universe_cluster = Nothing
        Dim Region As xr_universe_region = Nothing
        Dim FoundAlredy As Boolean = False

        ' Or evaluates both operands, which is harmless here since both are plain Is Nothing
        ' tests; either collection being absent ends the merge early.
        If Galaxy.Clusters Is Nothing Or xr.Regions Is Nothing Then Exit Sub
        For Each Cluster In Galaxy.Clusters
            For Each GalaxyRegion As xr_universe_region In Cluster.Regions
                ' Cluster regions with no definition of the same name are left untouched.
                If Not xr.Regions.Contains(GalaxyRegion.Name) Then Continue For
                Region = xr.Regions(GalaxyRegion.Name)
                If Region Is Nothing Then Continue For
                With GalaxyRegion
                    ' Scalar properties are overwritten with the definition's values.
                    .BoundaryClass = Region.BoundaryClass
                    .Radius = Region.Radius
                    .X = Region.X
                    .Y = Region.Y
                    .Z = Region.Z
                    .Linear = Region.Linear
                    .Danger = Region.Danger

                    ' Spline points are appended to whatever the cluster region already holds, so
                    ' running this merge twice duplicates them.
                    For Each RegionPoint As xr_universe_position In Region.SplinetubesPoints
                        .SplinetubesPoints.Add(RegionPoint)
                    Next
                    ' Resources are merged by Id, and a ware the cluster region already lists is
                    ' not added a second time.
                    For Each Ware As xr_ware In Region.Resources
                        FoundAlredy = False
                        If IsNothing(.Resources) = False Then
                            For Each GalaxyWare As xr_ware In .Resources
                                If GalaxyWare.Id = Ware.Id Then
                                    FoundAlredy = True
                                    Exit For
                                End If
                            Next
                        End If
                        If Not FoundAlredy Then
                            .Resources.Add(Ware)
                        End If
                    Next
                End With
            Next
        Next

    End Sub
#End Region

#Region "Set_SecHighWay_Gate"
    ''' <summary>
    ''' For each highway in each cluster, finds the zone nearest to its entry point and the zone
    ''' nearest to its exit point within each point's sector. It adds an entry or exit gate to that
    ''' zone and records the zone on the point. The two halves are the same except for the gate
    ''' type.
    ''' </summary>
    Private Sub Set_SecHighWay_Gate()
        Dim Galaxy As xr_universe_galaxy = xr.StandartGalaxy
        Dim Cluster As xr_universe_cluster
        Dim Sector As xr_universe_sector
        Dim NearestZone As xr_universe_zone
        Dim Zone As xr_universe_zone
        Dim SecHighWay As xr_universe_sechighway
        Dim NotEntered As Boolean
        Dim NearestDistant As Double
        Dim CalcDistant As Double
        Dim Gate As xr_universe_zone_gate
        Dim POINT As xr_universe_sechighway_point
        Dim Position As xr_universe_position
        Dim ZonePositionSetted As Boolean = False
        For Each Cluster In Galaxy.Clusters
            For Each SecHighWay In Cluster.SecHighWays
                ' Для входной точки СВТ
                POINT = SecHighWay.EntryPoint
                NotEntered = False
                NearestDistant = 0
                NearestZone = Nothing
                ' Picks the sector of the cluster that the highway's entry point belongs to.
                Sector = Cluster.Sectors(POINT.Sector)
                Get_Lang(Sector.Name)

                ' Holds the point's offset from the nearest zone found so far and is rewritten
                ' each time a closer zone turns up.
                Position = New xr_universe_position
                ZonePositionSetted = False
                For Each Zone In Sector.Zones
                    ' When the point has no ZonePosition, one is derived once, on the first zone
                    ' pass, as the negated AbsPosition minus the sector position. For example,
                    ' AbsPosition (1000, 0, -500) with the sector at (200, 0, 0) gives (-1200, 0,
                    ' 500). ZonePositionSetted records that the value was derived here.
                    If POINT.ZonePosition Is Nothing Then
                        POINT.ZonePosition = New xr_universe_position
                        POINT.ZonePosition.X = -POINT.AbsPosition.X - Sector.Position.X
                        POINT.ZonePosition.Y = -POINT.AbsPosition.Y - Sector.Position.Y
                        POINT.ZonePosition.Z = -POINT.AbsPosition.Z - Sector.Position.Z
                        ZonePositionSetted = True
                    End If
                    With POINT.ZonePosition
                        ' While NotEntered is False, the current zone is the first one, so it
                        ' seeds the nearest zone and its distance without any comparison.
                        If Not NotEntered Then
                            NearestZone = Zone
                            Position.X = .X - Zone.Position.X
                            Position.Y = .Y - Zone.Position.Y
                            Position.Z = .Z - Zone.Position.Z

                            ' Plain Euclidean distance between the point and the zone's position;
                            ' a point at (3, 4, 0) and a zone at the origin are 5 apart.
                            NearestDistant = Math.Sqrt((.X - Zone.Position.X) ^ 2 + (.Y - Zone.Position.Y) ^ 2 + (.Z - Zone.Position.Z) ^ 2)
                            NotEntered = True
                        Else
                            CalcDistant = Math.Sqrt((.X - Zone.Position.X) ^ 2 + (.Y - Zone.Position.Y) ^ 2 + (.Z - Zone.Position.Z) ^ 2)
                            ' The strict less-than keeps the earlier zone when two distances tie,
                            ' so the order of Sector.Zones decides ties.
                            If CalcDistant < NearestDistant Then
                                NearestZone = Zone
                                Position.X = .X - Zone.Position.X
                                Position.Y = .Y - Zone.Position.Y
                                Position.Z = .Z - Zone.Position.Z

                                NearestDistant = CalcDistant
                            End If
                        End If

                    End With

                Next

                Gate = New xr_universe_zone_gate
                With Gate
                    ' The key is built from the zone's current gate count, so a zone that already
                    ' holds two gates gives the new one "gate_2"; keys stay distinct as long as
                    ' gates are only appended.
                    .Key = "gate_" & NearestZone.Gates.Count
                    .GateType = xr_universe_zone_gate.GateTypes.EntryGate
                    .WayType = xr_universe_zone_gate.WayTypes.SecHighway
                    .Way = SecHighWay
                    ' If the zone position was derived in this pass, the gate takes the item at
                    ' index 1 of the nearest zone's UnknownGatePosition; otherwise it takes the
                    ' computed offset from that zone.
                    If ZonePositionSetted Then
                        .Position = NearestZone.UnknownGatePosition.Item(1)
                    Else
                        .Position = Position
                    End If
                End With

                NearestZone.Gates.Add(Gate)


                ' Storing the zone on the point ties the highway end to the same zone that now
                ' holds its gate.
                POINT.Zone = NearestZone

                ' Для выходной точки СВТ
                POINT = SecHighWay.ExitPoint
                NotEntered = False
                NearestDistant = 0
                NearestZone = Nothing
                ' Picks the sector of the cluster that the exit point belongs to.
                Sector = Cluster.Sectors(POINT.Sector)
                Get_Lang(Sector.Name)

                Position = New xr_universe_position
                ZonePositionSetted = False
                For Each Zone In Sector.Zones
                    ' The same derivation as for the entry point, for an exit point that has no
                    ' ZonePosition yet.
                    If POINT.ZonePosition Is Nothing Then
                        POINT.ZonePosition = New xr_universe_position
                        POINT.ZonePosition.X = -POINT.AbsPosition.X - Sector.Position.X
                        POINT.ZonePosition.Y = -POINT.AbsPosition.Y - Sector.Position.Y
                        POINT.ZonePosition.Z = -POINT.AbsPosition.Z - Sector.Position.Z
                        ZonePositionSetted = True
                    End If
                    With POINT.ZonePosition
                        If Not NotEntered Then
                            NearestZone = Zone
                            Position.X = .X - Zone.Position.X
                            Position.Y = .Y - Zone.Position.Y
                            Position.Z = .Z - Zone.Position.Z
                            NearestDistant = Math.Sqrt((.X - Zone.Position.X) ^ 2 + (.Y - Zone.Position.Y) ^ 2 + (.Z - Zone.Position.Z) ^ 2)
                            NotEntered = True
                        Else
                            CalcDistant = Math.Sqrt((.X - Zone.Position.X) ^ 2 + (.Y - Zone.Position.Y) ^ 2 + (.Z - Zone.Position.Z) ^ 2)
                            ' The same strict comparison as for the entry point: the first zone at
                            ' the minimum distance wins.
                            If CalcDistant < NearestDistant Then
                                NearestZone = Zone
                                Position.X = .X - Zone.Position.X
                                Position.Y = .Y - Zone.Position.Y
                                Position.Z = .Z - Zone.Position.Z
                                NearestDistant = CalcDistant
                            End If
                        End If
                    End With
                Next


                Gate = New xr_universe_zone_gate
                With Gate
                    ' The exit gate is numbered after every gate already in the zone, including an
                    ' entry gate just added there by this highway.
                    .Key = "gate_" & NearestZone.Gates.Count
                    .GateType = xr_universe_zone_gate.GateTypes.ExitGate
                    .WayType = xr_universe_zone_gate.WayTypes.SecHighway
                    .Way = SecHighWay
                    ' The same choice of gate position as for the entry gate, driven by whether
                    ' the exit point's zone position was derived in this pass.
                    If ZonePositionSetted Then
                        .Position = NearestZone.UnknownGatePosition.Item(1)
                    Else
                        .Position = Position
                    End If
                End With

                NearestZone.Gates.Add(Gate)

                POINT.Zone = NearestZone
            Next
        Next


    End Sub

#End Region


#Region "Обрабатывает NPC-станцию"
    ''' <summary>
    ''' Parses one station macro file into an object holding its Id, name and description. As a side
    ''' effect, each new station Id has its building read through Read_Station_Macro and stored once
    ''' in NPC_Stations under that Id. Returns Nothing if the file is missing or the XML cannot be
    ''' parsed.
    ''' </summary>
    Public Function Read_NPC_Station(ByVal FilePath As String) As xr_universe_npc_station
        Dim Strim As XmlTextReader
        Dim Station As New xr_universe_npc_station
        Dim Build As xr_station = Nothing

        If Not IO.File.Exists(FilePath) Then
            ' A missing file is reported with its path, and Nothing is returned without touching
            ' NPC_Stations.
            MsgBox(Localize.Text("[1001,302]: ") & vbLf & FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return Nothing
        Else
            Strim = New XmlTextReader(FilePath)
            Strim.WhitespaceHandling = WhitespaceHandling.None
            Strim.XmlResolver = Nothing

            Do While Not Strim.EOF
                Try
                    Strim.Read()
                Catch ex As System.Xml.XmlException
                    MsgBox(Localize.Text("[1001,301]: ") & vbLf & ex.Message, MsgBoxStyle.Critical)
                    Strim.Close()
                    Return Nothing
                End Try

                With Strim
                    If .IsStartElement Then

                        Select Case .Name
                            Case "macro"
                                ' The macro's name attribute becomes the station Id and also the
                                ' key used for NPC_Stations.
                                Station.Id = .GetAttribute("name")
                                Dim StantAlredy As Boolean = False
                                ' A station Id that is already registered skips the building
                                ' lookup through Continue Do, but parsing goes on, so the
                                ' properties element still fills Station.
                                If Not IsNothing(NPC_Stations) Then
                                    For Each qStation As xr_station In NPC_Stations
                                        If qStation.Id = Station.Id Then
                                            StantAlredy = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                If StantAlredy Then Continue Do
                                ' Get_IndexedFiles receives a Collection whose one entry has the
                                ' Id as both item and key, from the collection initializer calling
                                ' Add(Id, Id). The first item of its result is passed to
                                ' Read_Station_Macro, and a Nothing result skips registration.
                                Dim BuildPath As Collection = Get_IndexedFiles(New Collection() From {{Station.Id, Station.Id}}, FilesDestination)
                                If IsNothing(BuildPath) Then Continue Do
                                Build = Read_Station_Macro(BuildPath(1))
                                ' Id and Macro of the building are overwritten with the station
                                ' Id, so the key in NPC_Stations always equals the building's Id.
                                If IsNothing(Build) = False Then
                                    Build.Id = Station.Id
                                    Build.Macro = Station.Id
                                    If IsNothing(NPC_Stations) Then
                                        NPC_Stations = New Collection
                                    End If
                                    NPC_Stations.Add(Build, Build.Id)
                                Else
                                    Continue Do
                                End If
                            Case "properties"
                                ' This Read moves one node past <properties> onto its first child,
                                ' and name and description are taken from that child, not from
                                ' properties itself.
                                Strim.Read()
                                Station.Name = .GetAttribute("name")
                                Station.Description = .GetAttribute("description")
                            Case "connection"
                                ' The loop advances the reader through the connection's content
                                ' until a node named connection, its closing tag, so the outer
                                ' loop carries on after it.
                                Dim Ref As String = .GetAttribute("ref")

                                Do
                                    Strim.Read()
                                    If .IsStartElement Then
                                        Select Case .Name
                                            Case "build"
                                            Case "macro"
                                        End Select
                                    End If
                                Loop Until Strim.Name = "connection"

                        End Select

                    End If


                End With

            Loop

            Strim.Close()
            ' The station is returned even when the file held no macro or properties element, with
            ' those fields left at their defaults.
            Return Station
        End If

    End Function

#End Region

#Region "Обработка подгенерируемых кораблей"
    ''' <summary>
    ''' Returns a ship whose Id is the name of the macro element and whose name and description come
    ''' from the first child of the properties element. It returns as soon as properties has been
    ''' handled, and gives Nothing for a missing file, an XML error or a file with no properties
    ''' element.
    ''' </summary>
    Private Function Read_Secret_Ship(ByVal FilePath As String) As xr_universe_secret_ship
        Dim Strim As XmlTextReader
        Dim Product As xr_universe_secret_ship = Nothing

        If Not IO.File.Exists(FilePath) Then
            MsgBox(Localize.Text("[1001,302]: ") & vbLf & FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return Nothing
        Else
            Strim = New XmlTextReader(FilePath)
            Strim.WhitespaceHandling = WhitespaceHandling.None
            Strim.XmlResolver = Nothing


            Do While Not (Strim.EOF)
                Try
                    Strim.Read()
                Catch ex As System.Xml.XmlException
                    MsgBox(Localize.Text("[1001,301]: ") & vbLf & ex.Message, MsgBoxStyle.Critical)
                    ' As in the region and highway readers, a parse error also clears
                    ' xr.StandartGalaxy.
                    xr.StandartGalaxy = Nothing
                    Strim.Close()
                    Return Nothing
                End Try


                With Strim
                    If .IsStartElement Then
                        Select Case .Name
                            Case "macro"
                                Product = New xr_universe_secret_ship
                                Product.Id = .GetAttribute("name")
                            Case "properties"
                                ' Steps onto the first child of properties, where the name and
                                ' description attributes are read.
                                Strim.Read()
                                Product.Name = .GetAttribute("name")
                                Product.Description = .GetAttribute("description")
                                ' The reader is closed before the early return, since the loop and
                                ' the closing code after it are bypassed.
                                Strim.Close()
                                Return Product

                        End Select
                    End If
                End With
            Loop
            Strim.Close()
            ' Reached only when the whole file held no properties element, even if a macro element
            ' had set Product.
            Return Nothing
        End If
    End Function
#End Region

#Region "Обработка контейнеров"
    ''' <summary>
    ''' Works like Read_Secret_Ship for container drops: the macro element gives the Id and class,
    ''' the first child of properties gives the name, and the object is returned once properties has
    ''' been read.
    ''' </summary>
    Private Function Read_Drops(ByVal FilePath As String) As xr_universe_drops
        Dim Strim As XmlTextReader
        Dim Drop As xr_universe_drops = Nothing

        If Not IO.File.Exists(FilePath) Then
            MsgBox(Localize.Text("[1001,302]: ") & vbLf & FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return Nothing
        Else
            Strim = New XmlTextReader(FilePath)
            Strim.WhitespaceHandling = WhitespaceHandling.None
            Strim.XmlResolver = Nothing

            Do While Not (Strim.EOF)

                Try
                    Strim.Read()
                Catch ex As System.Xml.XmlException
                    MsgBox(Localize.Text("[1001,301]: ") & vbLf & ex.Message, MsgBoxStyle.Critical)
                    xr.StandartGalaxy = Nothing
                    Strim.Close()
                    Return Nothing
                End Try
                With Strim
                    If .IsStartElement Then
                        Select Case .Name
                            Case "macro"
                                Drop = New xr_universe_drops
                                Drop.Id = .GetAttribute("name")
                                ' The class attribute is kept on the drop as well as its name
                                ' attribute.
                                Drop.DropClass = .GetAttribute("class")

                            Case "properties"
                                ' Moves onto the first child of properties, whose name attribute
                                ' becomes the drop's name.
                                Strim.Read()
                                Drop.Name = .GetAttribute("name")
                                Strim.Close()
                                Return Drop
                        End Select
                    End If
                End With
            Loop
            ' Reached only when no properties element was found, so the caller gets Nothing even
            ' if a macro element created Drop.
            Strim.Close()
            Return Nothing
        End If
    End Function

#End Region

#Region "Set_SecHighWays"
    ''' <summary>
    ''' Reads one highway macro file and fills the matching highway, found by name among all
    ''' clusters of the standard galaxy, with entry and exit positions, spline points and radius.
    ''' Returns True whenever the file parses, even if no highway matches the macro name.
    ''' </summary>
    Private Function Read_SecHighWays(ByVal FilePath As String) As Boolean
        Dim Strim As XmlTextReader = Nothing
        Dim Galaxy As xr_universe_galaxy = xr.StandartGalaxy
        Dim Cluster As xr_universe_cluster = Nothing
        Dim SecHighWay As xr_universe_sechighway = Nothing
        Dim POINT As xr_universe_sechighway_point

        If Not IO.File.Exists(FilePath) Then
            MsgBox(Localize.Text("[1001,302]: ") & vbLf & FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return False
        Else
            Strim = New XmlTextReader(FilePath)
            Strim.WhitespaceHandling = WhitespaceHandling.None
            Strim.XmlResolver = Nothing


            Do While Not Strim.EOF

                Try
                    Strim.Read()
                Catch ex As System.Xml.XmlException
                    MsgBox(Localize.Text("[1001,301]: ") & vbLf & ex.Message, MsgBoxStyle.Critical)
                    xr.StandartGalaxy = Nothing
                    Strim.Close()
                    Return False
                End Try

                With Strim
                    If .IsStartElement Then
                        Select Case .Name
                            Case "macro"
                                Dim GetId As String = .GetAttribute("name")
                                Dim GetClass As String = .GetAttribute("class")
                                Dim Founded As Boolean = False
                                ' The outer loop stops once a match is found. The Founded flag,
                                ' not SecHighWay, decides whether a match was made, because after
                                ' a full For Each the outer variable still holds the last highway
                                ' visited.
                                For Each Cluster In Galaxy.Clusters
                                    If Founded Then Exit For
                                    For Each SecHighWay In Cluster.SecHighWays
                                        If SecHighWay.Id = GetId Then
                                            Founded = True
                                            Exit For
                                        End If
                                    Next

                                Next
                                If Founded AndAlso Not IsNothing(SecHighWay) Then
                                    ' Consumes the macro's children until the closing macro tag.
                                    ' When no highway matched, the outer loop walks past these
                                    ' children and ignores them.
                                    Do
                                        Strim.Read()
                                        If .IsStartElement Then
                                            Select Case .Name
                                                Case "component" 'Из него можно прочитать содержимое тэга <component ref="suntemplate.subway"/>
                                                Case "connections" ' Извлечение информации о внутренних подключениях
                                                    Do
                                                        Strim.Read()
                                                        If .IsStartElement Then
                                                            Select Case .Name
                                                                Case "connection"
                                                                    POINT = Nothing
                                                                    ' The ref attribute selects the entry or the exit
                                                                    ' point of the matched highway, and POINT is cleared
                                                                    ' first so that an earlier connection's point is
                                                                    ' never reused.
                                                                    If .GetAttribute("ref") = "entrypoint" Then
                                                                        POINT = SecHighWay.EntryPoint
                                                                    ElseIf .GetAttribute("ref") = "exitpoint" Then
                                                                        POINT = SecHighWay.ExitPoint
                                                                    End If
                                                                    Do
                                                                        Strim.Read()
                                                                        If .IsStartElement Then
                                                                            Select Case .Name
                                                                                Case "offset"
                                                                                    ' Reads every node inside offset, end tags included,
                                                                                    ' until the closing offset tag; only position nodes
                                                                                    ' are used, so the last one wins.
                                                                                    Do
                                                                                        Strim.Read()
                                                                                        Dim lName As String = Strim.Name
                                                                                        Select Case lName
                                                                                            Case "position"
                                                                                                Dim Position As New xr_universe_position
                                                                                                Position.X = Val(Strim.GetAttribute("x"))
                                                                                                Position.Y = Val(Strim.GetAttribute("y"))
                                                                                                Position.Z = Val(Strim.GetAttribute("z"))
                                                                                                ' This absolute position is what Set_SecHighWay_Gate
                                                                                                ' converts into a zone-relative position when the
                                                                                                ' point has none.
                                                                                                POINT.AbsPosition = Position
                                                                                        End Select
                                                                                    Loop Until Strim.Name = "offset"
                                                                            End Select
                                                                        End If
                                                                    Loop Until Strim.Name = "connection"
                                                            End Select
                                                        End If
                                                    Loop Until Strim.Name = "connections"
                                                Case "properties"
                                                    ' Skips forward to the first node named boundary
                                                    ' inside properties.
                                                    Do
                                                        Strim.Read()
                                                    Loop Until Strim.Name = "boundary"
                                                    ' Spline data is read only for the splinetube
                                                    ' boundary class, and reading stops at the next node
                                                    ' named boundary, its closing tag.
                                                    If Strim.GetAttribute("class") = "splinetube" Then
                                                        Do
                                                            Strim.Read()
                                                            If Strim.Name = "splineposition" Then
                                                                Dim Position As New xr_universe_position
                                                                Position.X = Val(Strim.GetAttribute("x"))
                                                                Position.Y = Val(Strim.GetAttribute("y"))
                                                                Position.Z = Val(Strim.GetAttribute("z"))
                                                                ' Spline positions are appended in document order.
                                                                SecHighWay.Splinetube.Add(Position)
                                                            ElseIf Strim.Name = "size" Then
                                                                ' The radius is assigned as the raw attribute
                                                                ' string.
                                                                SecHighWay.Radius = Strim.GetAttribute("r")
                                                            End If
                                                        Loop Until .Name = "boundary"
                                                    End If
                                            End Select
                                        End If
                                    Loop Until .Name = "macro"
                                End If
                        End Select
                    End If
                End With
            Loop
            ' Closes the reader and reports success once the whole file has been walked.
            Strim.Close()
            Return True
        End If

    End Function
#End Region

#End Region

End Module
