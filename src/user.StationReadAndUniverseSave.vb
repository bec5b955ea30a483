' Reads one station element from a save-file XML stream into a user_station, and writes a whole
' universe (factions, zones, NPC stations and buildcon stations) back to an XML file. ReadStation
' walks the station element with nested Do loops, one per child section, each ending when the
' reader sits on that section's end tag; it then runs the station's forced initialization and
' clears its change flag. Universe_Save picks the target path, copies any existing file to a
' backup name in the same folder, and passes an XmlTextWriter to WriteUniverseFile, which writes
' each station through WriteStation. Both long operations call Application.DoEvents and poll
' CancelOperation, returning OperationStatus.Canceled when it is set.
Option Strict On
Imports System.Xml, System.Math, System.Globalization, System.Text, System.IO

Partial Module user

    ''' <summary>
    ''' Expects the reader on the station start element. A Nothing station is created from the id
    ''' attribute. An id that Station_New cannot resolve shows a message, skips the whole element
    ''' and still returns Succesful, so the caller goes on to the next station. For NPC stations the
    ''' used attribute is not read, and every stage read is forced to exist. Any exception returns
    ''' HasError, and the station keeps whatever values were already applied.
    ''' </summary>
    Private Function ReadStation(ByVal reader As XmlTextReader, ByRef station As user_station, Optional ByVal npcStation As Boolean = False) As OperationStatus
        Try
            With reader
                Dim key As String = .GetAttribute("id")
                Dim storagesWares As New Collection
                If station Is Nothing Then station = Station_New(key)
                ' Skip moves the reader past the whole unknown station subtree, so the caller's
                ' own loop resumes after it.
                If station Is Nothing Then  'ѕри попытке создани¤ станции по неизвестному идентификатору
                    MsgBox(xr.Localize.Text("[1001,309]: ") & key & vbLf & xr.Localize.Text("[1001,310]"), MsgBoxStyle.Critical, Nothing)
                    .Skip()
                    Return OperationStatus.Succesful
                End If
                station.Name = reader.GetAttribute("name")
                If Not npcStation Then station.Used = CBool(.GetAttribute("used"))
                Dim exists As String = .GetAttribute("exists")
                ' The exists attribute is optional; when it is absent, station.Exists keeps the
                ' value it already had.
                If Not exists Is Nothing Then
                    station.Exists = CBool(exists)
                End If

                ' An empty station element has no children and no end tag, so the read loop below
                ' would otherwise run into the following elements.
                If .IsEmptyElement Then Return OperationStatus.Succesful
                ' Holds ware ids from ware children of specialist elements; they are applied as
                ' secondary resources only after the whole station has been read.
                Dim secondaryResourcesFlags As New Collection
                ' Reads node by node and acts only on start elements of known sections; each
                ' section consumes its own subtree, and the loop stops once the current node is
                ' named station, which is the closing tag.
                Do 'ѕройдени¤ по разным элементам свойств
                    Application.DoEvents()
                    If CancelOperation Then Return OperationStatus.Canceled
                    .Read()
                    If .IsStartElement Then
                        Select Case .Name
                            Case "location"
                                Dim zoneConnection As String = .GetAttribute("zone")
                                Dim sector As xr_universe_sector = Nothing
                                Dim position As xr_universe_position = Nothing
                                ' A tempzone location is given by x, y, z coordinates inside a
                                ' sector. A fresh key from GetTempZoneKey replaces the zone name,
                                ' and copies of xr.TempZone under that key are added where no zone
                                ' covers the position yet.
                                If zoneConnection = "tempzone" Then
                                    position = xr.GetPositionAt(.GetAttribute("x"), .GetAttribute("y"), .GetAttribute("z"))
                                    Dim sectorConnection As String = .GetAttribute("sector")
                                    sector = xr.StandartGalaxy.GetSectorByConnection(sectorConnection)
                                    Dim nameTemp As String = .GetAttribute("name")
                                    zoneConnection = GetTempZoneKey()
                                    ' When the standard galaxy's sector already has a zone at this
                                    ' position, nothing is added, and zone1 is found by the
                                    ' position lookup below instead of by the new key.
                                    If sector Is Nothing OrElse sector.GetZoneByPosition(position) Is Nothing Then
                                        If Not sector Is Nothing Then
                                            ' The copy goes into the standard galaxy first, so the
                                            ' lookup by zoneConnection below can find it there.
                                            Dim zone As xr_universe_zone = Copy_Zone(xr.TempZone)
                                            zone.Key = zoneConnection
                                            zone.Position = position
                                            zone.Sector = sector
                                            If Not nameTemp Is Nothing Then zone.Name = nameTemp
                                            sector.Zones.Add(zone, zone.Key)
                                        End If
                                        ' Every universe listed in the main form gets its own copy
                                        ' under the same key, so zone lookups by this key match
                                        ' across all loaded galaxies.
                                        For Each univer As user_universe In Form_Main.Combo_Universe.Items
                                            ' After this loop, sector holds the match from the
                                            ' last listed universe, or Nothing, and that value is
                                            ' the one the position fallback below uses.
                                            sector = univer.Galaxy.GetSectorByConnection(sectorConnection)
                                            If Not sector Is Nothing Then
                                                If sector.GetZoneByPosition(position) Is Nothing Then
                                                    Dim zone As xr_universe_zone = Copy_Zone(xr.TempZone)
                                                    zone.Key = zoneConnection
                                                    zone.Position = position
                                                    zone.Sector = sector
                                                    If Not nameTemp Is Nothing Then zone.Name = nameTemp
                                                    sector.Zones.Add(zone, zone.Key)
                                                End If
                                            End If
                                        Next univer
                                    End If
                                End If
                                Dim buildconConnection As String = .GetAttribute("buildcon")
                                Dim pos As xr_universe_position = Nothing
                                ' default selects how the buildcon is found: 0 means an existing
                                ' buildcon named by buildcon in the zone, 1 also reads buildcon_x,
                                ' buildcon_y and buildcon_z for a buildcon that may have to be
                                ' created.
                                Dim Dfault As Integer = CInt(.GetAttribute("default"))
                                If Dfault = 1 Then pos = xr.GetPositionAt(.GetAttribute("buildcon_x"), .GetAttribute("buildcon_y"), .GetAttribute("buildcon_z"))
                                ' Lookup by key in the standard galaxy; if that fails, the zone is
                                ' searched by position in the sector. With neither, the location
                                ' element is ignored and the station gets no buildcon from it.
                                Dim zone1 As xr_universe_zone = xr.StandartGalaxy(zoneConnection)
                                If zone1 Is Nothing Then
                                    If Not sector Is Nothing And Not position Is Nothing Then zone1 = sector.GetZoneByPosition(position)
                                    If zone1 Is Nothing Then Continue Do
                                End If
                                If Dfault = 0 Then
                                    ' With default 0, an unknown buildcon name leaves
                                    ' station.Buildcon unchanged.
                                    Dim buildcon0 As xr_universe_buildcon = zone1(buildconConnection)
                                    If buildcon0 Is Nothing Then Continue Do
                                    station.Buildcon = buildcon0
                                Else
                                    ' A named buildcon is reused when the zone has it. Otherwise
                                    ' one is built at the read position, marked NotDefault and
                                    ' keyed from the count: a zone that holds 3 buildcons gets
                                    ' buildcon4. It is linked to both the zone and the station.
                                    Dim buildcon0 As xr_universe_buildcon = zone1(buildconConnection)
                                    If buildcon0 Is Nothing Then
                                        buildcon0 = New xr_universe_buildcon : buildcon0.Key = "buildcon" & CStr(zone1.Buildcons.Count + 1)
                                        buildcon0.Position = pos : buildcon0.NotDefault = 1 : buildcon0.Zone = zone1 : buildcon0.Station = station
                                        zone1.Buildcons.Add(buildcon0, buildcon0.Key)
                                    End If
                                    station.Buildcon = buildcon0
                                End If

                            ' Each ware child sets both buy and sell prices keyed by ware id; a
                            ' later entry for the same ware overwrites the earlier one.
                            Case "prices"
                                If .IsEmptyElement Then Continue Do
                                .Read()
                                Do
                                    If .IsStartElement Then
                                        Select Case .Name
                                            Case "ware"
                                                Dim wareKey As String = .GetAttribute("ware")
                                                Dim priceBuy As Long = CLng(.GetAttribute("buy"))
                                                Dim priceSell As Long = CLng(.GetAttribute("sell"))
                                                station.Price_Buy(wareKey) = priceBuy
                                                station.Price_Sell(wareKey) = priceSell
                                            Case Else
                                                ' Skip already leaves the reader on the next
                                                ' sibling, so Continue Do jumps to the loop test and
                                                ' avoids the extra Read below, which would pass over
                                                ' that sibling.
                                                If Not .IsEmptyElement Then reader.Skip() : Continue Do
                                        End Select
                                    End If
                                    .Read()
                                Loop Until .Name = "prices"
                            Case "offers"
                                If .IsEmptyElement Then Continue Do
                                .Read()
                                Do
                                    If .IsStartElement Then
                                        Select Case .Name
                                            Case "offer"
                                                Dim wareKey As String = .GetAttribute("ware")
                                                ' Offer prices are stored in hundredths: a price
                                                ' attribute of 1250 becomes 12.5.
                                                Dim price As Single = CSng(CLng(.GetAttribute("price")) / 100)
                                                Dim amount As Long = CLng(.GetAttribute("amount"))
                                                Dim desired As Long = CLng(.GetAttribute("desired"))
                                                station.Offers.Add(wareKey, price, amount, desired, "")
                                            Case Else
                                                ' Same Skip-then-Continue pattern as in prices, so
                                                ' the sibling after a skipped element is still
                                                ' examined.
                                                If Not .IsEmptyElement Then reader.Skip() : Continue Do
                                        End Select
                                    End If
                                    .Read()
                                Loop Until .Name = "offers"

                            Case "specialists"
                                If .IsEmptyElement Then Continue Do
                                Do
                                    .Read()
                                    If .IsStartElement Then
                                        Select Case .Name
                                            Case "specialist"
                                                Dim id As String = .GetAttribute("id")
                                                Dim NPCName As String = reader.GetAttribute("name")
                                                ' A specialist the station already defines is marked
                                                ' used and named. An unknown id gets a new
                                                ' user_specialist that is not added to the station
                                                ' here, but its children are still read so the
                                                ' reader moves past them.
                                                Dim specialist As user_specialist = station.Specialist(id)
                                                If Not specialist Is Nothing Then
                                                    specialist.Used = True
                                                    specialist.NPC_Name = NPCName
                                                Else
                                                    specialist = New user_specialist With {.Id = id, .NPC_Name = NPCName, .Used = False}
                                                End If
                                                If Not .IsEmptyElement Then
                                                    Do
                                                        .Read()
                                                        If .IsStartElement Then
                                                            Select Case .Name
                                                                Case "skill"
                                                                    Dim skillkey As String = .GetAttribute("type")
                                                                    Dim value As Integer = CInt(.GetAttribute("value"))
                                                                    If specialist.Skills Is Nothing Then specialist.Skills = New Collection
                                                                    ' Skills are keyed by type, so a repeated type
                                                                    ' within one specialist makes Collection.Add throw,
                                                                    ' which ends the read with HasError.
                                                                    specialist.Skills.Add(New user_specialist_skill With {.Skill = skillkey, .Value = value}, skillkey)
                                                                Case "ware"
                                                                    Dim wareKey As String = .GetAttribute("ware")
                                                                    ' Ware children mark secondary resources; they are
                                                                    ' only collected here and applied after the station
                                                                    ' loop.
                                                                    secondaryResourcesFlags.Add(wareKey)
                                                                Case Else
                                                                    If Not .IsEmptyElement Then reader.Skip()
                                                            End Select
                                                        End If
                                                    Loop Until .Name = "specialist"
                                                End If
                                            Case Else
                                                If Not .IsEmptyElement Then reader.Skip()
                                        End Select
                                    End If
                                Loop Until .Name = "specialists"
                            Case "sequences"
                                If Not .IsEmptyElement Then
                                    Do
                                        .Read()
                                        If .IsStartElement Then
                                            Select Case .Name
                                                Case "sequence"
                                                    ' The sequence is found by id through the station's
                                                    ' default indexer; an unknown id skips its whole
                                                    ' subtree and goes on with the next node.
                                                    Dim sequence As user_sequence = station(.GetAttribute("id"))
                                                    If sequence Is Nothing Then
                                                        If Not .IsEmptyElement Then reader.Skip()
                                                        Continue Do
                                                    End If
                                                    If Not .IsEmptyElement Then
                                                        Do
                                                            .Read()
                                                            If .IsStartElement Then
                                                                Select Case .Name
                                                                    Case "stage"
                                                                        ' Stages are found by numeric index within the
                                                                        ' sequence; an unknown index is skipped together
                                                                        ' with its children.
                                                                        Dim stage As user_stage = sequence(CInt(.GetAttribute("index")))
                                                                        If stage Is Nothing Then
                                                                            If Not .IsEmptyElement Then reader.Skip()
                                                                            Continue Do
                                                                        End If
                                                                        stage.Used = True
                                                                        ' The stage's exists attribute is honoured only for
                                                                        ' a station that exists; for an NPC station the next
                                                                        ' line sets it to True regardless.
                                                                        If station.Exists Then stage.Exists = CBool(.GetAttribute("exists"))
                                                                        If npcStation Then stage.Exists = True
                                                                        ' An empty stage has no children to wait for, so it
                                                                        ' is initialized right away; a stage with children
                                                                        ' is initialized after they are applied.
                                                                        If .IsEmptyElement Then stage.Initialize(True)
                                                                        If Not .IsEmptyElement Then
                                                                            Do
                                                                                .Read()
                                                                                If .IsStartElement Then
                                                                                    Select Case .Name
                                                                                        Case "fabric"
                                                                                            Dim fabric As user_fabric = stage.Fabric(.GetAttribute("connection"))
                                                                                            If fabric Is Nothing Then Continue Do
                                                                                            ' State is stored as an integer and cast to the
                                                                                            ' ProductionState enum; hull is optional and read as
                                                                                            ' a Double when present.
                                                                                            fabric.State = CType(CInt(.GetAttribute("state")), user_fabric.ProductionState)
                                                                                            If Not .GetAttribute("hull") Is Nothing Then
                                                                                                fabric.Hull = CDbl(.GetAttribute("hull"))
                                                                                            End If
                                                                                        Case "storage"
                                                                                            ' Storages are matched by connection name on the
                                                                                            ' stage; an unknown connection skips the storage and
                                                                                            ' its wares.
                                                                                            Dim storage As user_storage = stage.Storage(.GetAttribute("connection"))
                                                                                            If storage Is Nothing Then
                                                                                                If Not .IsEmptyElement Then reader.Skip()
                                                                                                Continue Do
                                                                                            End If
                                                                                            If Not .IsEmptyElement Then
                                                                                                Do
                                                                                                    .Read()
                                                                                                    If .IsStartElement Then
                                                                                                        Select Case .Name
                                                                                                            Case "ware"
                                                                                                                Dim wareKey As String = .GetAttribute("id")
                                                                                                                Dim amount As Long = CLng(.GetAttribute("amount"))
                                                                                                                ' Each ware amount is added to the storage, and the
                                                                                                                ' ware id is recorded once in storagesWares through
                                                                                                                ' the linear duplicate check below.
                                                                                                                storage.AddWare(wareKey, amount)
                                                                                                                Dim exist As Boolean = False
                                                                                                                For Each objWare As String In storagesWares
                                                                                                                    If objWare = wareKey Then exist = True : Exit For
                                                                                                                Next objWare
                                                                                                                If Not exist Then storagesWares.Add(wareKey)
                                                                                                            Case Else
                                                                                                                If Not .IsEmptyElement Then reader.Skip()
                                                                                                        End Select
                                                                                                    End If
                                                                                                Loop Until .Name = "storage"
                                                                                            End If
                                                                                        Case "component"
                                                                                            ' Modules are found by connection; wrecked is
                                                                                            ' optional, so a component without it keeps its
                                                                                            ' current state.
                                                                                            Dim component As user_module = stage.GetModule(.GetAttribute("connection"))
                                                                                            If component Is Nothing Then Continue Do
                                                                                            If Not .GetAttribute("wrecked") Is Nothing Then
                                                                                                component.Wrecked = CBool(.GetAttribute("wrecked"))
                                                                                            End If
                                                                                        Case Else
                                                                                            If Not .IsEmptyElement Then reader.Skip()
                                                                                    End Select
                                                                                End If
                                                                            Loop Until .Name = "stage"
                                                                            ' Runs only after all fabric, storage and component
                                                                            ' children are applied, so the stage is set up from
                                                                            ' the values just read.
                                                                            stage.Initialize(True)
                                                                        End If
                                                                    Case Else
                                                                        If Not .IsEmptyElement Then reader.Skip()
                                                                End Select
                                                            End If
                                                        Loop Until .Name = "sequence"
                                                        ' Runs after every stage of the sequence has been
                                                        ' read.
                                                        sequence.Initialize(True)
                                                    End If
                                                Case Else
                                                    If Not .IsEmptyElement Then reader.Skip()
                                            End Select
                                        End If
                                    Loop Until .Name = "sequences"
                                End If
                        End Select
                    End If
                Loop Until .Name = "station"
                ' Forced initialization runs once all sections are in place; HasChanged is then
                ' cleared so a freshly loaded station starts out unmodified.
                station.ForceInits()
                station.HasChanged = False

                'ѕовторный проход по созданному списку жителей дл¤ определением секундарных ресурсов
                If Not station.Specialist("secondaryresource") Is Nothing Then
                    ' Secondary resources are flagged only when the station has a specialist with
                    ' id secondaryresource; otherwise the collected wares are dropped.
                    For Each objWareComponent As String In secondaryResourcesFlags
                        station.SecondaryUsed(objWareComponent) = True
                    Next objWareComponent
                End If
            End With
        Catch ex As Exception 'ќшибка при прочтении станции
            ' Conversion failures on malformed attributes land here too, so a bad value anywhere
            ' in the element yields HasError.
            Return OperationStatus.HasError
        End Try
        Return OperationStatus.Succesful
    End Function

    ''' <summary>
    ''' Clears Used on every secondary resource flag of the station, then sets Used on each flag
    ''' whose Id equals a ware in WaresList. Returns at once when either argument is Nothing. A flag
    ''' left unmatched stays cleared, and a ware listed twice has no further effect.
    ''' </summary>
    Public Sub Set_SecondaryFlags(ByVal station As user_station, ByVal WaresList As Collection)
        If station Is Nothing Or WaresList Is Nothing Then Exit Sub
        If Not station.SecondaryResourcesFlags Is Nothing Then
            If Not station.SecondaryResourcesFlags Is Nothing Then
                For Each objSecondary As user_secondaryresource_flag In station.SecondaryResourcesFlags
                    objSecondary.Used = False
                Next objSecondary
            End If
        End If
        ' Matching is a plain string comparison of each listed ware against each flag's Id, so the
        ' cost grows with both counts.
        For Each objWareComponent As String In WaresList
            If Not station.SecondaryResourcesFlags Is Nothing Then
                For Each objSecondary As user_secondaryresource_flag In station.SecondaryResourcesFlags
                    If objSecondary.Id = objWareComponent Then objSecondary.Used = True
                Next objSecondary
            End If
        Next objWareComponent
        If Not station.Specialist("secondaryresource") Is Nothing Then
            station.Specialist("secondaryresource").Used = station.Specialist("secondaryresource").Used
        End If
    End Sub

    ''' <summary>
    ''' Saves to universe.FilePath, or asks for a path when it is empty; cancelling the dialog
    ''' returns without writing anything. The folder is remembered through SaveSetting only after a
    ''' successful write.
    ''' </summary>
    Public Sub Universe_Save(ByVal universe As user_universe)
        Dim path As String = universe.FilePath
        If Len(path) = 0 Then
            Dim SaveFileDialog1 As New SaveFileDialog
            With SaveFileDialog1
                .Title = xr.Localize.Text("[3,20]")
                ' The localized filter text holds %%1 and %%2 placeholders that are replaced with
                ' the xml and all-files patterns.
                .Filter = Replace(Replace(xr.Localize.Text("[1001,3]"), "%%1", "(*.xml)|*.xml|"), "%%2", "(*.*)|*.*")
                .FilterIndex = 1
                .DefaultExt = "xml"
                .RestoreDirectory = True
                ' GetSetting returns the empty default when no folder has been remembered yet, and
                ' the dialog then uses its own starting folder.
                .InitialDirectory = GetSetting(Application.ProductName, "Folders", "LastSavedUniversePath", "")
                .FileName = universe.ClearName
            End With
            If SaveFileDialog1.ShowDialog <> DialogResult.OK Then Exit Sub
            path = SaveFileDialog1.FileName
        End If
        Dim size As Integer = Len(path)
        Dim pos As Integer = InStrRev(path, IO.Path.DirectorySeparatorChar)
        Dim filename As String = Right(path, size - pos)
        Dim pathTemp As String = Left(path, pos)
        Dim destination As String = pathTemp & xr.Localize.Text("[1001,11]") & filename
        ' An existing save is copied to a backup in the same folder before it is overwritten; the
        ' old backup is deleted first because File.Copy without overwrite throws when the
        ' destination exists.
        If System.IO.File.Exists(path) Then
            If System.IO.File.Exists(destination) Then System.IO.File.Delete(destination)
            System.IO.File.Copy(path, destination)
        End If

        ' The default UTF8Encoding constructor emits no byte order mark, so the file starts
        ' directly with the XML declaration.
        Dim utfX As New UTF8Encoding
        ' Creating the writer on the path truncates any existing file, which is why the backup
        ' copy has to be made first.
        Dim writer As XmlTextWriter = New XmlTextWriter(path, utfX)
        'Запись в файл
        Dim writerState As OperationStatus = WriteUniverseFile(writer, universe)
        ' The writer is closed whatever the outcome, so the file handle is released before any
        ' message box appears; on error or cancel the backup copy is still on disk.
        If Not IsNothing(writer) Then writer.Close()

        ' Only a successful write records the path, clears HasChanged and remembers the folder;
        ' error and cancel only inform the user, and FilePath stays as it was.
        Select Case writerState
            Case OperationStatus.Succesful  'Успешно сохранили файл универа
                universe.HasChanged = False
                universe.FilePath = path
                SaveSetting(Application.ProductName, "Folders", "LastSavedUniversePath", pathTemp)
            Case OperationStatus.HasError   'При попытке сохранить файл произошла ошибка
                MsgBox(xr.Localize.Text("[1001,311]: ") & vbCrLf & filename, MsgBoxStyle.Critical)
            Case OperationStatus.Canceled  'ќтмена действи¤
                MsgBox(xr.Localize.Text("[1001,312]"), MsgBoxStyle.Exclamation)
        End Select
    End Sub

    '''<summary>«апись в файл сейва</summary>
    Private Function WriteUniverseFile(ByVal writer As XmlTextWriter, ByVal universe As user_universe) As OperationStatus
        ' Writes a universe root with the name and NPC station count, then a galaxy with factions
        ' and, per cluster, sector and zone, the NPC stations, NPC buildcons and player buildcons.
        ' Any non-successful station write or a cancel returns at once, leaving the remaining
        ' elements unwritten.
        Try
            With writer
                .Formatting = Formatting.Indented
                .WriteStartDocument() '<?xml version="1.0" encoding="utf-8" ?>
                .WriteComment("X Rebirth build 2.0 Universe Save File")
                .WriteStartElement("universe")

                .WriteAttributeString("name", universe.ClearName)
                If Not universe.Galaxy Is Nothing Then .WriteAttributeString("npcStations", CStr(universe.Galaxy.NPCStationsCount))
                ' The galaxy section is always written: the reader builds the universe from it.
                ' Clusters and sectors without NPC stations are left out below, but every zone of a
                ' written sector is written.
                If Not universe.Galaxy Is Nothing Then
                    '‘акции
                    .WriteStartElement("galaxy")
                    .WriteAttributeString("id", universe.Galaxy.Id)
                    If Not universe.Galaxy.Factions Is Nothing AndAlso universe.Galaxy.Factions.Count > 0 Then
                        .WriteStartElement("factions")
                        For Each objFaction As xr_universe_faction In universe.Galaxy.Factions
                            .WriteStartElement("faction")
                            .WriteAttributeString("id", objFaction.Id)
                            '–епутации фракций
                            .WriteStartElement("relations")
                            ' Only a locked relation writes the attribute; CInt(True) is -1 and
                            ' Abs turns it into 1.
                            If objFaction.RelationLocked Then .WriteAttributeString("locked", CStr(Abs(CInt(objFaction.RelationLocked))))
                            ' The relations element is always written for a faction, even when it
                            ' is empty.
                            If Not objFaction.Relations Is Nothing Then
                                For Each objRelation As xr_universe_faction_relation In objFaction.Relations
                                    .WriteStartElement("relation")
                                    .WriteAttributeString("faction", objRelation.Faction)
                                    .WriteAttributeString("relation", CStr(objRelation.Relation))
                                    .WriteEndElement()
                                Next objRelation
                            End If
                            .WriteEndElement() '</relations>
                            .WriteEndElement() '</faction>
                        Next objFaction
                        .WriteEndElement() '</factions>
                    End If
                    If Not universe.Galaxy.Clusters Is Nothing Then
                        For Each cluster As xr_universe_cluster In universe.Galaxy.Clusters
                            If cluster.NPCStationsCount = 0 Then Continue For
                            .WriteStartElement("cluster")
                            .WriteAttributeString("connection", cluster.Key)
                            If Not cluster.Sectors Is Nothing Then
                                For Each sector As xr_universe_sector In cluster.Sectors
                                    If sector.NPCStationsCount = 0 Then Continue For
                                    .WriteStartElement("sector")
                                    .WriteAttributeString("connection", sector.Key)
                                    If Not sector.Owner Is Nothing Then .WriteAttributeString("owner", sector.Owner)
                                    If Not sector.Zones Is Nothing Then
                                        For Each zone As xr_universe_zone In sector.Zones
                                            .WriteStartElement("zone")
                                            ' A temp zone is written by its key too; the reader finds it only
                                            ' when the galaxy it copies holds that zone.
                                            .WriteAttributeString("connection", zone.Key)
                                            ' GetOwnerValue is called twice; the owner attribute
                                            ' is left out when it returns Nothing.
                                            If Not zone.GetOwnerValue() Is Nothing Then .WriteAttributeString("owner", zone.GetOwnerValue())
                                            'Write stations
                                            If Not zone.NPC_Stations Is Nothing Then
                                                For Each objStation As xr_universe_npc_station In zone.NPC_Stations
                                                    ' Entries without a station object are left out
                                                    ' entirely, so they do not come back on the next
                                                    ' load.
                                                    If objStation.Station Is Nothing Then Continue For
                                                    .WriteStartElement("npc_station")
                                                    ' A station is located by its connection name when
                                                    ' it has one, otherwise by its x, y and z position.
                                                    If Len(objStation.Connection) <> 0 Then
                                                        .WriteAttributeString("connection", objStation.Connection)
                                                    Else
                                                        .WriteAttributeString("x", CStr(objStation.Position.X))
                                                        .WriteAttributeString("y", CStr(objStation.Position.Y))
                                                        .WriteAttributeString("z", CStr(objStation.Position.Z))
                                                    End If
                                                    .WriteAttributeString("owner", objStation.Owner)
                                                    ' nameindex is written only when it is above 1, so
                                                    ' values of 1 or less leave no attribute.
                                                    If objStation.NameIndex > 1 Then .WriteAttributeString("nameindex", CStr(objStation.NameIndex))
                                                    Application.DoEvents()
                                                    ' Cancel is polled before each station, because
                                                    ' writing a station is the costly step.
                                                    If CancelOperation Then Return OperationStatus.Canceled
                                                    ' A status other than Succesful from WriteStation is
                                                    ' passed straight up, and the npc_station element is
                                                    ' left open.
                                                    Dim sWrite As OperationStatus = WriteStation(writer, objStation.Station, True)
                                                    If sWrite <> OperationStatus.Succesful Then Return sWrite

                                                    .WriteEndElement()
                                                Next objStation
                                            End If
                                            'Write NPC-buildcons
                                            If Not zone.BuildconsNPC Is Nothing Then
                                                For Each objBuildcon As xr_universe_buildcon In zone.BuildconsNPC
                                                    ' NPC buildcons without an attached NPC station are
                                                    ' skipped; owner and nameindex come from that
                                                    ' station entry, not from the buildcon.
                                                    If objBuildcon.NPC_Station Is Nothing Then Continue For
                                                    .WriteStartElement("npc_buildcon")
                                                    .WriteAttributeString("connection", objBuildcon.Key)
                                                    .WriteAttributeString("owner", objBuildcon.NPC_Station.Owner)
                                                    If objBuildcon.NPC_Station.NameIndex > 1 Then .WriteAttributeString("nameindex", CStr(objBuildcon.NPC_Station.NameIndex))
                                                    'Write station
                                                    Application.DoEvents()
                                                    If CancelOperation Then Return OperationStatus.Canceled
                                                    Dim sWrite As OperationStatus = WriteStation(writer, objBuildcon.NPC_Station.Station, True)
                                                    If sWrite <> OperationStatus.Succesful Then Return sWrite
                                                    .WriteEndElement()
                                                Next objBuildcon
                                            End If
                                            'Write buildcons
                                            If Not zone.Buildcons Is Nothing Then
                                                For Each objBuildcon As xr_universe_buildcon In zone.Buildcons
                                                    ' Buildcons without a station are skipped; these are
                                                    ' the buildcons that ReadStation links to player
                                                    ' stations through their location.
                                                    If objBuildcon.Station Is Nothing Then Continue For
                                                    .WriteStartElement("buildcon")
                                                    .WriteAttributeString("connection", objBuildcon.Key)
                                                    'Write station
                                                    Application.DoEvents()
                                                    If CancelOperation Then Return OperationStatus.Canceled
                                                    ' Player stations are written with False for the NPC
                                                    ' flag, and with one more False than the NPC calls
                                                    ' pass.
                                                    Dim sWrite As OperationStatus = WriteStation(writer, objBuildcon.Station, False, False)
                                                    If sWrite <> OperationStatus.Succesful Then Return sWrite
                                                    .WriteEndElement()
                                                Next objBuildcon
                                            End If
                                            ' The writes from here to the end close zone, sector,
                                            ' cluster and galaxy in that order, matching the
                                            ' starts above.
                                            .WriteEndElement()
                                        Next zone
                                    End If
                                    .WriteEndElement()
                                Next sector
                            End If
                            .WriteEndElement()
                        Next cluster
                    End If
                    .WriteEndElement()
                End If
                ' WriteEndDocument closes the document once the root element is finished.
                .WriteEndElement() 'universe
                .WriteEndDocument()
            End With
        Catch ex As Exception   'ќшибка при записи файла
            ' Any exception from the writer or from WriteStation ends the save with HasError;
            ' Universe_Save still closes the writer afterwards.
            Return OperationStatus.HasError
        End Try
        Return OperationStatus.Succesful
    End Function


End Module
