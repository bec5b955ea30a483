' Loads a universe definition from an XML file and imports a savegame into a complex. Both walk an
' XmlTextReader forward through nested Do loops, and each loop runs until the reader reaches a
' node with the same name as the element it opened. Universe_Load picks or checks the file, hands
' the reader to ReadUniverseFile, closes it and reports the status. ImportSaveGame does the same
' through ReadSaveGame, which calls ReadSaveFactions for the faction block. Both readers start
' from a copy of StandartGalaxy, poll Application.DoEvents and the shared CancelOperation flag on
' each node, and return an OperationStatus. Nested readers must leave the reader on their closing
' tag so the caller's loop condition can end.
Imports System.Xml
Imports System.IO

Partial Module user
#Region "Universe Functions"
    ''' <summary>
    ''' Returns Canceled when the dialog is dismissed and HasError without a message when the file
    ''' is missing. Otherwise it returns ReadUniverseFile's status and shows an error box for
    ''' HasError and WrongFileFormat. universeFile is ByRef, so a path chosen in the dialog reaches
    ''' the caller. Once the file is read, universe receives the new object, or Nothing on failure.
    ''' </summary>
    Public Function Universe_Load(ByRef universe As user_universe, ByRef universeFile As String, Optional ByVal progress As ProgressBar = Nothing) As OperationStatus
        ' The remembered folder seeds the dialog. When the caller passes a path, this same value
        ' is written back unchanged on success.
        Dim lastPath As String = GetSetting(Application.ProductName, "Folders", "LastSavedUniversePath", "")
        If Len(universeFile) = 0 Then
            Dim ofd As New System.Windows.Forms.OpenFileDialog
            ofd.Title = Localize.Text("[3,18]")
            ' Placeholders %%1 and %%2 in the localized text are replaced by the XML and all-files
            ' patterns, joined by | as OpenFileDialog.Filter requires.
            ofd.Filter = Replace(Replace(Localize.Text("[1001,3]"), "%%1", "(*.xml)|*.xml|"), "%%2", "(*.*)|*.*")
            ofd.FilterIndex = 1
            ofd.DefaultExt = "xml"
            ofd.RestoreDirectory = True
            ofd.InitialDirectory = lastPath
            If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                universeFile = ofd.FileName
                ' Keeps the folder with its trailing separator; for example, "C:\a\b.xml" gives
                ' "C:\a\". It is only stored after a successful load.
                lastPath = Mid(universeFile, 1, InStrRev(universeFile, IO.Path.DirectorySeparatorChar))
            Else
                Return OperationStatus.Canceled
            End If
        End If

        ' A missing file returns HasError before any reader is opened, and no message box is shown
        ' for it.
        If Not File.Exists(universeFile) Then Return OperationStatus.HasError

        Dim reader As XmlTextReader = New XmlTextReader(universeFile)
        ' Dropping whitespace nodes makes each Read land on elements and end tags, which the
        ' name-based loop conditions in ReadUniverseFile rely on.
        reader.WhitespaceHandling = WhitespaceHandling.None

        Dim status As OperationStatus = ReadUniverseFile(reader, universe, progress)
        ' Closing releases the file handle. ReadUniverseFile turns exceptions inside its loop into
        ' HasError, so control comes back here.
        If Not IsNothing(reader) Then reader.Close()

        Select Case status
            Case OperationStatus.Succesful
                ' The path and folder are stored only on success, so a failed or cancelled load
                ' leaves the remembered folder as it was.
                universe.FilePath = universeFile
                SaveSetting(Application.ProductName, "Folders", "LastSavedUniversePath", lastPath)
            Case OperationStatus.HasError
                MsgBox(Localize.Text("[1001,313]: ") & vbNewLine & universeFile, MsgBoxStyle.Critical)
            Case OperationStatus.WrongFileFormat
                MsgBox(Localize.Text("[1001,314]: ") & vbNewLine & universeFile, MsgBoxStyle.Critical)
        End Select

        Return status
    End Function
    ''' <summary>
    ''' Expects a universe root element and handles its children in document order. cluster, sector
    ''' and zone hold the last one seen, so each nested element resolves against its nearest
    ''' ancestor. A galaxy element must therefore come before factions and clusters, and a cluster
    ''' before its sectors. The universe object is only built after the root's end is reached.
    ''' </summary>
    Private Function ReadUniverseFile(ByVal reader As XmlTextReader, ByRef universe As user_universe, Optional ByVal progress As ProgressBar = Nothing) As OperationStatus
        ' Cleared first so every early return, whether error, wrong format or cancel, leaves the
        ' caller with Nothing.
        universe = Nothing

        Dim galaxy As xr_universe_galaxy = Nothing

        Dim cluster As xr_universe_cluster = Nothing
        Dim sector As xr_universe_sector = Nothing
        Dim zone As xr_universe_zone = Nothing

        Dim totalStations As Integer = 0
        Dim readCounter As Integer = 0

        Dim name As String = Nothing

        Dim stationXML As xr_file_XML
        Dim buildconXML As xr_file_XML

        While Not reader.EOF
            Try
                With reader
                    .MoveToContent()

                    If .IsStartElement And .Name = "universe" Then
                        name = .GetAttribute("name")
                        ' The station count is the progress denominator. Non-numeric text makes
                        ' the implicit conversion throw, which the Catch turns into HasError.
                        totalStations = .GetAttribute("npcStations")

                        Do
                            Application.DoEvents()
                            ' DoEvents keeps the UI responsive between nodes and lets
                            ' CancelOperation change mid-read. A true value aborts with Canceled.
                            If CancelOperation Then Return OperationStatus.Canceled
                            .Read()

                            If .IsStartElement Then
                                Select Case .Name
                                    Case "galaxy"
                                        Dim id As String = .GetAttribute("id")

                                        ' Only a galaxy whose id matches StandartGalaxy, ignoring
                                        ' case, is copied. With any other id, galaxy stays
                                        ' Nothing, and the first factions or cluster element then
                                        ' raises an exception that ends the read as HasError.
                                        If LCase(StandartGalaxy.Id) = LCase(id) Then
                                            galaxy = Copy_Galaxy(StandartGalaxy)
                                        End If

                                    Case "factions"
                                        ' An empty factions element is passed over entirely.
                                        If .IsStartElement And Not .IsEmptyElement Then
                                            .Read()
                                            Do
                                                If .IsStartElement Then
                                                    Select Case .Name
                                                        Case "faction"
                                                            Dim fId As String = .GetAttribute("id")
                                                            Dim f As xr_universe_faction = galaxy.Factions.Item(fId)
                                                            If (f Is Nothing) AndAlso Not .IsEmptyElement Then
                                                                ' Skip leaves the reader on the next sibling.
                                                                ' Continue Do therefore jumps straight to the loop
                                                                ' test and bypasses the trailing Read, which would
                                                                ' otherwise step over that sibling.
                                                                .Skip()
                                                                Continue Do
                                                            ElseIf (f IsNot Nothing) AndAlso Not .IsEmptyElement Then
                                                                .Read()
                                                                Do
                                                                    If .IsStartElement Then
                                                                        Select Case .Name
                                                                            Case "relations"
                                                                                ' Non-numeric locked text makes the conversion
                                                                                ' throw, ending the load as HasError.
                                                                                Dim locked_ As Integer = .GetAttribute("locked")
                                                                                f.RelationLocked = locked_
                                                                                If Not .IsEmptyElement Then
                                                                                    .Read()
                                                                                    Do
                                                                                        If .IsStartElement Then
                                                                                            Select Case .Name
                                                                                                Case "relation"
                                                                                                    Dim fId2 As String = .GetAttribute("faction")
                                                                                                    ' This implicit String-to-Single conversion follows
                                                                                                    ' the current culture's number format and throws on
                                                                                                    ' non-numeric text, unlike the Val used in
                                                                                                    ' ReadSaveFactions.
                                                                                                    Dim value As Single = .GetAttribute("relation")
                                                                                                    f.SetRelation(fId2, value)
                                                                                                Case Else
                                                                                                    If Not .IsEmptyElement Then
                                                                                                        .Skip()
                                                                                                        Continue Do
                                                                                                    End If
                                                                                            End Select
                                                                                        End If
                                                                                        ' Moves to the next node after an element handled
                                                                                        ' without Skip. The loop then ends when that node
                                                                                        ' carries the opening element's name, normally its
                                                                                        ' end tag.
                                                                                        .Read()
                                                                                    Loop Until .Name = "relations"
                                                                                End If
                                                                            Case Else
                                                                                If Not .IsEmptyElement Then
                                                                                    .Skip()
                                                                                    Continue Do
                                                                                End If
                                                                        End Select
                                                                    End If
                                                                    .Read()
                                                                Loop Until .Name = "faction"
                                                            End If
                                                        Case Else
                                                            If Not .IsEmptyElement Then
                                                                .Skip()
                                                                Continue Do
                                                            End If
                                                    End Select
                                                End If
                                                .Read()
                                            Loop Until .Name = "factions"
                                        End If
                                    Case "cluster"
                                        ' An unknown cluster connection skips the whole cluster
                                        ' subtree. Closing the subtree reader leaves the main
                                        ' reader on the cluster's end tag, so none of its sectors
                                        ' are looked up against Nothing.
                                        cluster = galaxy.GetClusterByConnection(.GetAttribute("connection"))
                                        If cluster Is Nothing Then .ReadSubtree().Close()
                                    Case "sector"
                                        sector = cluster.GetSectorByConnection(.GetAttribute("connection"))
                                        If sector Is Nothing Then
                                            .ReadSubtree().Close()
                                        Else
                                            ' GetAttribute returns Nothing for a missing
                                            ' attribute, so the existing owner is kept unless the
                                            ' file names one.
                                            Dim owner As String = .GetAttribute("owner")
                                            If owner Is Nothing Then
                                            Else
                                                sector.Owner = owner
                                            End If
                                        End If

                                    Case "zone"
                                        ' Same pattern as sector: an unknown zone is skipped
                                        ' together with its stations, and a present owner
                                        ' attribute overrides the existing one.
                                        zone = sector.GetZoneByConnection(.GetAttribute("connection"))
                                        If zone Is Nothing Then
                                            .ReadSubtree().Close()
                                        Else
                                            Dim owner As String = .GetAttribute("owner")
                                            If owner Is Nothing Then
                                            Else
                                                zone.Owner = owner
                                            End If
                                        End If

                                    Case "npc_station"
                                        ' Progress counts both npc_station and npc_buildcon
                                        ' elements against npcStations. For example, 3 read of 8
                                        ' gives 300 / 8 = 37.5, which assignment to the Integer
                                        ' Value rounds to 38.
                                        If progress IsNot Nothing And totalStations > 0 Then
                                            readCounter += 1
                                            progress.Value = ((readCounter * 100) / totalStations)
                                        End If

                                        Dim connection As String = .GetAttribute("connection")

                                        ' Stations already in the zone are found by connection.
                                        ' Others are built from the nested element below.
                                        Dim npcStation As xr_universe_npc_station = zone.NPC_Station(connection)
                                        Dim owner As String = .GetAttribute("owner")
                                        Dim nameIndex As String = .GetAttribute("nameindex")
                                        ' A station made here leaves the reader on its <station> element.
                                        Dim onStation As Boolean = npcStation Is Nothing
                                        If npcStation Is Nothing Then
                                            Dim position As New xr_universe_position
                                            ' Each coordinate has its decimal point rewritten as a
                                            ' comma, so "12.5" is assigned as "12,5".
                                            position.X = Replace(reader.GetAttribute("x"), ".", ",")
                                            position.Y = Replace(reader.GetAttribute("y"), ".", ",")
                                            position.Z = Replace(reader.GetAttribute("z"), ".", ",")

                                            ' Moves onto the child element whose id attribute
                                            ' names the station macro.
                                            .Read()

                                            Dim macro As String = .GetAttribute("id")
                                            Dim conditions As New Collection
                                            ' The macro serves as both value and key, so
                                            ' Get_IndexedFiles receives a one-entry condition set.
                                            conditions.Add(macro, macro)

                                            Dim indexedStation As Collection = Get_IndexedFiles(conditions, FilesDestination)

                                            If Not IsNothing(indexedStation) Then
                                                ' Only the first indexed entry is read. The new
                                                ' station gets a fresh Station_New object linked
                                                ' back to this zone, and it is added to the zone so
                                                ' later lookups by connection can reach it.
                                                npcStation = Read_NPC_Station(indexedStation(1))
                                                If Not IsNothing(npcStation) Then
                                                    npcStation.Id = macro
                                                    npcStation.Station = Station_New(macro)
                                                    With npcStation
                                                        .Station.Zone_For_NPC_Station = zone
                                                        .Owner = owner
                                                        .Position = position
                                                    End With
                                                    zone.NPC_Stations.Add(npcStation)
                                                End If
                                                ' Each file listed in TempFiles is deleted and the
                                                ' collection replaced, so its entries do not carry
                                                ' over to the next station.
                                                For Each stationXML In TempFiles
                                                    File.Delete(stationXML.Path)
                                                Next
                                                TempFiles = New Collection
                                            End If
                                        End If
                                        If npcStation Is Nothing Then
                                        Else
                                            ' A non-empty owner attribute overrides the stored
                                            ' owner for existing and newly built stations alike.
                                            If Len(owner) <> 0 Then npcStation.Owner = owner

                                            Dim currentStation As user_station = npcStation.Station
                                            ' With no content there is nothing for ReadStation.
                                            ' For a newly built station this tests the nested
                                            ' element, not npc_station itself.
                                            If .IsEmptyElement Then Continue Do

                                            ' NameIndex is applied only past the empty check here,
                                            ' whereas npc_buildcon sets it before. A non-numeric
                                            ' value throws and ends the load as HasError.
                                            If Len(nameIndex) <> 0 Then npcStation.NameIndex = CInt(nameIndex)

                                            ' When the station was created above, the reader is
                                            ' already on its first child; for a station that already
                                            ' existed, this read moves ReadStation onto the first child.
                                            If Not onStation Then .Read()
                                            ' ReadStation reads the station content from the
                                            ' current position. Any status other than Succesful,
                                            ' including Canceled, ends the whole load with that
                                            ' status and no universe.
                                            Dim status As OperationStatus = ReadStation(reader, currentStation, True)
                                            If Not status = OperationStatus.Succesful Then
                                                Return status
                                            End If
                                        End If
                                    Case "npc_buildcon"
                                        If progress IsNot Nothing And totalStations > 0 Then
                                            readCounter += 1
                                            progress.Value = ((readCounter * 100) / totalStations)
                                        End If

                                        Dim connection As String = .GetAttribute("connection")

                                        ' A connection missing from the zone's buildcons makes the
                                        ' next line throw, ending the read as HasError.
                                        Dim buildcon As xr_universe_buildcon = zone.BuildconsNPC(connection)
                                        Dim npcStation As xr_universe_npc_station = buildcon.NPC_Station
                                        Dim owner As String = .GetAttribute("owner")
                                        Dim nameIndex As String = .GetAttribute("nameindex")
                                        ' As with npc_station, this records whether a newly built
                                        ' station will leave the reader on the nested element
                                        ' rather than on npc_buildcon.
                                        Dim onStation As Boolean = npcStation Is Nothing
                                        If npcStation Is Nothing Then
                                            .Read()

                                            Dim macro As String = .GetAttribute("id")
                                            Dim conditions As New Collection
                                            conditions.Add(macro, macro)

                                            Dim indexedStation As Collection = Get_IndexedFiles(conditions, FilesDestination)

                                            If Not IsNothing(indexedStation) Then
                                                npcStation = Read_NPC_Station(indexedStation(1))
                                                If Not IsNothing(npcStation) Then
                                                    npcStation.Id = macro
                                                    npcStation.Station = Station_New(macro)
                                                    With npcStation
                                                        .Station.Zone_For_NPC_Station = zone
                                                        .Owner = owner
                                                        ' A buildcon station takes its position from the
                                                        ' buildcon rather than from x, y and z attributes.
                                                        .Position = buildcon.Position
                                                    End With
                                                    zone.NPC_Stations.Add(npcStation)
                                                End If

                                                For Each buildconXML In TempFiles
                                                    File.Delete(buildconXML.Path)
                                                Next
                                                TempFiles = New Collection
                                            End If
                                        End If

                                        If npcStation Is Nothing Then
                                        Else
                                            If Len(owner) <> 0 Then npcStation.Owner = owner
                                            ' Unlike npc_station, NameIndex is set before the
                                            ' empty-element check, so an empty npc_buildcon still
                                            ' updates it.
                                            If Len(nameIndex) <> 0 Then npcStation.NameIndex = CInt(nameIndex)

                                            Dim currentStation As user_station = npcStation.Station
                                            If .IsEmptyElement Then Continue Do

                                            ' Same reader adjustment as for npc_station, so
                                            ' ReadStation starts on the first child.
                                            If Not onStation Then .Read()
                                            Dim status As OperationStatus = ReadStation(reader, currentStation, True)
                                            If Not status = OperationStatus.Succesful Then
                                                Return status
                                            End If
                                        End If

                                    Case Else
                                        ' Unknown elements with content are skipped whole. Empty
                                        ' ones need nothing, since the next Read passes them.
                                        If Not .IsEmptyElement Then .ReadSubtree().Close()
                                End Select
                            End If
                        Loop Until .Name = "universe"

                        ' Once the universe end is reached, the outer While is left, so nothing
                        ' after the root is read.
                        Exit While
                    Else
                        ' The first content node must be a universe start element.
                        Return OperationStatus.WrongFileFormat
                    End If
                End With
            Catch ex As Exception
                ' Any exception while reading becomes HasError with universe still Nothing,
                ' including null references from unmatched galaxy, cluster or buildcon lookups.
                Return OperationStatus.HasError
            End Try
        End While

        ' The filled galaxy copy is wrapped in a new universe, marked as no longer the standard
        ' galaxy, and flagged unchanged because it matches the file.
        universe = New user_universe(galaxy)
        universe.Galaxy.IsStandartGalaxy = False
        universe.Name = name
        universe.HasChanged = False

        Return OperationStatus.Succesful
    End Function
