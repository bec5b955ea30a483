' Walks the galaxy part of a save file with a forward-only XML reader and merges what it finds
' into the complex's galaxy. Clusters, sectors and zones are matched by their macro, and temporary
' zones are built from their offset. Player stations are placed on build connections or build
' anchors, NPC stations are loaded or refreshed, and ships with cargo are kept as sector traders.
' The current cluster, sector, zone, connection name and builder anchors are held in locals, so
' each nested component is resolved against the last one seen above it. Station and ship bodies
' are handed to ReadSaveStation and ReadShip on the same reader, and the complex's import settings
' decide whether stations are created, updated, replaced or skipped.
Imports System.IO
Imports System.Xml

Partial Module user

#Region "Declarations"

#Region "Members"

#End Region

#End Region

#Region "Read"

#Region "ReadSaveGalaxy"

    ''' <summary>
    ''' Merges the galaxy content at the reader's position into complex.Galaxy until a node named
    ''' "universe" is reached. It returns Canceled when CancelOperation is set and HasError for any
    ''' exception. Any failing status from ReadSaveStation or ReadShip is returned unchanged and
    ''' ends the walk at once; otherwise it returns Succesful. progress may be Nothing. tab is the
    ''' base indentation, which grows by three per nesting level and is passed on to ReadSaveStation
    ''' together with logging and Version. Objects merged before an early return stay in the complex
    ''' and galaxies.
    ''' </summary>
    Private Function ReadSaveGalaxy(ByVal complex As user_complex, ByVal reader As XmlTextReader, ByVal progress As ProgressBar, ByVal tab As Integer, ByVal log As Boolean, ByVal Version As Integer) As OperationStatus
        Dim galaxy As xr_universe_galaxy = Nothing
        ' cluster, sector and zone hold the last matched component at each level. They keep that
        ' value until the next component of the same level replaces them, so every nested
        ' component is resolved against whatever was matched most recently above it.
        Dim cluster As xr_universe_cluster = Nothing
        Dim sector As xr_universe_sector = Nothing
        ' Holds the zone built from a "tempzone" component until a station needs a zone to sit in.
        ' It is cleared at every zone component, so a tempzone's position never carries over to
        ' the next zone.
        Dim connectionzone As xr_universe_zone = Nothing
        Dim zone As xr_universe_zone = Nothing
        Dim buildcon As xr_universe_buildcon = Nothing
        ' Build anchors taken from builder ships in the current zone, each carrying its ship's
        ' position. It stays Nothing until the first builder ship with anchors and is reset at
        ' every zone, so player stations only match anchors gathered earlier in the same zone.
        Dim anchors As Collection = Nothing
        Dim npc_Station As xr_universe_npc_station = Nothing
        Dim Station As user_station = Nothing
        ' owner and index are read from each station element; index falls back to 1 when the
        ' nameindex attribute is missing.
        Dim owner As String = ""
        Dim index As Integer = 0
        ' Lowercased name of the last connection element seen. The component nested in that
        ' connection uses it to find its build connection or NPC build connection.
        Dim connection As String = ""
        Dim _class As String = ""
        Dim macro As String = ""
        ' Indentation handed to nested reads: tab+3 inside a cluster, tab+6 inside a sector and
        ' tab+9 inside a zone, and stations are read with tabbing+3 on top of that.
        Dim tabbing As Integer = tab
        Dim logging As Boolean = log
        ' Progress counters: ObjectsCountTotal is fixed from the galaxy's zone count when the
        ' first galaxy component is read, and ObjectsCount counts only the zones found by id.
        Dim ObjectsCountTotal As Integer = 0
        Dim ObjectsCount As Integer = 0

        ' Any exception in the walk is turned into HasError. For example, a nameindex attribute
        ' that is not numeric, or a sector read while no cluster is matched, ends the walk with
        ' that status.
        Try
            With reader
                Do
                    ' The UI gets a turn once per node, which keeps the window responsive and lets
                    ' CancelOperation turn True during a long read; the check follows right after
                    ' so a cancel stops the walk before the next node.
                    Application.DoEvents()
                    If CancelOperation = True Then
                        Return OperationStatus.Canceled
                    End If
                    ' Only start elements are dispatched; end elements, text and other nodes just
                    ' move the reader one node on.
                    If .IsStartElement Then                         'only parse start elements ignore EndElements,
                        Select Case .Name
                            Case "connection"                       'read the connection 
                                ' The connection name is lowercased so that later comparisons with
                                ' it do not depend on case.
                                connection = LCase(.GetAttribute("connection"))
                                ' Read steps into the connection's children, so the component
                                ' inside is handled on the next pass while connection still holds
                                ' this name; an empty connection is skipped whole.
                                If .IsEmptyElement = False Then
                                    .Read() '>
                                Else
                                    .Skip() 'skip empty elements
                                End If
                            Case "component"
                                ' Class and macro are lowercased here, so every class test below
                                ' and every id lookup by macro ignores the case used in the file.
                                _class = LCase(.GetAttribute("class"))
                                macro = LCase(.GetAttribute("macro"))
                                Select Case _class
                                    Case "galaxy"
                                        'First create a new galaxy:
                                        galaxy = complex.Galaxy
                                        ' The total is the zone count plus one and is set only by
                                        ' the first galaxy component. With 49 zones the total is
                                        ' 50, so after all 49 zones are read the bar shows
                                        ' 49*100/50 = 98.
                                        If ObjectsCountTotal = 0 Then ObjectsCountTotal = galaxy.ZonesCount + 1
                                        'Then continue reading from the file
                                        If .IsEmptyElement = False Then .Read() Else .Skip()
                                    Case "cluster"
                                        If (IsNothing(cluster) = False) And (log = True) Then
                                        End If
                                        ' Deeper components are indented three steps further than
                                        ' the galaxy's base.
                                        tabbing = tab + 3
                                        '... and from now on load objects into that cluster if available.
                                        cluster = galaxy.GetClusterById(macro)
                                        If (IsNothing(cluster) = False) And (log = True) Then
                                        End If
                                        ' An unknown cluster has its whole subtree skipped, so
                                        ' none of its sectors are merged into the cluster matched
                                        ' before it. A known cluster is entered, unless it is
                                        ' empty, in which case it is skipped.
                                        If cluster Is Nothing Then .Skip() Else If .IsEmptyElement = False Then .Read() Else .Skip()
                                    Case "sector"
                                        If (IsNothing(sector) = False) And (logging = True) Then
                                        End If
                                        tabbing = tab + 6
                                        '... and from now on load objects into that sector if available.
                                        sector = cluster.GetSectorById(macro)
                                        If (IsNothing(sector) = False) And (logging = True) Then
                                        End If
                                        ' As with clusters, an unknown sector is skipped whole and
                                        ' a known one is entered.
                                        If sector Is Nothing Then .Skip() Else If .IsEmptyElement = False Then .Read() Else .Skip()
                                    Case "zone"
                                        If (IsNothing(zone) = False) And (logging = True) Then
                                        End If
                                        ' Zone indentation, plus a reset of the per-zone state:
                                        ' the tempzone copy and the builder anchors of the
                                        ' previous zone are dropped here.
                                        tabbing = tab + 9
                                        connectionzone = Nothing
                                        anchors = Nothing
                                        ' A "tempzone" is never looked up by id. It is always
                                        ' rebuilt from the template below and only placed in a
                                        ' sector once a station needs it.
                                        If macro = "tempzone" Then
                                            zone = Nothing
                                        Else
                                            zone = sector.GetZoneById(macro)
                                        End If
                                        If zone Is Nothing Then
                                            If macro = "tempzone" Then
                                                ' Each tempzone becomes its own copy of xr.TempZone
                                                ' with a fresh key from GetTempZoneKey, so two
                                                ' tempzones in one file never share a key. The name
                                                ' attribute replaces the template's name only when
                                                ' it is present.
                                                connectionzone = Copy_Zone(xr.TempZone)
                                                With connectionzone
                                                    .Key = GetTempZoneKey()
                                                    Dim attribute As String = reader.GetAttribute("name")
                                                    If attribute IsNot Nothing Then .Name = attribute
                                                End With
                                                ' Advances node by node to the first node named
                                                ' "offset"; nodes before it are passed over without
                                                ' being dispatched.
                                                Do : .Read() : Loop Until .Name = "offset"
                                                ' An empty offset has no position child, so the zone
                                                ' keeps the position it was copied with from the
                                                ' template.
                                                If .IsEmptyElement = False Then
                                                    ' Walks the offset's children until its end element.
                                                    ' Any other non-empty child is skipped whole, so
                                                    ' names deeper inside it are never tested against
                                                    ' "offset".
                                                    Do
                                                        .Read()
                                                        If .IsStartElement = True Then
                                                            Select Case .Name
                                                                Case "position"
                                                                    ' The x, y and z attributes are handed to
                                                                    ' xr.GetPositionAt as read and become the tempzone's
                                                                    ' position, which is later used to find or place the
                                                                    ' zone in the sector.
                                                                    connectionzone.Position = xr.GetPositionAt(reader.GetAttribute("x"), reader.GetAttribute("y"), reader.GetAttribute("z"))
                                                                Case Else
                                                                    If reader.IsEmptyElement = False Then
                                                                        reader.Skip()
                                                                    End If
                                                            End Select
                                                        End If
                                                    Loop Until .Name = "offset"
                                                End If
                                            End If
                                            ' After the offset loop the reader sits on the offset
                                            ' end element, which is not empty, so Read moves on to
                                            ' the zone's next child; if the offset was empty the
                                            ' reader is still on it and Skip passes it. A
                                            ' non-tempzone that was not found is entered too: its
                                            ' ships are still read, but its stations are skipped
                                            ' because no zone is set.
                                            If .IsEmptyElement = False Then .Read() Else .Skip()
                                        Else
                                            ' Only zones found by id advance the bar. With a total
                                            ' of 50, the 51st such zone gives 5100/50 = 102, which
                                            ' is capped to 100; below that cap the value is the
                                            ' plain percentage, so 25 zones give 50.
                                            ObjectsCount += 1
                                            If IsNothing(progress) = False And ObjectsCountTotal > 0 Then
                                                If CInt((ObjectsCount * 100) / ObjectsCountTotal) > 100 _
                                                Then progress.Value = 100 _
                                                Else progress.Value = (ObjectsCount * 100) / ObjectsCountTotal
                                            End If
                                            If log = True Then
                                            End If
                                            If .IsEmptyElement = False Then .Read() Else .Skip()
                                        End If
                                    ' A station needs a zone. For a tempzone the zone is resolved
                                    ' here on its first station; after that zone is set, and later
                                    ' stations in the same tempzone go straight on.
                                    Case "station"
                                        'We add the loaded station to the galaxy
                                        'So we first check if there is already a zone loaded where we can put the station int.
                                        If zone Is Nothing Then
                                            If connectionzone IsNot Nothing Then
                                                'Look for a zone in the user sector at the position of the connection zone
                                                zone = sector.GetZoneByPosition(connectionzone.Position)
                                                If zone Is Nothing Then
                                                    ' The tempzone copy itself becomes the sector's
                                                    ' zone, keyed by its temp key and linked back to the
                                                    ' sector.
                                                    zone = connectionzone
                                                    zone.Sector = sector
                                                    'We do add the zone to the sector
                                                    sector.Zones.Add(zone, zone.Key)
                                                    'Now that the zone has been added to the sector,
                                                    'We check if the sector is also loaded in the standard galaxy
                                                    Dim StandardSector As xr_universe_sector = xr.StandartGalaxy.GetSectorByConnection(sector.Key)
                                                    If StandardSector Is Nothing = False AndAlso StandardSector.GetZoneByPosition(zone.Position) Is Nothing Then
                                                        'the zone is missing, we add it to the sector too.
                                                        connectionzone = Copy_Zone(zone)
                                                        connectionzone.Sector = StandardSector
                                                        StandardSector.Zones.Add(connectionzone, connectionzone.Key)
                                                    End If
                                                    'We check if the new zone figures in the other galaxies too,
                                                    'And if the new zone is present in the other galaxies if they are present there too
                                                    For Each universe As user_universe In Form_Main.Combo_Universe.Items
                                                        StandardSector = universe.Galaxy.GetSectorByConnection(sector.Key)
                                                        If StandardSector Is Nothing = False Then
                                                            If StandardSector.GetZoneByPosition(connectionzone.Position) Is Nothing Then
                                                                connectionzone = Copy_Zone(zone)
                                                                connectionzone.Sector = StandardSector
                                                                StandardSector.Zones.Add(connectionzone, connectionzone.Key)
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            Else
                                                ' With neither a found zone nor a tempzone there is
                                                ' nowhere to put the station. Its whole element is
                                                ' skipped, and Exit Select ends the class dispatch
                                                ' for this node.
                                                .Skip() 'skip the station
                                                Exit Select
                                            End If
                                        End If
                                        ' Owner is lowercased, so "player" matches in any case.
                                        ' nameindex is converted to an Integer and defaults to 1
                                        ' when the attribute is missing.
                                        owner = LCase(.GetAttribute("owner"))
                                        If IsNothing(.GetAttribute("nameindex")) = False Then _
                                        index = .GetAttribute("nameindex") Else index = 1
                                        Dim name As String = .GetAttribute("name")
                                        Select Case owner
                                            Case "player"
                                                ' Player stations are read only when
                                                ' ImportingUserStations is set; otherwise the
                                                ' element is skipped below.
                                                If complex.ImportSettings.ImportingUserStations = True Then
                                                    ' Declare a reference to a possible stations on buildcons
                                                    buildcon = zone(connection)
                                                    ' Check if the selected buildcons has a station under construction
                                                    If IsNothing(buildcon) = False Then
                                                        ' get the station currently constructing on the buildcons and 
                                                        Station = complex.GetStationByBuildcon(zone.Key, buildcon.Key)
                                                        If IsNothing(Station) = False Then
                                                            ' If the station exist
                                                            If complex.ImportSettings.UpdatingUserStations = True Then
                                                                ' If the station exist with the same reservedname then read the properties of the file into the station
                                                                'and don't remove the station
                                                                If LCase(Station.Id) = LCase(macro) Then
                                                                    With Station
                                                                        ' Len gives zero for an empty or missing name, so
                                                                        ' only a non-empty name from the file replaces the
                                                                        ' existing one.
                                                                        If Len(name) Then
                                                                            .Name = name
                                                                        End If
                                                                    End With
                                                                    ' The station element's body is read into the
                                                                    ' existing station. A failing status is returned at
                                                                    ' once and ends the whole galaxy walk.
                                                                    Dim status As OperationStatus = ReadSaveStation(Station, reader, tabbing + 3, logging, Version)
                                                                    If status <> OperationStatus.Succesful Then
                                                                        Return status
                                                                    Else
                                                                        ' The station is initialized after its content is
                                                                        ' read, then marked as existing and unchanged, since
                                                                        ' it now matches the file.
                                                                        Station.Initialize()
                                                                        Station.HasChanged = False
                                                                        Station.Exists = True
                                                                    End If
                                                                Else
                                                                    'The two names don't match so we can proceed in 3 ways:
                                                                    Select Case complex.ImportSettings.ExceptionsHandlings
                                                                        Case user_import_settings.ImportExceptionsHandling.OverloadStations
                                                                            'We overload the station
                                                                            Form_Main.Complex_RemoveStation(complex, Station)
                                                                            Station = Nothing
                                                                        Case user_import_settings.ImportExceptionsHandling.DeleteStationLocation
                                                                            'we remove the link between the buildcon and the selected station
                                                                            Station.Buildcon = Nothing
                                                                            buildcon.Station = Nothing
                                                                            Station.HasChanged = False
                                                                        Case user_import_settings.ImportExceptionsHandling.Confirmation
                                                                            ' The localized message gets the file's station name
                                                                            ' in place of %%1 and the existing station's name in
                                                                            ' place of %%2.
                                                                            If MsgBox(Replace(Replace(xr.Localize.Text("[1001,317]"), "%%1", name), "%%2", Station.Name) _
                                                                                        & vbLf & xr.Localize.Text("[1001,318]") & vbLf & xr.Localize.Text("[1001,319]"), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.Yes Then
                                                                                ' We delete the station at the location on that buildcon
                                                                                Form_Main.Complex_RemoveStation(complex, Station)
                                                                                Station = Nothing
                                                                            Else
                                                                                'we remove the link between the buildcon and the selected station
                                                                                Station.Buildcon = Nothing
                                                                                buildcon.Station = Nothing
                                                                                Station.HasChanged = False
                                                                            End If
                                                                    End Select
                                                                    ' Then we create the station from its macro and start reading the file into it,
                                                                    ' once it was created, and set the owner to the current complex.
                                                                    'Check if type Macro station object exist:
                                                                    Dim reference As user_station = Station_New(macro)
                                                                    'so when the requested macro exists we can create a station
                                                                    If IsNothing(reference) = False Then
                                                                        With reference
                                                                            .Id = macro
                                                                            If Len(name) Then .Name = name
                                                                            .Buildcon = buildcon
                                                                            'start reading the station content
                                                                        End With
                                                                        ' Content is read before the station is linked, so a
                                                                        ' failed read returns early and leaves the new
                                                                        ' station outside the complex and off the buildcon.
                                                                        Dim status As OperationStatus = ReadSaveStation(reference, reader, tabbing + 3, logging, Version)
                                                                        If status <> OperationStatus.Succesful Then
                                                                            Return status
                                                                        Else
                                                                            ' Position comes from the buildcon and not from the
                                                                            ' file, and both sides are linked. The station is
                                                                            ' added to complex.Stations under its Key; a key
                                                                            ' already in the collection throws, which returns
                                                                            ' HasError.
                                                                            reference.Position = buildcon.Position
                                                                            buildcon.Station = reference
                                                                            reference.Exists = True
                                                                            complex.Stations.Add(reference, reference.Key)
                                                                            reference.Complex = complex
                                                                            reference.Initialize()
                                                                            reference.HasChanged = False
                                                                            reference = Nothing
                                                                        End If
                                                                    Else
                                                                        .Skip() 'skip empty elements
                                                                    End If
                                                                End If
                                                            ElseIf complex.ImportSettings.UpdatingUserStations = False Then
                                                                'We skipp the loading of the file.
                                                                .Skip() 'skip empty elements
                                                            End If
                                                        Else
                                                            ' Free buildcon: a new station is created from the
                                                            ' macro, read and placed on it, in the same order as
                                                            ' above.
                                                            Dim reference As user_station = Station_New(macro)
                                                            'so when the requested macro exists we can create a station
                                                            If IsNothing(reference) = False Then
                                                                With reference
                                                                    .Id = macro
                                                                    If Len(name) Then .Name = name
                                                                    .Buildcon = buildcon
                                                                    'start reading the station content
                                                                End With
                                                                Dim status As OperationStatus = ReadSaveStation(reference, reader, tabbing + 3, logging, Version)
                                                                If status <> OperationStatus.Succesful Then
                                                                    Return status
                                                                Else
                                                                    reference.Position = buildcon.Position
                                                                    buildcon.Station = reference
                                                                    reference.Exists = True
                                                                    complex.Stations.Add(reference, reference.Key)
                                                                    reference.Complex = complex
                                                                    reference.Initialize()
                                                                    reference.HasChanged = False
                                                                    reference = Nothing
                                                                End If
                                                            Else
                                                                .Skip() 'skip empty elements
                                                            End If
                                                        End If
                                                    Else
                                                        ' No buildcon matches the connection, so the station
                                                        ' is created with no buildcon. Where it goes is
                                                        ' decided after its content is read, since
                                                        ' Buildanchor only becomes known then.
                                                        Dim reference As user_station = Station_New(macro)
                                                        'so when the requested macro exists we can create a station
                                                        If IsNothing(reference) = False Then
                                                            With reference
                                                                .Id = macro
                                                                If Len(name) Then .Name = name
                                                                .Buildcon = buildcon
                                                                'start reading the station content
                                                            End With
                                                            Dim status As OperationStatus = ReadSaveStation(reference, reader, tabbing + 3, logging, Version)
                                                            If status <> OperationStatus.Succesful Then
                                                                Return status
                                                            Else
                                                                ' Placement by anchor needs both a Buildanchor on
                                                                ' the station and anchors from builder ships read
                                                                ' earlier in this zone; builder ships read after the
                                                                ' station are not considered.
                                                                If reference.Buildanchor Is Nothing = False And IsNothing(anchors) = False Then
                                                                    For Each anchor As user_buildanchor In anchors
                                                                        ' The anchor's position is its builder ship's
                                                                        ' position (see where the anchors are gathered), so
                                                                        ' the station is placed at the buildcon found at
                                                                        ' that ship's position.
                                                                        If anchor.Id = reference.Buildanchor Then
                                                                            ' the anchor has an Id that correlates with the station to be added
                                                                            buildcon = zone.BuildconByPos(anchor.Position)
                                                                            If IsNothing(buildcon) = False Then
                                                                                ' when existing, it depends on the setting of the update type what happens with the incomming station.
                                                                                ' when non existing the station is created and the idea filled
                                                                                ' get the station currently constructing on the buildcons and 
                                                                                Station = complex.GetStationByBuildcon(zone.Key, buildcon.Key)
                                                                                If Station Is Nothing = False Then
                                                                                    If complex.ImportSettings.UpdatingUserStations = True Then
                                                                                        ' If the station exist with the same reservedname then replace it with the station from the file
                                                                                        If LCase(Station.Id) = LCase(reference.Id) Then
                                                                                            'remove the current station on the location
                                                                                            complex.Stations.Remove(Station.Key)
                                                                                            Station = Nothing
                                                                                            'add the new station and incoorporate the reference
                                                                                            buildcon.Station = reference
                                                                                            reference.Buildcon = buildcon
                                                                                            reference.Position = buildcon.Position
                                                                                            reference.Exists = True
                                                                                            complex.Stations.Add(reference, reference.Key)
                                                                                            reference.Complex = complex
                                                                                            reference.Initialize()
                                                                                            reference.HasChanged = True
                                                                                            reference = Nothing
                                                                                        Else
                                                                                            'The two names don't match so we can proceed in 3 ways:
                                                                                            Select Case complex.ImportSettings.ExceptionsHandlings
                                                                                                Case user_import_settings.ImportExceptionsHandling.OverloadStations
                                                                                                    'We overload the station
                                                                                                    Form_Main.Complex_RemoveStation(complex, Station)
                                                                                                    Station = Nothing
                                                                                                Case user_import_settings.ImportExceptionsHandling.DeleteStationLocation
                                                                                                    'we remove the link between the buildcon and the selected station
                                                                                                    Station.Buildcon = Nothing
                                                                                                    buildcon.Station = Nothing
                                                                                                    Station.HasChanged = False
                                                                                                Case user_import_settings.ImportExceptionsHandling.Confirmation
                                                                                                    If MsgBox(Replace(Replace(xr.Localize.Text("[1001,317]"), "%%1", name), "%%2", Station.Name) _
                                                                                                                & vbLf & xr.Localize.Text("[1001,318]") & vbLf & xr.Localize.Text("[1001,319]"), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.Yes Then
                                                                                                        ' We delete the station at the location on that buildcon
                                                                                                        Form_Main.Complex_RemoveStation(complex, Station)
                                                                                                        Station = Nothing
                                                                                                    Else
                                                                                                        'we remove the link between the buildcon and the selected station
                                                                                                        Station.Buildcon = Nothing
                                                                                                        buildcon.Station = Nothing
                                                                                                        Station.HasChanged = False
                                                                                                    End If
                                                                                            End Select
                                                                                            ' Whatever the exception handling did, the read
                                                                                            ' station is then put on the buildcon and added to
                                                                                            ' the complex, marked unchanged.
                                                                                            reference.Buildcon = buildcon
                                                                                            reference.Position = buildcon.Position
                                                                                            'add the new station with the incoorporated reference
                                                                                            buildcon.Station = reference
                                                                                            reference.Exists = True
                                                                                            complex.Stations.Add(reference, reference.Key)
                                                                                            reference.Complex = complex
                                                                                            reference.Initialize()
                                                                                            reference.HasChanged = False
                                                                                            reference = Nothing
                                                                                        End If
                                                                                    Else
                                                                                        ' When UpdatingUserStations is off, the read station
                                                                                        ' is dropped. Exit For stops the anchor search, and
                                                                                        ' since reference is Nothing the fallback after the
                                                                                        ' loop does not add it.
                                                                                        reference = Nothing
                                                                                        ' The station was already read, so it is dropped and
                                                                                        ' no further anchors are looked at.
                                                                                        Exit For
                                                                                    End If
                                                                                Else
                                                                                    ' The buildcon at the anchor is free, so the station
                                                                                    ' simply takes it.
                                                                                    buildcon.Station = reference
                                                                                    reference.Buildcon = buildcon
                                                                                    reference.Position = buildcon.Position
                                                                                    reference.Exists = True
                                                                                    complex.Stations.Add(reference, reference.Key)
                                                                                    reference.Complex = complex
                                                                                    reference.Initialize()
                                                                                    reference.HasChanged = False
                                                                                    reference = Nothing
                                                                                End If
                                                                            Else
                                                                                ' No buildcon existed on the location, so the missing buildcon location is created
                                                                                buildcon = New xr_universe_buildcon
                                                                                ' The new key numbers on from the zone's buildcon
                                                                                ' count: a zone with 4 buildcons gives "buildcon5".
                                                                                buildcon.Key = "buildcon" & zone.Buildcons.Count + 1
                                                                                buildcon.Position = anchor.Position
                                                                                buildcon.NotDefault = 1
                                                                                buildcon.Zone = zone
                                                                                buildcon.Station = reference
                                                                                ' The same buildcon object is also added to the
                                                                                ' standard galaxy's zone at this zone's position, so
                                                                                ' both zones share one instance. If that sector or
                                                                                ' zone is missing, only the user zone gets it.
                                                                                zone.Buildcons.Add(buildcon, buildcon.Key)
                                                                                'Now view if the the missing buildcon is also available in the standard galaxy loaded zone sector:
                                                                                Dim Standard_Sector As xr_universe_sector = xr.StandartGalaxy.GetSectorByConnection(sector.Key)
                                                                                If Standard_Sector Is Nothing = False Then
                                                                                    Dim Standard_Zone As xr_universe_zone = Standard_Sector.GetZoneByPosition(zone.Position)
                                                                                    If Standard_Zone Is Nothing = False Then
                                                                                        'We add the same buildcon if the zone is still available
                                                                                        Standard_Zone.Buildcons.Add(buildcon, buildcon.Key)
                                                                                    End If
                                                                                End If
                                                                                reference.Buildcon = buildcon
                                                                                reference.Position = buildcon.Position
                                                                                reference.Exists = True
                                                                                complex.Stations.Add(reference, reference.Key)
                                                                                reference.Complex = complex
                                                                                reference.Initialize()
                                                                                reference.HasChanged = False
                                                                                reference = Nothing
                                                                            End If
                                                                        End If
                                                                    Next
                                                                    ' No anchor matched the station's Buildanchor. The
                                                                    ' station is still added to the complex, but with no
                                                                    ' buildcon and no position taken from one, and it is
                                                                    ' marked changed.
                                                                    If IsNothing(reference) = False Then
                                                                        complex.Stations.Add(reference, reference.Key)
                                                                        reference.Complex = complex
                                                                        reference.Exists = True
                                                                        reference.Initialize()
                                                                        reference.HasChanged = True
                                                                        reference = Nothing
                                                                    End If
                                                                Else
                                                                    ' Without a Buildanchor or without gathered anchors
                                                                    ' the station is added the same way: in the complex,
                                                                    ' with no buildcon, and marked changed.
                                                                    complex.Stations.Add(reference, reference.Key)
                                                                    reference.Complex = complex
                                                                    reference.Exists = True
                                                                    reference.Initialize()
                                                                    reference.HasChanged = True
                                                                    reference = Nothing
                                                                End If
                                                            End If
                                                        Else
                                                            ' Station_New knew no station for this macro, so the
                                                            ' element is skipped.
                                                            .Skip() 'skip empty elements
                                                        End If
                                                    End If
                                                Else
                                                    .Skip() 'Skip the station loading from file.
                                                End If
                                            ' Any owner other than "player" is handled as an NPC
                                            ' station, and only while UpdatingUniverse is set.
                                            Case Else
                                                'The station displayed in the ReadSave is a NPC Station
                                                If complex.ImportSettings.UpdatingUniverse = True Then
                                                    Dim stationidexists As Boolean = False
                                                    Dim idxstation As xr_universe_npc_station = Nothing
                                                    If IsNothing(zone.NPC_Stations) = False Then
                                                        ' An NPC station already in the zone is recognised
                                                        ' by its connection name, compared without case. A
                                                        ' zone whose NPC_Stations is Nothing counts as
                                                        ' having none. After Exit For, idxstation holds the
                                                        ' match.
                                                        For Each idxstation In zone.NPC_Stations
                                                            If LCase(idxstation.Connection) = LCase(connection) Then
                                                                stationidexists = True
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If
                                                    If stationidexists = False Then
                                                        ' The lookup collection holds the macro as both item
                                                        ' and key. Files are searched for in
                                                        ' xr.FilesDestination, and a Nothing result skips
                                                        ' the station.
                                                        Dim indexedfiles As Collection = xr.Get_IndexedFiles(New Collection From {{macro, macro}}, xr.FilesDestination)
                                                        'check if the fitting file could be found and read the result into the npc station
                                                        If IsNothing(indexedfiles) = False Then
                                                            ' Collection indexes start at 1, so this reads the
                                                            ' first file returned.
                                                            npc_Station = xr.Read_NPC_Station(indexedfiles.Item(1))
                                                            If IsNothing(npc_Station) = False Then
                                                                With npc_Station
                                                                    .Id = macro
                                                                    ' The NPC station gets a user station built from the
                                                                    ' same macro, and that station is told its zone.
                                                                    .Station = Station_New(macro)
                                                                    .Station.Zone_For_NPC_Station = zone 'IMPORTANT For checking....
                                                                    If IsNothing(owner) = False Then .Owner = owner
                                                                End With
                                                            End If
                                                            ' Temporary files are deleted from disk and the list
                                                            ' is reset after every lookup, whether or not an NPC
                                                            ' station was read.
                                                            For Each tempfile As xr_file_XML In xr.TempFiles
                                                                File.Delete(tempfile.Path)
                                                            Next
                                                            xr.TempFiles = New Collection
                                                            If IsNothing(npc_Station) Then
                                                                .Skip() 'skip the station
                                                            ElseIf InStr(connection, "buildconnpc") <> Nothing Then
                                                                ' The NPC station is attached to the zone's NPC
                                                                ' build connection with this name and is not added
                                                                ' to NPC_Stations.
                                                                Dim connection_buildconnpc As xr_universe_buildcon = zone.BuildconsNPC(connection)
                                                                connection_buildconnpc.NPC_Station = npc_Station
                                                                If IsNothing(npc_Station.Station) = False Then
                                                                    Dim status As OperationStatus = ReadSaveStation(npc_Station.Station, reader, tabbing + 3, logging, Version)
                                                                    If status <> OperationStatus.Succesful Then
                                                                        Return status
                                                                    Else
                                                                        ' The position read from the station is preferred;
                                                                        ' without one, the NPC build connection's position
                                                                        ' is used.
                                                                        If IsNothing(npc_Station.Station.Position) = False Then
                                                                            npc_Station.Position = npc_Station.Station.Position
                                                                        Else
                                                                            npc_Station.Position = connection_buildconnpc.Position
                                                                        End If
                                                                        npc_Station.NameIndex = index
                                                                        npc_Station.Station.Exists = True
                                                                        npc_Station.Station.HasChanged = False
                                                                        If IsNothing(owner) = False Then
                                                                            npc_Station.Owner = owner
                                                                        End If
                                                                    End If
                                                                Else
                                                                    .Skip() 'skip empty elements
                                                                End If
                                                            Else
                                                                ' For any other connection the NPC station is
                                                                ' appended to the zone's NPC_Stations without a key.
                                                                ' Its position changes only when the read station
                                                                ' has one.
                                                                zone.NPC_Stations.Add(npc_Station)
                                                                If IsNothing(npc_Station.Station) = False Then
                                                                    Dim status As OperationStatus = ReadSaveStation(npc_Station.Station, reader, tabbing + 3, logging, Version)
                                                                    If status <> OperationStatus.Succesful Then
                                                                        Return status
                                                                    Else
                                                                        If IsNothing(npc_Station.Station.Position) = False Then
                                                                            npc_Station.Position = npc_Station.Station.Position
                                                                        End If
                                                                        npc_Station.NameIndex = index
                                                                        npc_Station.Station.Exists = True
                                                                        npc_Station.Station.HasChanged = False
                                                                        If IsNothing(owner) = False Then
                                                                            npc_Station.Owner = owner
                                                                        End If
                                                                    End If
                                                                Else
                                                                    ' Resume next station. Nothing to add for NPC station
                                                                    .Skip() 'skip empty elements
                                                                End If
                                                            End If
                                                        Else
                                                            ' Resume next station. Nothing to add for NPC station
                                                            .Skip() 'skip empty elements
                                                        End If
                                                    Else
                                                        ' The station with the same reference exists, now lets see if we need to skip or update it:
                                                        If IsNothing(idxstation.Station) = False Then
                                                            ' The file's content is read into the station of the
                                                            ' NPC station already in the zone, instead of
                                                            ' creating a new one.
                                                            Dim status As OperationStatus = ReadSaveStation(idxstation.Station, reader, tabbing + 3, logging, Version)
                                                            If status <> OperationStatus.Succesful Then
                                                                Return status
                                                            Else
                                                                ' The coordinates are copied into the existing
                                                                ' Position object one by one, so anything else
                                                                ' holding that object sees the new values.
                                                                If IsNothing(idxstation.Station.Position) = False Then
                                                                    idxstation.Position.X = idxstation.Station.Position.X
                                                                    idxstation.Position.Y = idxstation.Station.Position.Y
                                                                    idxstation.Position.Z = idxstation.Station.Position.Z
                                                                End If
                                                                idxstation.NameIndex = index
                                                                idxstation.Station.Exists = True
                                                                idxstation.Station.HasChanged = False
                                                                ' Owner, name index and the Exists and HasChanged
                                                                ' flags are refreshed in the same way as for a newly
                                                                ' read NPC station.
                                                                If IsNothing(owner) = False Then idxstation.Owner = owner
                                                            End If
                                                        Else
                                                            'start skipping the file
                                                            .Skip() 'skip empty elements
                                                        End If
                                                    End If
                                                Else
                                                    'start skipping the file
                                                    .Skip() 'skip empty elements
                                                End If
                                        End Select
                                    Case Else
                                        ' _class is already lowercased, so the case-sensitive
                                        ' search finds "ship_" at any position; any other
                                        ' component class is skipped whole.
                                        If InStr(_class, "ship_", CompareMethod.Binary) <> Nothing Then
                                            If .IsEmptyElement = False Then
                                                ' Get_TradeShip may return Nothing for an unknown
                                                ' macro. ReadShip is still called in that case, with
                                                ' Nothing. The owner is stored as written in the
                                                ' file, not lowercased.
                                                Dim newShip As user_trade_ship = Get_TradeShip(macro)
                                                If newShip IsNot Nothing Then
                                                    newShip.Owner = reader.GetAttribute("owner")
                                                End If
                                                Dim status As OperationStatus = ReadShip(reader, newShip)
                                                If status <> OperationStatus.Succesful Then
                                                    Return status
                                                ElseIf newShip IsNot Nothing Then
                                                    'And wen need to put it somewhere:
                                                    If newShip.ShipClass = "ship_xl_builder" Then
                                                        If newShip.BuildAnchors IsNot Nothing Then
                                                            If anchors Is Nothing Then anchors = New Collection
                                                            For Each anchor As user_buildanchor In newShip.BuildAnchors
                                                                anchors.Add(New user_buildanchor With {.Id = anchor.Id, .Position = newShip.Position})
                                                            Next
                                                        End If
                                                    ElseIf newShip.HasCargo = True And InStr(newShip.Id, "xl_builder_ship") = Nothing And newShip.ShipClass = "ship_xl_builder" = False Then
                                                        ' The trader list is created on first use; this
                                                        ' relies on a sector being matched, and a ship read
                                                        ' while none is set throws.
                                                        If sector.Traders Is Nothing Then sector.Traders = New Collection
                                                        sector.Traders.Add(newShip)
                                                    End If
                                                End If
                                            Else
                                                'Skip the ship
                                                .Skip() 'skip empty elements
                                            End If
                                        Else
                                            'resume the file, but don' break up the relation to the upper level component
                                            .Skip() ' Skip all the other galaxy components.
                                        End If
                                End Select
                            Case Else
                                ' Other element names advance by a single node, so their children,
                                ' such as nested connections and components, are still visited.
                                .Read()  'resume the file but do not skip the end element if the start element was present
                        End Select
                    Else
                        .Read()
                    End If
                Loop Until .Name = "universe"
                If IsNothing(sector) = False And log = True Then
                End If
                If IsNothing(cluster) = False And log = True Then
                End If
            End With
        Catch ex As Exception
            ' Stations, zones and buildcons added before the exception stay in place; only the
            ' status tells the caller the read failed.
            Return OperationStatus.HasError
        End Try
        ' Reached only when the walk ends at a "universe" node without a cancel or an error
        ' status.
        Return OperationStatus.Succesful
    End Function

#End Region

#End Region

End Module
