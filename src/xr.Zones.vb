Imports System.Xml

Partial Module xr


#Region "Zones"
    ''' <summary>
    ''' Reads a zone definition file into StandartGalaxy, which must already hold the clusters,
    ''' sectors and zones; zone macros not found there are skipped. Returns False when the file is
    ''' missing, leaving the galaxy as it was, or when the XML is malformed, setting the galaxy to
    ''' Nothing. The reader is forward-only, so every branch depends on the child order in the file.
    ''' </summary>
    Private Function Read_Zones(ByVal FilePath As String) As Boolean
        ' The reader starts as Nothing and is created only after the file check, so the early
        ' return for a missing file has no reader to close.
        Dim objXML As XmlTextReader = Nothing
        ' g takes the galaxy reference held at entry. The error paths later set StandartGalaxy to
        ' Nothing, which clears the module field but does not affect g or the objects already
        ' filled through it.
        Dim g As xr_universe_galaxy = StandartGalaxy
        ' c, s and z are declared for the whole method rather than per zone, so they keep their
        ' last values from one zone macro to the next. The zone search below assigns them as it
        ' walks the galaxy, and the connection branches rely on s and z naming the sector and zone
        ' of the macro being read.
        Dim c As xr_universe_cluster = Nothing
        Dim s As xr_universe_sector = Nothing
        Dim z As xr_universe_zone = Nothing

        ' IO.File.Exists also returns False for an empty or invalid path and for a file the
        ' process cannot access, so all of these cases take the same warning path.
        If IO.File.Exists(FilePath) = False Then
            ' For a missing file the user is warned and the galaxy stays as it was.
            MsgBox(Localize.Text("[1001,302]: ") & vbLf & FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            ' This return happens before the Try block, so no reader has been opened and
            ' StandartGalaxy is not touched.
            Return False
        End If

        ' The reader holds the file open from here until the Finally block closes it.
        objXML = New XmlTextReader(FilePath)
        ' With no resolver, DTDs and external entities named by the file are not fetched.
        objXML.XmlResolver = Nothing

        ' Whitespace nodes are dropped, so a single Read after a start element lands on the next
        ' element. The parser depends on this wherever it reads once and then calls GetAttribute
        ' or checks the name, such as the ref read right after a zone macro.
        objXML.WhitespaceHandling = WhitespaceHandling.None


        ' The outer Try catches an XmlException thrown by any Read in the nested loops below; only
        ' the Read at the top of the main loop has a handler of its own. Other exception types,
        ' such as a duplicate collection key or a bad stage number, pass out of this method after
        ' the Finally block closes the reader.
        Try
        ' EOF turns True only after a Read finds no more nodes. That last pass does nothing, since
        ' no element is current, and the loop then ends. The nested loops read ahead on their own,
        ' so a single pass of this loop can consume a whole zone macro.
        Do While Not objXML.EOF
            Try
                ' Only this Read has a dedicated handler, and it gives the same message and
                ' outcome as the outer handler.
                objXML.Read()
            Catch ex As XmlException
                ' The message joins the text returned for the bracketed code with the parser's own
                ' description on a new line, and it is shown with the critical icon.
                MsgBox(Localize.Text("[1001,301]: ") & vbLf & ex.Message, MsgBoxStyle.Critical)
                ' Earlier elements may already have filled zones from this file, so the whole
                ' galaxy is dropped rather than left half-read.
                StandartGalaxy = Nothing
                ' Returning from inside the Try still runs the Finally block, so the reader is
                ' closed on this path too.
                Return False
            End Try

            ' Skip node if not of type Element.
            If objXML.IsStartElement Then
                ' Only elements named macro start any work. Every other element at this level is
                ' passed over by the next pass of the main loop, including the children of zones
                ' that were skipped.
                Select Case objXML.Name
                    Case "macro"
                        ' GetAttribute returns Nothing when the attribute is absent, so a macro
                        ' with no class matches no case and is passed over. InStr treats a missing
                        ' name as empty, so such a macro is never taken for a gate zone.
                        Dim macro As String = objXML.GetAttribute("name")
                        Select Case objXML.GetAttribute("class")
                            Case "zone"
                                '<macro name="CloudZone" class="zone">
                                objXML.Read()
                                ' Only the element right after the macro decides how the zone is
                                ' read. Refs other than "standardzone" are ignored.
                                Dim describingmacro As String = objXML.GetAttribute("ref")
                                ' A missing ref gives Nothing, which matches no case, so the
                                ' macro's children are left to the main loop. If the macro element
                                ' itself is empty, the Read above has already moved to the element
                                ' that follows it.
                                Select Case describingmacro
                                    Case "standardzone"
                                        ' Gate zones are skipped up to the next node named macro.
                                        ' That is the closing tag unless a nested macro element
                                        ' comes first.
                                        If InStr(macro, "GateZone") <> 0 Then
                                            ' The skip loop consumes the gate zone's children
                                            ' without looking at them. It leaves the reader on a
                                            ' node named macro, and the main loop's next Read
                                            ' moves past that node.
                                            Do
                                                objXML.Read()
                                            Loop Until objXML.Name = "macro"

                                        Else
                                            ' The flag stops both loops at the first match, so s
                                            ' is left as the sector holding the zone. The gate
                                            ' branch below searches s.HighWays.
                                            Dim FoundZone As Boolean = False
                                            ' The search walks the clusters in collection order
                                            ' and each cluster's sectors in order, stopping at the
                                            ' first sector whose lookup returns something. For
                                            ' example, with three clusters of four sectors each
                                            ' and the zone in the second sector of the second
                                            ' cluster, six lookups are made.
                                            For Each c In g.Clusters
                                                For Each s In c.Sectors
                                                    ' Any non-Nothing result is taken as the zone for
                                                    ' this macro. Because z is overwritten for every
                                                    ' sector checked, a full search without a match
                                                    ' leaves z holding the result of the last lookup.
                                                    z = s.GetZoneById(macro)
                                                    If IsNothing(z) = False Then
                                                        FoundZone = True
                                                        Exit For
                                                    End If
                                                Next
                                                ' Exit For leaves only the inner loop. Without this
                                                ' check the outer loop would move on to the next
                                                ' cluster and reassign s and z.
                                                If FoundZone Then Exit For
                                            Next

                                            ' Zones not in the galaxy are skipped. The outer loop
                                            ' reads through their children, and only macro
                                            ' elements with class zone do anything there.
                                            If IsNothing(z) = False Then

                                                ' This loop ends at the first node named macro,
                                                ' normally the closing tag of this zone. Macro
                                                ' elements nested in connections are consumed by the
                                                ' connection loops before this check sees them.
                                                Do
                                                    ' Each pass reads one node of the zone's content.
                                                    ' Only start elements named connections or
                                                    ' properties are acted on; everything else, end tags
                                                    ' included, goes straight to the loop test.
                                                    objXML.Read()

                                                    If objXML.IsStartElement = True Then
                                                        Select Case objXML.Name
                                                            Case "connections"
                                                                ' An empty connections element has no end tag.
                                                                ' Entering the loop below would read on to some
                                                                ' later node named "connections" and swallow the
                                                                ' rest of the zone, so the zone loop is continued
                                                                ' instead.
                                                                If objXML.IsEmptyElement Then Continue Do

                                                                ' The connections loop ends at the closing
                                                                ' connections tag. A Continue Do in the connection
                                                                ' branches below returns here to read the next node,
                                                                ' even when a branch stopped before its connection's
                                                                ' closing tag.
                                                                Do
                                                                    objXML.Read()

                                                                    ' Only start elements named connection are handled.
                                                                    ' Children that a branch left unread arrive here
                                                                    ' under other names and are ignored.
                                                                    If objXML.IsStartElement = True Then
                                                                        Select Case objXML.Name
                                                                            Case "connection"

                                                                                ' The ref attribute picks the branch. Substrings are
                                                                                ' tested first, for buildcons and highway gates, and
                                                                                ' then exact names for the rest. For a ref matching
                                                                                ' none of these, this loop reads the children
                                                                                ' through without effect.
                                                                                Dim cname As String = objXML.GetAttribute("ref")

                                                                                ' The buildcon test comes before the gate test, so a
                                                                                ' ref containing both "buildcon" and "_gate" is read
                                                                                ' as a buildcon. InStr returns 0 for a missing ref,
                                                                                ' so such a connection takes neither branch.
                                                                                If InStr(cname, "buildcon") <> 0 Then
                                                                                    'buildcon
                                                                                    Dim buildcon As New XRB.xr_universe_buildcon

                                                                                    ' The ref serves both as the buildcon's Key and as
                                                                                    ' its collection key when it is added below.
                                                                                    buildcon.Key = cname

                                                                                    ' Each inner loop of this form stops at the first
                                                                                    ' node with the given name, whether start or end
                                                                                    ' tag. With well-formed input that is the closing
                                                                                    ' tag of the current connection.
                                                                                    Do
                                                                                        objXML.Read()

                                                                                        ' Only start elements are examined, so the closing
                                                                                        ' tags of offset and position pass through to the
                                                                                        ' loop test without effect.
                                                                                        If objXML.IsStartElement = True Then
                                                                                            Select Case objXML.Name
                                                                                                ' The position must be the element right after
                                                                                                ' offset. Any other first child leaves the position
                                                                                                ' unset.
                                                                                                Case "offset"

                                                                                                    objXML.Read()

                                                                                                    If objXML.IsStartElement = True Then
                                                                                                        Select Case objXML.Name
                                                                                                            Case "position"
                                                                                                                ' A new position object is made for each position
                                                                                                                ' element read. If a connection held several
                                                                                                                ' offsets, the last one read would be the one kept.
                                                                                                                Dim bcpos As New xr_universe_position

                                                                                                                ' Val always reads "." as the decimal separator,
                                                                                                                ' whatever the culture, and gives 0 for a missing
                                                                                                                ' attribute. For example, x="-1250.5" gives -1250.5.
                                                                                                                bcpos.X = Val(objXML.GetAttribute("x"))
                                                                                                                ' Val stops at the first character it cannot read.
                                                                                                                ' For example, y="12.5m" gives 12.5 and y="1,5"
                                                                                                                ' gives 1.
                                                                                                                bcpos.Y = Val(objXML.GetAttribute("y"))
                                                                                                                bcpos.Z = Val(objXML.GetAttribute("z"))

                                                                                                                buildcon.Position = bcpos
                                                                                                        End Select
                                                                                                    End If
                                                                                            End Select
                                                                                        End If
                                                                                    Loop Until objXML.Name = "connection"

                                                                                    ' The back-reference to the zone is set after the
                                                                                    ' whole connection has been read, whether or not a
                                                                                    ' position was found.
                                                                                    buildcon.Zone = z

                                                                                    ' <connection ref="buildcon_npc" name="buildconnpc">

                                                                                    If InStr(cname, "buildconnpc") <> 0 Then
                                                                                        ' Collection keys must be unique, so a second
                                                                                        ' buildcon with the same ref in one zone makes Add
                                                                                        ' throw. Only refs containing "buildconnpc" go to
                                                                                        ' the NPC list; the test is on ref, not on the name
                                                                                        ' attribute.
                                                                                        z.BuildconsNPC.Add(buildcon, buildcon.Key)
                                                                                    Else
                                                                                        ' All other buildcons are keyed by ref in the zone's
                                                                                        ' general list, so the same duplicate-key rule
                                                                                        ' applies there.
                                                                                        z.Buildcons.Add(buildcon, buildcon.Key)
                                                                                    End If


                                                                                ElseIf InStr(cname, "_gate") <> 0 Then

                                                                                    'Gates
                                                                                    'Check if entering connection is already created in highway.
                                                                                    Dim gatepoint As xr_universe_highway_point = Nothing
                                                                                    Dim FoundGate As Boolean = False
                                                                                    ' The gate is created before the highway search, so
                                                                                    ' its Key and Position are filled even when no
                                                                                    ' highway matches. Such a gate only contributes its
                                                                                    ' position at the end of this branch.
                                                                                    Dim gate As New xr_universe_zone_gate
                                                                                    ' The key uses the count before this gate is added,
                                                                                    ' so with two gates already in the zone the key is
                                                                                    ' "gate_2". Gates that match no highway are not
                                                                                    ' added and do not raise the count.
                                                                                    gate.Key = "gate_" & z.Gates.Count


                                                                                    ' The connection ref is matched only against entry
                                                                                    ' and exit points of highways in the zone's own
                                                                                    ' sector. The first matching highway wins, and the
                                                                                    ' entry point is checked before the exit point.
                                                                                    For Each ihighway As xr_universe_highway In s.HighWays
                                                                                        ' The Id test is an exact string comparison, so the
                                                                                        ' ref must equal the point's Id in full. The Nothing
                                                                                        ' checks let a highway that lacks one endpoint be
                                                                                        ' tested without error.
                                                                                        If Not (ihighway.EntryPoint Is Nothing) AndAlso ihighway.EntryPoint.Id = cname Then
                                                                                            gate.Key = "gate_" & z.Gates.Count
                                                                                            gate.GateType = xr_universe_zone_gate.GateTypes.EntryGate
                                                                                            gate.WayType = xr_universe_zone_gate.WayTypes.Highway
                                                                                            gate.Way = ihighway

                                                                                            ' gatepoint records which end of the highway
                                                                                            ' matched. The position branch below writes the zone
                                                                                            ' key onto that point, and the add step uses it to
                                                                                            ' decide whether the gate is kept.
                                                                                            gatepoint = ihighway.EntryPoint

                                                                                            FoundGate = True
                                                                                            Exit For
                                                                                        ElseIf Not (ihighway.ExitPoint Is Nothing) AndAlso ihighway.ExitPoint.Id = cname Then
                                                                                            gate.Key = "gate_" & z.Gates.Count
                                                                                            gate.GateType = xr_universe_zone_gate.GateTypes.ExitGate
                                                                                            gate.WayType = xr_universe_zone_gate.WayTypes.Highway
                                                                                            gate.Way = ihighway

                                                                                            gatepoint = ihighway.ExitPoint

                                                                                            FoundGate = True
                                                                                            Exit For
                                                                                        End If
                                                                                    Next


                                                                                    ' This loop reads the gate connection's children up
                                                                                    ' to its closing tag, and it runs whether or not a
                                                                                    ' highway matched.
                                                                                    Do
                                                                                        objXML.Read()

                                                                                        If objXML.IsStartElement = True Then
                                                                                            Select Case objXML.Name
                                                                                                Case "offset"

                                                                                                    objXML.Read()

                                                                                                    If objXML.IsStartElement = True Then
                                                                                                        Select Case objXML.Name
                                                                                                            Case "position"
                                                                                                                Dim gtpos As New xr_universe_position

                                                                                                                gtpos.X = Val(objXML.GetAttribute("x"))
                                                                                                                gtpos.Y = Val(objXML.GetAttribute("y"))
                                                                                                                gtpos.Z = Val(objXML.GetAttribute("z"))

                                                                                                                gate.Position = gtpos
                                                                                                                ' The highway point is linked to this zone only when
                                                                                                                ' the gate has a position element.
                                                                                                                If Not (gatepoint Is Nothing) Then gatepoint.Zone = z.Key

                                                                                                        End Select
                                                                                                    End If

                                                                                            End Select
                                                                                        End If
                                                                                    Loop Until objXML.Name = "connection"


                                                                                    ' A gate that matches no highway point is not kept
                                                                                    ' as a gate. Only its position is stored, in a
                                                                                    ' collection created on first use.
                                                                                    If Not (gatepoint Is Nothing) Then
                                                                                        ' Highway gates are added without a key, so several
                                                                                        ' gates in one zone never collide, and each one
                                                                                        ' added raises the count that the next gate's Key is
                                                                                        ' built from.
                                                                                        z.Gates.Add(gate)
                                                                                    Else
                                                                                        ' The collection is created only here, so it stays
                                                                                        ' Nothing in a zone whose gates all matched a
                                                                                        ' highway.
                                                                                        If IsNothing(z.UnknownGatePosition) Then z.UnknownGatePosition = New Collection
                                                                                        ' The gate's Position is added as it stands, which
                                                                                        ' is the position read for this connection if one
                                                                                        ' was present.
                                                                                        z.UnknownGatePosition.Add(gate.Position)
                                                                                    End If

                                                                                End If

                                                                                ' Continue Do restarts the connections loop, which
                                                                                ' reads through this connection's children without
                                                                                ' acting on them. Buildcon and gate refs handled
                                                                                ' above also end up here, since they are not in the
                                                                                ' list.
                                                                                If cname <> "anything" AndAlso
                                                                               cname <> "gates" AndAlso
                                                                               cname <> "stations" AndAlso
                                                                               cname <> "ships" AndAlso
                                                                               cname <> "drops" AndAlso
                                                                               cname <> "asteroids" Then Continue Do


                                                                                ' For "anything" connections only the name attribute
                                                                                ' decides the kind: beacon, wormhole or neither.
                                                                                If cname = "anything" Then
                                                                                    Dim name As String = objXML.GetAttribute("name")
                                                                                    ' InStr returns a 1-based position or 0, so the
                                                                                    ' bitwise Or is non-zero exactly when either word
                                                                                    ' occurs. For example, 0 Or 7 is 7.
                                                                                    If InStr(name, "beacon") Or InStr(name, "wormhole") Then
                                                                                        'position
                                                                                        Do
                                                                                            ' This loop reads up to the closing connection tag,
                                                                                            ' and each offset it meets on the way is searched
                                                                                            ' for positions.
                                                                                            objXML.Read()

                                                                                            ' And, unlike AndAlso, evaluates both sides, which
                                                                                            ' makes no difference here because both sides are
                                                                                            ' plain property reads.
                                                                                            If objXML.IsStartElement And objXML.Name = "offset" Then
                                                                                                ' The inner loop runs from the offset start tag to
                                                                                                ' the offset's closing tag, so every position inside
                                                                                                ' this offset is turned into an object.
                                                                                                Do

                                                                                                    objXML.Read()

                                                                                                    If objXML.IsStartElement And objXML.Name = "position" Then
                                                                                                        ' A fresh position is made for each position element
                                                                                                        ' and handed to the object created just below, so no
                                                                                                        ' two objects share a position.
                                                                                                        Dim bpos As New xr_universe_position
                                                                                                        bpos.X = Val(objXML.GetAttribute("x"))
                                                                                                        bpos.Y = Val(objXML.GetAttribute("y"))
                                                                                                        bpos.Z = Val(objXML.GetAttribute("z"))
                                                                                                        ' A name containing both words is stored as a
                                                                                                        ' beacon. Connections is keyed by this name, so a
                                                                                                        ' repeated name in one zone makes Add throw.
                                                                                                        If InStr(name, "beacon") <> 0 Then
                                                                                                            ' Beacons and wormholes take the connection's name
                                                                                                            ' as Id, not its ref, which is always the fixed word
                                                                                                            ' "anything" on this path.
                                                                                                            Dim ibeacon As New xr_universe_jumpbeacon
                                                                                                            ibeacon.Id = name
                                                                                                            ibeacon.Position = bpos

                                                                                                            ' The beacon goes into the zone's Connections
                                                                                                            ' collection, next to wormholes, ships, drops and
                                                                                                            ' asteroids.
                                                                                                            z.Connections.Add(ibeacon, ibeacon.Id)

                                                                                                        ElseIf InStr(name, "wormhole") <> 0 Then
                                                                                                            Dim iwormhole As New xr_universe_wormhole

                                                                                                            iwormhole.Id = name
                                                                                                            iwormhole.Position = bpos

                                                                                                            z.Connections.Add(iwormhole, iwormhole.Id)
                                                                                                        End If


                                                                                                    End If

                                                                                                Loop Until objXML.Name = "offset"
                                                                                            End If

                                                                                        Loop Until objXML.Name = "connection"
                                                                                        ' This continues the connections loop, past this
                                                                                        ' connection's closing tag.
                                                                                        Continue Do

                                                                                    End If


                                                                                    ' Any other "anything" connection is read through
                                                                                    ' and ignored.
                                                                                    Do
                                                                                        ' Nothing is done with the nodes passed here. The
                                                                                        ' loop only has to leave the reader on the closing
                                                                                        ' connection tag, so the connections loop resumes
                                                                                        ' after it.
                                                                                        objXML.Read()

                                                                                    Loop Until objXML.Name = "connection"

                                                                                    ' Continue Do resumes the connections loop, so
                                                                                    ' "anything" connections never reach the remaining
                                                                                    ' checks below.
                                                                                    Continue Do
                                                                                End If


                                                                                ' Every connection with ref "gates" becomes a jump
                                                                                ' gate, with no highway lookup. It is keyed by its
                                                                                ' name attribute, so repeated names in one zone make
                                                                                ' Add throw.
                                                                                If cname = "gates" Then
                                                                                    'gates as whole conteiner
                                                                                    Dim name As String = objXML.GetAttribute("name")

                                                                                    Dim FoundGate As Boolean = False
                                                                                    Dim gate As New xr_universe_zone_gate
                                                                                    ' gate.Key follows the same count-based scheme as
                                                                                    ' highway gates, but the collection key used below
                                                                                    ' is the connection's name, so the two keys differ.
                                                                                    gate.Key = "gate_" & z.Gates.Count
                                                                                    ' Jump gates record no highway point, and the code
                                                                                    ' sets no Way for them; only the type, the key and
                                                                                    ' the position are filled.
                                                                                    gate.GateType = xr_universe_zone_gate.GateTypes.JumpGate
                                                                                    gate.WayType = xr_universe_zone_gate.WayTypes.JumpWay

                                                                                    ' The position search is the same as for highway
                                                                                    ' gates. A jump gate with no position element keeps
                                                                                    ' whatever Position the new gate started with.
                                                                                    Do
                                                                                        objXML.Read()

                                                                                        If objXML.IsStartElement = True Then
                                                                                            Select Case objXML.Name
                                                                                                Case "offset"

                                                                                                    objXML.Read()

                                                                                                    If objXML.IsStartElement = True Then
                                                                                                        Select Case objXML.Name
                                                                                                            Case "position"
                                                                                                                Dim gtpos As New xr_universe_position

                                                                                                                gtpos.X = Val(objXML.GetAttribute("x"))
                                                                                                                gtpos.Y = Val(objXML.GetAttribute("y"))
                                                                                                                gtpos.Z = Val(objXML.GetAttribute("z"))

                                                                                                                gate.Position = gtpos

                                                                                                        End Select
                                                                                                    End If

                                                                                            End Select
                                                                                        End If
                                                                                    Loop Until objXML.Name = "connection"

                                                                                    ' Jump gates are always added, unlike highway gates,
                                                                                    ' which need a matching highway point.
                                                                                    z.Gates.Add(gate, name)

                                                                                    Continue Do
                                                                                End If

                                                                                ' A station connection may hold offset, macro,
                                                                                ' identification and build children. Each is handled
                                                                                ' as it arrives, so their order decides what the
                                                                                ' station ends up with.
                                                                                If cname = "stations" Then
                                                                                    'stationpossition
                                                                                    Dim name As String = objXML.GetAttribute("name")
                                                                                    ' Both stay Nothing until their elements are read.
                                                                                    Dim npcstation As xr_universe_npc_station = Nothing
                                                                                    ' Both are declared per station connection, so a
                                                                                    ' position or station read for one connection never
                                                                                    ' carries into the next.
                                                                                    Dim pos As xr_universe_position = Nothing
                                                                                    ' The station loop reads up to the closing
                                                                                    ' connection tag. The station's own macro element is
                                                                                    ' named macro, not connection, so it does not end
                                                                                    ' the loop.
                                                                                    Do
                                                                                        objXML.Read()

                                                                                        If objXML.IsStartElement = True Then
                                                                                            Select Case objXML.Name
                                                                                                Case "offset"

                                                                                                    objXML.Read()

                                                                                                    If objXML.IsStartElement = True Then
                                                                                                        Select Case objXML.Name
                                                                                                            Case "position"
                                                                                                                pos = New xr_universe_position

                                                                                                                pos.X = Val(objXML.GetAttribute("x"))
                                                                                                                pos.Y = Val(objXML.GetAttribute("y"))
                                                                                                                pos.Z = Val(objXML.GetAttribute("z"))
                                                                                                        End Select
                                                                                                    End If

                                                                                                Case "macro"
                                                                                                    If objXML.IsStartElement Then
                                                                                                        ' A new one-entry collection is built for each macro
                                                                                                        ' element, holding only this station's ref.
                                                                                                        Dim coll As New Collection
                                                                                                        ' The macro ref is both item and key of a
                                                                                                        ' one-element collection passed to Get_IndexedFiles.
                                                                                                        ' If nothing comes back, or no station is read from
                                                                                                        ' it, the station loop goes on with npcstation still
                                                                                                        ' Nothing.
                                                                                                        Dim fn As String = objXML.GetAttribute("ref")
                                                                                                        objXML.GetAttribute("connection")
                                                                                                        coll.Add(fn, fn)
                                                                                                        Dim col1 As Collection = Get_IndexedFiles(coll, FilesDestination)
                                                                                                        ' Continue Do here restarts the station loop, not
                                                                                                        ' the connections loop, so the remaining children of
                                                                                                        ' this connection are still read.
                                                                                                        If IsNothing(col1) Then Continue Do

                                                                                                        ' Only the first entry returned is read; any further
                                                                                                        ' entries are ignored.
                                                                                                        npcstation = Read_NPC_Station(col1.Item(1))
                                                                                                        If IsNothing(npcstation) Then Continue Do

                                                                                                        ' Id is set from the macro ref whatever the station
                                                                                                        ' file gave, and this Id is what user.Station_New
                                                                                                        ' receives later.
                                                                                                        npcstation.Id = fn
                                                                                                        ' Connection takes the name attribute of the
                                                                                                        ' enclosing station connection, which was read when
                                                                                                        ' this branch began.
                                                                                                        npcstation.Connection = name

                                                                                                        ' The station keeps a reference to this position
                                                                                                        ' object. If the offset element comes after the
                                                                                                        ' macro, the position branch above creates a new
                                                                                                        ' object that never reaches the station, and the
                                                                                                        ' station keeps this default position.
                                                                                                        If IsNothing(pos) Then pos = New xr_universe_position
                                                                                                        npcstation.Position = pos

                                                                                                    End If
                                                                                                ' The identification and build elements must follow
                                                                                                ' a macro that produced a station, since npcstation
                                                                                                ' is used here without a check.
                                                                                                Case "identification"
                                                                                                    ' The owner is stored as read. A missing attribute
                                                                                                    ' gives Nothing, which is replaced by the
                                                                                                    ' placeholder after the loop.
                                                                                                    npcstation.Owner = objXML.GetAttribute("owner")
                                                                                                Case "build"

                                                                                                    ' This is the same reader under a second name, not a
                                                                                                    ' copy. Every Read here advances objXML, so the
                                                                                                    ' station loop resumes after the closing build tag.
                                                                                                    Dim objXMLPart As XmlTextReader = objXML
                                                                                                    ' user.Station_New is called with the station Id,
                                                                                                    ' and its result receives the stage flags set in the
                                                                                                    ' plan loop below.
                                                                                                    Dim station As user_station = user.Station_New(npcstation.Id)
                                                                                                    ' The zone is set on the station before any plan is
                                                                                                    ' read.
                                                                                                    station.Zone_For_NPC_Station = z
                                                                                                    ' The first stage of sequence A is always marked,
                                                                                                    ' whether or not any plan names it.
                                                                                                    station.Sequence("A").Stage(1).Used = True
                                                                                                    ' The plan loop ends at the closing build tag. Each
                                                                                                    ' plan start element marks stages, and every other
                                                                                                    ' node is ignored.
                                                                                                    Do
                                                                                                        objXMLPart.Read()

                                                                                                        If objXMLPart.IsStartElement And objXMLPart.Name = "plan" Then
                                                                                                            Dim seq As String = UCase(objXMLPart.GetAttribute("sequence"))
                                                                                                            ' CInt rounds a fractional text to the nearest even
                                                                                                            ' whole number, so "2.5" gives 2. A text that is not
                                                                                                            ' a number throws InvalidCastException, which the
                                                                                                            ' XmlException handlers do not catch.
                                                                                                            Dim stg As Integer = CInt(objXMLPart.GetAttribute("stage"))
                                                                                                            ' Stage 1 of sequence A is always marked as the
                                                                                                            ' base, so plan stages of A are shifted by one. For
                                                                                                            ' example, sequence "a" with stage 2 marks A item 3.
                                                                                                            ' Other sequences use the stage number as it is, and
                                                                                                            ' the letter is upper-cased so "a" and "A" match.
                                                                                                            If seq = "A" Then stg = stg + 1
                                                                                                            ' A Nothing result from Station_New leaves nothing
                                                                                                            ' to mark, here and again after the loop.
                                                                                                            If Not IsNothing(station) Then
                                                                                                                ' Indexing the station by the sequence letter goes
                                                                                                                ' through its default member, and a Nothing result
                                                                                                                ' skips this plan.
                                                                                                                Dim sequences As user_sequence = station(seq)
                                                                                                                If Not IsNothing(sequences) Then
                                                                                                                    ' The sequence is likewise indexed by the possibly
                                                                                                                    ' shifted stage number, and a Nothing result leaves
                                                                                                                    ' every stage of this sequence as it was.
                                                                                                                    Dim stages As user_stage = sequences(stg)
                                                                                                                    If Not IsNothing(stages) Then
                                                                                                                        stages.Used = True
                                                                                                                        ' A built stage implies all earlier stages of its
                                                                                                                        ' sequence. For example, sequence B with stage 3
                                                                                                                        ' marks items 3, 2 and 1, while stage 1 marks only
                                                                                                                        ' itself.
                                                                                                                        If stg > 1 Then
                                                                                                                            ' Counting down to 1 marks the plan's own stage
                                                                                                                            ' again, which does no harm. Flags only ever go from
                                                                                                                            ' unset to set here, so repeated or out-of-order
                                                                                                                            ' plans give the same result as the highest stage
                                                                                                                            ' per sequence.
                                                                                                                            For i2 As Integer = stg To 1 Step -1
                                                                                                                                ' This line reaches the stage through Sequence and
                                                                                                                                ' Stage rather than the default members used above,
                                                                                                                                ' and it indexes again for each item.
                                                                                                                                station.Sequence(seq).Stage(i2).Used = True
                                                                                                                            Next
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                    Loop Until objXMLPart.Name = "build"
                                                                                                    ' HasChanged is cleared only after every Used flag
                                                                                                    ' is written, and ForceInits then runs on the final
                                                                                                    ' stage set.
                                                                                                    If Not IsNothing(station) Then
                                                                                                        station.HasChanged = False
                                                                                                        ' The station is attached to npcstation only here,
                                                                                                        ' once the build element has been read. A station
                                                                                                        ' connection without a build element gets a station
                                                                                                        ' after the loop.
                                                                                                        npcstation.Station = station
                                                                                                        npcstation.Station.ForceInits()
                                                                                                    End If
                                                                                                    ' Setting the alias to Nothing neither closes nor
                                                                                                    ' moves the reader, since objXML still refers to it.
                                                                                                    objXMLPart = Nothing
                                                                                            End Select
                                                                                        End If
                                                                                    Loop Until objXML.Name = "connection"

                                                                                    ' A station with no build element gets a new station
                                                                                    ' with every stage of every sequence marked as used.
                                                                                    If npcstation Is Nothing Then Continue Do
                                                                                    ' This path runs when no build element attached a
                                                                                    ' station during the loop.
                                                                                    If npcstation.Station Is Nothing Then
                                                                                        ' Station_New is called with the same Id that the
                                                                                        ' build branch would have used.
                                                                                        npcstation.Station = user.Station_New(npcstation.Id)
                                                                                        ' The zone is set only when the new station has none
                                                                                        ' yet.
                                                                                        If npcstation.Station.Zone Is Nothing Then npcstation.Station.Zone_For_NPC_Station = z
                                                                                        ' The Nothing checks on Sequences and Stages let a
                                                                                        ' station with no sequences, or with sequences that
                                                                                        ' have no stages, pass without error.
                                                                                        If Not (npcstation.Station.Sequences Is Nothing) Then
                                                                                            For Each sequence As user_sequence In npcstation.Station.Sequences
                                                                                                If Not (sequence.Stages Is Nothing) Then
                                                                                                    For Each stage As user_stage In sequence.Stages
                                                                                                        stage.Used = True
                                                                                                    Next
                                                                                                End If
                                                                                            Next
                                                                                        End If

                                                                                        ' As in the build branch, HasChanged is cleared
                                                                                        ' after all flags are written and before ForceInits
                                                                                        ' runs.
                                                                                        npcstation.Station.HasChanged = False
                                                                                        npcstation.Station.ForceInits()
                                                                                    End If

                                                                                    ' This marker stands for an owner the station
                                                                                    ' connection did not set. The zone's identification
                                                                                    ' later replaces it, but only for stations already
                                                                                    ' in the list when properties is read.
                                                                                    If npcstation.Owner Is Nothing Then npcstation.Owner = "(*undefined*)"

                                                                                    ' Stations are added without a key, so repeated
                                                                                    ' stations are all kept.
                                                                                    z.NPC_Stations.Add(npcstation)

                                                                                    ' Continue Do resumes the connections loop after the
                                                                                    ' station connection's closing tag.
                                                                                    Continue Do
                                                                                End If

                                                                                ' Ships expect a fixed order: an offset holding the
                                                                                ' position, and straight after it the macro naming
                                                                                ' the ship file. The loop below stops at the
                                                                                ' offset's closing tag.
                                                                                If cname = "ships" Then
                                                                                    'ships
                                                                                    Dim name As String = objXML.GetAttribute("name")
                                                                                    ' One position object is created before reading and
                                                                                    ' filled in place. If the offset holds no position
                                                                                    ' element, the object keeps its initial values and
                                                                                    ' is still given to the ship.
                                                                                    Dim pos As New xr_universe_position


                                                                                    Do
                                                                                        objXML.Read()

                                                                                        If objXML.IsStartElement = True Then
                                                                                            Select Case objXML.Name
                                                                                                Case "offset"

                                                                                                    objXML.Read()

                                                                                                    If objXML.IsStartElement = True Then
                                                                                                        Select Case objXML.Name
                                                                                                            Case "position"
                                                                                                                pos.X = Val(objXML.GetAttribute("x"))
                                                                                                                pos.Y = Val(objXML.GetAttribute("y"))
                                                                                                                pos.Z = Val(objXML.GetAttribute("z"))
                                                                                                        End Select
                                                                                                    End If

                                                                                            End Select

                                                                                        End If
                                                                                    Loop Until objXML.Name = "offset"

                                                                                    ' A single Read moves from the closing offset tag to
                                                                                    ' the next element, which must be the macro. Its ref
                                                                                    ' is taken without checking the element's name.
                                                                                    objXML.Read()

                                                                                    Dim fn As String = objXML.GetAttribute("ref")
                                                                                    ' The initializer adds fn as both item and key.
                                                                                    ' Collection indexes start at 1, so (1) takes the
                                                                                    ' first returned entry.
                                                                                    Dim col1 As Collection = Get_IndexedFiles(New Collection From {{fn, fn}}, FilesDestination)
                                                                                    ' Continue Do here resumes the connections loop,
                                                                                    ' which reads the rest of this connection without
                                                                                    ' acting on it, so a ship whose file is not found is
                                                                                    ' dropped.
                                                                                    If IsNothing(col1) Then Continue Do
                                                                                    ' col1(1) takes the first entry, just as Item(1)
                                                                                    ' does in the station branch.
                                                                                    Dim secr_ship As xr_universe_secret_ship = Read_Secret_Ship(col1(1))
                                                                                    If IsNothing(secr_ship) Then Continue Do
                                                                                    ' The ship takes the position read before its macro.
                                                                                    secr_ship.Position = pos

                                                                                    ' The owner loop reads from the macro up to the
                                                                                    ' closing connection tag, so the last identification
                                                                                    ' element found sets the owner.
                                                                                    Do
                                                                                        objXML.Read()

                                                                                        If objXML.IsStartElement Then
                                                                                            Select Case objXML.Name
                                                                                                Case "identification"
                                                                                                    secr_ship.Owner = objXML.GetAttribute("owner")
                                                                                            End Select
                                                                                        End If

                                                                                    Loop Until objXML.Name = "connection"


                                                                                    ' Ships are added without a key, and the owner stays
                                                                                    ' unset when no identification follows the macro.
                                                                                    z.Connections.Add(secr_ship)

                                                                                    ' Continue Do resumes the connections loop after the
                                                                                    ' ship connection's closing tag.
                                                                                    Continue Do
                                                                                End If

                                                                                If cname = "drops" Then
                                                                                    'drops
                                                                                    Dim name As String = objXML.GetAttribute("name")
                                                                                    ' As for ships, a single position object is filled
                                                                                    ' in place and keeps its initial values when no
                                                                                    ' position element is found.
                                                                                    Dim pos As New xr_universe_position

                                                                                    Do
                                                                                        objXML.Read()

                                                                                        If objXML.IsStartElement = True Then
                                                                                            Select Case objXML.Name
                                                                                                Case "offset"

                                                                                                    objXML.Read()

                                                                                                    If objXML.IsStartElement = True Then
                                                                                                        Select Case objXML.Name
                                                                                                            Case "position"
                                                                                                                pos.X = Val(objXML.GetAttribute("x"))
                                                                                                                pos.Y = Val(objXML.GetAttribute("y"))
                                                                                                                pos.Z = Val(objXML.GetAttribute("z"))
                                                                                                        End Select
                                                                                                    End If

                                                                                            End Select

                                                                                        End If
                                                                                    Loop Until objXML.Name = "offset"

                                                                                    ' Drops follow the same element order as ships. The
                                                                                    ' rest of this connection is left to the connections
                                                                                    ' loop, so no owner is read for drops.
                                                                                    objXML.Read()

                                                                                    Dim fn As String = objXML.GetAttribute("ref")
                                                                                    Dim col1 As Collection = Get_IndexedFiles(New Collection From {{fn, fn}}, FilesDestination)
                                                                                    If IsNothing(col1) Then Continue Do
                                                                                    ' Read_Drops receives only the first returned entry,
                                                                                    ' as for ships.
                                                                                    Dim drops As xr_universe_drops = Read_Drops(col1(1))
                                                                                    ' A drop whose file is not found or not read is
                                                                                    ' skipped, and the connections loop reads the rest
                                                                                    ' of its connection.
                                                                                    If IsNothing(drops) Then Continue Do
                                                                                    drops.Position = pos

                                                                                    ' Drops are added to Connections without a key, next
                                                                                    ' to ships and asteroids.
                                                                                    z.Connections.Add(drops)

                                                                                    Continue Do
                                                                                End If

                                                                                ' Asteroids need no file lookup. Only the
                                                                                ' connection's own name and its offset position are
                                                                                ' used.
                                                                                If cname = "asteroids" Then
                                                                                    'Asteroids
                                                                                    Dim name As String = objXML.GetAttribute("name")
                                                                                    Dim pos As New xr_universe_position

                                                                                    ' This loop reads up to the closing connection tag,
                                                                                    ' so any macro or other child of an asteroid
                                                                                    ' connection is passed over.
                                                                                    Do
                                                                                        objXML.Read()

                                                                                        If objXML.IsStartElement = True Then
                                                                                            Select Case objXML.Name
                                                                                                Case "offset"

                                                                                                    objXML.Read()

                                                                                                    If objXML.IsStartElement = True Then
                                                                                                        Select Case objXML.Name
                                                                                                            Case "position"
                                                                                                                pos.X = Val(objXML.GetAttribute("x"))
                                                                                                                pos.Y = Val(objXML.GetAttribute("y"))
                                                                                                                pos.Z = Val(objXML.GetAttribute("z"))
                                                                                                        End Select
                                                                                                    End If

                                                                                            End Select

                                                                                        End If
                                                                                    Loop Until objXML.Name = "connection"

                                                                                    ' The asteroid object is created after the loop, so
                                                                                    ' the position object is attached whether or not a
                                                                                    ' position was read.
                                                                                    Dim ast As New xr_universe_asteroid
                                                                                    ' Asteroids take their Id from the connection's name
                                                                                    ' attribute, not from a macro.
                                                                                    ast.Id = name
                                                                                    ast.Position = pos

                                                                                    ' Asteroids are added without a key, so asteroids
                                                                                    ' with the same name are all kept.
                                                                                    z.Connections.Add(ast)

                                                                                    Continue Do
                                                                                End If

                                                                        End Select
                                                                    End If
                                                                Loop Until objXML.Name = "connections"

                                                            Case "properties"

                                                                If IsNothing(z) = False Then
                                                                    ' The loop ends at the closing properties tag, and
                                                                    ' the identification and area elements may come in
                                                                    ' either order.
                                                                    Do
                                                                        objXML.Read()

                                                                        If objXML.IsStartElement = True Then
                                                                            Select Case objXML.Name
                                                                                Case "identification"
                                                                                    ' Name, description and owner are stored as read; a
                                                                                    ' missing attribute gives Nothing.
                                                                                    z.Name = objXML.GetAttribute("name")
                                                                                    z.Description = objXML.GetAttribute("description")
                                                                                    z.Owner = objXML.GetAttribute("owner")

                                                                                    ' Only stations read before this point are updated.
                                                                                    ' This relies on connections coming before
                                                                                    ' properties inside the zone macro; stations added
                                                                                    ' afterwards keep "(*undefined*)".
                                                                                    If Not (z.NPC_Stations Is Nothing) Then
                                                                                        ' Only stations whose owner is still the placeholder
                                                                                        ' take the zone's owner. Owners set by a station's
                                                                                        ' own identification element are kept.
                                                                                        For Each npcs As xr_universe_npc_station In z.NPC_Stations
                                                                                            ' If the zone's identification element has no owner
                                                                                            ' attribute, the placeholder is replaced by Nothing.
                                                                                            If npcs.Owner = "(*undefined*)" Then npcs.Owner = z.Owner
                                                                                        Next
                                                                                    End If
                                                                                Case "area"
                                                                                    ' Val reads the dot as the decimal separator;
                                                                                    ' for example, "0.35" gives 0.35.
                                                                                    z.Sunlight = Val(objXML.GetAttribute("sunlight"))
                                                                                    ' A zero value falls back to the sector's sunlight,
                                                                                    ' and then to the cluster's.
                                                                                    If z.Sunlight = 0 Then
                                                                                        ' Val also gives 0 for a missing or unreadable
                                                                                        ' attribute, so those cases fall back too. For
                                                                                        ' example, sunlight="abc" in a sector with sunlight
                                                                                        ' 0.8 gives 0.8.
                                                                                        z.Sunlight = z.Sector.Sunlight


                                                                                        If z.Sunlight = 0 Then
                                                                                            ' Only a sector value of exactly 0 leads on to the
                                                                                            ' cluster value. If the cluster's value is also 0,
                                                                                            ' the zone keeps 0.
                                                                                            z.Sunlight = z.Sector.Cluster.Sunlight
                                                                                        End If

                                                                                    End If


                                                                            End Select
                                                                        End If

                                                                    Loop Until objXML.Name = "properties"

                                                                End If

                                                        End Select

                                                    End If
                                                Loop Until objXML.Name = "macro"


                                            Else
                                                ' The main loop resumes with the reader on the
                                                ' element that followed the macro, and later passes
                                                ' read through the zone's remaining children.
                                                Continue Do
                                            End If
                                        End If

                                End Select

                        End Select

                End Select
            End If

        Loop
        Catch ex As XmlException
            ' This handler catches a malformed document detected by any of the nested Reads, with
            ' the same message and outcome as the handler inside the loop.
            MsgBox(Localize.Text("[1001,301]: ") & vbLf & ex.Message, MsgBoxStyle.Critical)
            ' As on the other error path, only the module field is cleared. The zones filled so
            ' far belong to the galaxy object that is dropped here.
            StandartGalaxy = Nothing
            Return False
        Finally
            ' Close runs on every path out of the Try: normal completion, both Return statements,
            ' and exceptions of other types.
            objXML.Close()
        End Try

        ' True means the file was read to its end, not that any zone was found. Zone macros with
        ' no match in the galaxy are skipped without a message.
        Return True
    End Function

#End Region


End Module