#End Region

#Region "Savegames"
    ''' <summary>
    ''' Reads the savegame named in complex.ImportSettings into complex, decompressing it first when
    ''' the path contains ".xml.gz". Returns HasError for a Nothing complex or a missing file, and
    ''' otherwise ReadSaveGame's status, with a message box for HasError and WrongFileFormat.
    ''' </summary>
    Public Function ImportSaveGame(ByVal complex As user_complex, Optional ByVal progress As ProgressBar = Nothing) As OperationStatus
        If complex Is Nothing Then Return OperationStatus.HasError

        ' Passed on to ReadSaveGame and is always False here.
        Dim log As Boolean = False

        Dim gameFile As String = complex.ImportSettings.SaveGameFile
        Dim IsGzipped As Boolean = False

        If Not File.Exists(gameFile) Then
            MsgBox(Localize.Text("[1001,315].") & vbNewLine & Localize.Text("[1001,302]: ") & gameFile, MsgBoxStyle.Critical)

            ' A missing file also clears the stored path and turns off AutoImport, so the same
            ' import is not attempted again with those settings.
            complex.ImportSettings.SaveGameFile = ""
            complex.ImportSettings.AutoImport = False

            Return OperationStatus.HasError
        End If

        ' The test is a substring search, so any path containing .xml.gz counts. gameFile then
        ' holds the path ZIP_Decompress returns, and that file is deleted at the end.
        If InStr(gameFile, ".xml.gz") <> 0 Then
            IsGzipped = True
            gameFile = user.ZIP_Decompress(New FileInfo(gameFile))
        End If

        Dim reader As XmlTextReader = New XmlTextReader(gameFile)
        reader.WhitespaceHandling = WhitespaceHandling.None

        Dim status As OperationStatus = user.ReadSaveGame(reader, complex, progress, log)

        ' The reader must be closed before the decompressed file is deleted below, because
        ' XmlTextReader keeps the file open while reading.
        If Not reader Is Nothing Then reader.Close()

        Select Case status
            Case OperationStatus.HasError
                ' For a gzipped save, the message shows the decompressed path rather than the
                ' original.
                MsgBox(Localize.Text("[1001,315]: ") & vbNewLine & gameFile, MsgBoxStyle.Critical)
            Case OperationStatus.WrongFileFormat
                MsgBox(Localize.Text("[1001,316]: ") & vbNewLine & gameFile, MsgBoxStyle.Critical)
        End Select

        If IsGzipped Then File.Delete(gameFile)

        Return status
    End Function

    ''' <summary>
    ''' Rebuilds complex.Galaxy from StandartGalaxy and fills it from the savegame. Faction
    ''' relations go through ReadSaveFactions, and the galaxy component goes through ReadSaveGalaxy,
    ''' which receives the game version read from info. Reading stops after the first galaxy
    ''' component whose macro matches the galaxy id.
    ''' </summary>
    Public Function ReadSaveGame(ByVal reader As XmlTextReader, ByVal complex As user_complex, ByVal progress As ProgressBar, ByVal log As Boolean) As OperationStatus
        ' Nothing converts to the default value of OperationStatus.
        If IsNothing(complex) Then Return Nothing

        ' The string "0" converts to 0, which is the version passed on when no game element is
        ' found.
        Dim gameVersion As Integer = "0"
        Dim galaxy As xr_universe_galaxy

        ' The previous galaxy is replaced before reading starts, so even a failed or cancelled
        ' import leaves complex holding the fresh standard copy.
        complex.Galaxy = Copy_Galaxy(StandartGalaxy)
        galaxy = complex.Galaxy

        While Not reader.EOF
            Try
                With reader
                    .MoveToContent()

                    If .IsStartElement And .Name = "savegame" Then
                        Do
                            Application.DoEvents()
                            If CancelOperation Then Return OperationStatus.Canceled
                            .Read()

                            If .IsStartElement Then
                                Select Case .Name
                                    Case "info"
                                        If Not .IsEmptyElement Then
                                            ' The loop reads before testing, so it starts at the
                                            ' first child and ends on the info end tag.
                                            Do
                                                .Read()
                                                If .IsStartElement And .Name = "save" Then
                                                    Dim saveName As String = .GetAttribute("name")
                                                End If
                                                ' Non-numeric version text throws an
                                                ' InvalidCastException. The Catch below handles only
                                                ' XmlException, so that exception leaves this
                                                ' method.
                                                If .IsStartElement And .Name = "game" Then gameVersion = .GetAttribute("version")
                                            Loop Until .Name = "info"
                                        End If
                                    Case "universe"
                                        If Not .IsEmptyElement Then
                                            .Read()
                                            Do
                                                If .IsStartElement Then
                                                    Select Case .Name
                                                        Case "factions"
                                                            If Not .IsEmptyElement Then
                                                                ' ReadSaveFactions starts on the factions start tag
                                                                ' and returns on its end tag. The next pass then
                                                                ' sees a non-start node and reads past it.
                                                                Dim status As OperationStatus = ReadSaveFactions(complex, reader, 0, log)
                                                                If Not status = OperationStatus.Succesful Then
                                                                    Return status
                                                                End If
                                                            Else
                                                                .Read()
                                                            End If
                                                        Case "component"
                                                            ' Only a non-empty galaxy component whose macro
                                                            ' matches the galaxy id, ignoring case, is read.
                                                            ' Other components are skipped with their content.
                                                            If Not .IsEmptyElement And .GetAttribute("class") = "galaxy" Then
                                                                Dim macro As String = LCase(.GetAttribute("macro"))

                                                                If LCase(galaxy.Id) = macro Then
                                                                    Dim status As OperationStatus = ReadSaveGalaxy(complex, reader, progress, 0, log, gameVersion)
                                                                    If status = OperationStatus.Succesful Then
                                                                        ' Success ends the whole read at once, so nothing
                                                                        ' after this component is processed.
                                                                        Exit While
                                                                    Else
                                                                        Return status
                                                                    End If
                                                                Else
                                                                    .Skip()
                                                                End If
                                                            Else
                                                                .Skip()
                                                            End If
                                                        Case Else
                                                            .Skip()
                                                    End Select
                                                Else
                                                    .Read()
                                                End If
                                            Loop Until .Name = "universe"
                                            ' If the universe element closes without a matching
                                            ' galaxy component, reading also stops here and
                                            ' Succesful is returned with only factions applied.
                                            Exit While
                                        End If
                                    Case Else
                                        .Skip()
                                End Select
                            End If
                        Loop Until .Name = "savegame"
                    Else
                        ' A first content node other than a savegame start element returns
                        ' WrongFileFormat. The same happens when the savegame root closes without
                        ' a universe element, because the next pass of the While finds the root's
                        ' end tag.
                        Return OperationStatus.WrongFileFormat
                    End If
                End With
            Catch ex As XmlException
                ' Only XmlException is mapped to HasError. Other exceptions propagate to the
                ' caller.
                Return OperationStatus.HasError
            End Try
        End While

        ' The complex is flagged changed on success. IsStandartGalaxy is cleared only when the
        ' import settings say the universe is being updated.
        complex.IsChanged = True

        If complex.ImportSettings.UpdatingUniverse Then complex.Galaxy.IsStandartGalaxy = False
        Return OperationStatus.Succesful
    End Function

    ''' <summary>
    ''' Called with the reader on a non-empty factions start tag, and returns with it on the
    ''' matching end tag. Each faction's relations are applied to the galaxy's faction with the same
    ''' id. Returns Canceled on cancel and HasError on any exception.
    ''' </summary>
    Private Function ReadSaveFactions(ByVal complex As user_complex, ByVal reader As XmlTextReader, ByVal tab As Integer, ByVal log As Boolean) As OperationStatus
        Dim galaxy As xr_universe_galaxy = complex.Galaxy
        Dim faction As xr_universe_faction = Nothing

        Try
            With reader
                .Read()
                Do
                    Application.DoEvents()
                    If CancelOperation Then Return OperationStatus.Canceled

                    If .IsStartElement Then
                        Select Case .Name
                            Case "faction"
                                Dim id As String = .GetAttribute("id")
                                faction = Nothing
                                ' When Factions is Nothing, every faction is treated as unknown
                                ' and skipped.
                                If Not (galaxy.Factions Is Nothing) Then
                                    faction = galaxy.Faction(id)
                                End If
                                If (faction Is Nothing) AndAlso Not .IsEmptyElement Then
                                    .Skip()
                                    Continue Do
                                ElseIf Not .IsEmptyElement Then
                                    .Read()
                                    Do
                                        If .IsStartElement Then
                                            Select Case .Name
                                                Case "relations"
                                                    ' Non-numeric locked text throws, and the whole
                                                    ' block returns HasError.
                                                    Dim locked_ As Integer = .GetAttribute("locked")
                                                    faction.RelationLocked = locked_
                                                    If Not .IsEmptyElement Then
                                                        .Read()
                                                        Do
                                                            If .IsStartElement Then
                                                                Select Case .Name
                                                                    Case "relation"
                                                                        Dim fId As String = .GetAttribute("faction")
                                                                        ' Val reads a leading number with a period as
                                                                        ' decimal separator regardless of culture, and
                                                                        ' returns 0 for text that does not start with one.
                                                                        ' For example, "-0.25" gives -0.25.
                                                                        Dim value As Single = Val(.GetAttribute("relation"))
                                                                        faction.SetRelation(fId, value)
                                                                        If .IsEmptyElement Then
                                                                        Else
                                                                            ' A relation with content has that content skipped,
                                                                            ' and Continue Do avoids reading past the next
                                                                            ' sibling.
                                                                            .Skip()
                                                                            Continue Do
                                                                        End If
                                                                    ' booster entries pass their relation value through
                                                                    ' the same SetRelation call as relation entries.
                                                                    Case "booster"
                                                                        Dim fId As String = .GetAttribute("faction")
                                                                        Dim value As Single = Val(.GetAttribute("relation"))
                                                                        faction.SetRelation(fId, value)
                                                                        If .IsEmptyElement Then
                                                                        Else
                                                                            .Skip()
                                                                            Continue Do
                                                                        End If
                                                                    Case Else
                                                                        If Not .IsEmptyElement Then
                                                                            .Skip()
                                                                            Continue Do
                                                                        End If
                                                                End Select
                                                            End If
                                                            .Read()
                                                        Loop Until .Name = "relations"
                                                    End If
                                                Case Else
                                                    If Not .IsEmptyElement Then
                                                        .Skip()
                                                        Continue Do
                                                    End If
                                            End Select
                                        End If
                                        .Read()
                                    Loop Until .Name = "faction"
                                End If
                            Case Else
                                If Not .IsEmptyElement Then
                                    .Skip()
                                    Continue Do
                                End If
                        End Select
                    End If

                    ' Steps to the next node once an element has been handled without Skip.
                    .Read()
                Loop Until .Name = "factions"
            End With
        Catch ex As Exception
            Return OperationStatus.HasError
        End Try

        Return OperationStatus.Succesful
    End Function

#End Region
End Module
