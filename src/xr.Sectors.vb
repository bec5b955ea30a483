' Fills in the sectors of the already loaded standard galaxy from an XML macro file, reading it
' once from start to end with an XmlTextReader. Each sector macro is matched by name to a sector
' found through the galaxy's clusters. Its component ref, zones, zone highways and properties are
' then copied onto that sector. Gate zones are not added as zones; instead, the matching entry or
' exit point of a cluster's sector highway gets the zone's position. The galaxy, with its
' clusters, sectors and sector highways, must be loaded before this runs, and any XmlException
' clears StandartGalaxy and returns False.
Imports System.Xml

Partial Module xr

    ''' <summary>
    ''' Returns True once the whole file has been read, and False when the file is missing or the
    ''' XML is malformed. Nested elements are consumed by inner Do loops. Each loop stops when the
    ''' reader reaches a node with the same name as the element it started in, which is that
    ''' element's closing tag because the start tag was read before the loop began.
    ''' </summary>
    Private Function Read_Sectors(FilePath As String) As Boolean
        ' STG is taken from StandartGalaxy once, and every lookup below works on that galaxy. CST
        ' and SCT are reused across macros and loops, and SCT holds the sector of the current
        ' macro while its children are read.
        Dim xtr As XmlTextReader = Nothing, _
            STG As xr_universe_galaxy = StandartGalaxy, _
            CST As xr_universe_cluster = Nothing, _
            SCT As xr_universe_sector = Nothing

        ' A missing file only shows a warning; StandartGalaxy is left as it was, unlike on the XML
        ' error paths.
        If IO.File.Exists(FilePath) = False Then
            MsgBox(Localize.Text("[1001,302]: ") & vbLf & FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return False
        End If

        xtr = New XmlTextReader(FilePath)
        ' With whitespace handling off, blank text between tags never becomes a node of its own,
        ' so the name tests in the loops below are not interrupted by it.
        xtr.WhitespaceHandling = WhitespaceHandling.None

        ' At this level only start elements named macro are acted on; every other node is read and
        ' passed over.
        Do Until xtr.EOF = True
            Try
                ' Read has its own handler, so a malformed file reports the parser's message,
                ' closes the reader and clears StandartGalaxy, even though sectors read earlier
                ' have already been changed.
                xtr.Read()
            Catch ex As XmlException
                MsgBox(Localize.Text("[1001,301]: ") & vbLf & ex.Message, MsgBoxStyle.Critical)
                xtr.Close()
                StandartGalaxy = Nothing
                Return False
            End Try

            Try
            If xtr.IsStartElement() = True Then
                Select Case xtr.Name
                    Case "macro"
                        ' Macros of any other class are passed over by the outer loop, together
                        ' with their children.
                        If xtr.GetAttribute("class") = "sector" Then
                            ' CheckEd is set by the search, but only SCT decides whether the
                            ' macro's children are read.
                            Dim CheckEd As Boolean = False, MacroRef As String = xtr.GetAttribute("name")

                            ' Each cluster is asked for the sector id in turn, and the search
                            ' stops at the first one that returns a sector.
                            For Each CST In STG.Clusters
                                SCT = CST.GetSectorById(MacroRef)
                                If IsNothing(SCT) = False Then
                                    CheckEd = True
                                    Exit For
                                End If
                            Next

                            ' With no matching sector, the macro's children are left to the outer
                            ' loop, which reacts only to further sector macros.
                            If IsNothing(SCT) = False Then
                                ' Reads the sector macro's children up to its closing macro tag.
                                ' Child elements that contain macro tags of their own are read to
                                ' their end inside the inner loops, so those tags do not end this
                                ' loop early.
                                Do
                                    xtr.Read()
                                    If xtr.IsStartElement() = True Then
                                        Select Case xtr.Name
                                            Case "component"
                                                SCT.Ref = xtr.GetAttribute("ref")
                                            Case "connections"
                                                ' Runs until the closing connections tag.
                                                ' Connections whose ref is zones or zonehighways are
                                                ' read to their end by the branches below; the
                                                ' children of any other connection are simply read
                                                ' past here.
                                                Do
                                                    xtr.Read()

                                                    If xtr.IsStartElement() = True Then
                                                        If xtr.Name = "connection" Then
                                                            Dim ConKey As String = xtr.GetAttribute("name"), ConRef As String = xtr.GetAttribute("ref")

                                                            ' Only the refs zones and zonehighways are handled;
                                                            ' a connection with any other ref adds nothing to
                                                            ' the sector.
                                                            Select Case ConRef
                                                                Case "zones"
                                                                    ' InStr returns the 1-based position of the text, or
                                                                    ' 0, and a nonzero position counts as True. A name
                                                                    ' such as Zone001_GateZone gives position 9 and
                                                                    ' takes this branch.
                                                                    If InStr(ConKey, "GateZone") Then
                                                                        'КОСТЫЛЬ
                                                                        'Перехраняется только позиция гейт-зоны

                                                                        'Находим его HighWay
                                                                        Dim ZONE As xr_universe_sechighway_point = Nothing

                                                                        ' The search covers the sector highways of every
                                                                        ' cluster, not just the one holding this sector. It
                                                                        ' checks each highway's entry point before its exit
                                                                        ' point, and the first key equal to the connection
                                                                        ' name wins.
                                                                        CheckEd = False
                                                                        For Each CST In STG.Clusters
                                                                            For Each THWY As xr_universe_sechighway In CST.SecHighWays
                                                                                If THWY.EntryPoint.Key = ConKey Then
                                                                                    ZONE = THWY.EntryPoint
                                                                                    CheckEd = True
                                                                                    Exit For
                                                                                End If
                                                                                If THWY.ExitPoint.Key = ConKey Then
                                                                                    ZONE = THWY.ExitPoint
                                                                                    CheckEd = True
                                                                                    Exit For
                                                                                End If
                                                                            Next
                                                                            ' The Exit For above only leaves the highway loop,
                                                                            ' so CheckEd is needed to stop the cluster loop as
                                                                            ' well.
                                                                            If CheckEd = True Then Exit For
                                                                        Next


                                                                        ' A gate zone is never added to SCT.Zones; its only
                                                                        ' effect is the position stored on the matching
                                                                        ' highway point. With no match, its children are
                                                                        ' left to the connections loop.
                                                                        If IsNothing(ZONE) = False Then
                                                                            ' Reads the gate zone connection up to its closing
                                                                            ' connection tag, taking only the position inside
                                                                            ' offset.
                                                                            Do
                                                                                xtr.Read()

                                                                                If xtr.IsStartElement = True Then
                                                                                    Select Case xtr.Name
                                                                                        Case "offset"
                                                                                            ' Loop While stops at the closing offset tag, so a
                                                                                            ' position element is picked up only while the
                                                                                            ' reader is inside offset.
                                                                                            Do
                                                                                                xtr.Read()

                                                                                                Select Case xtr.Name
                                                                                                    Case "position"
                                                                                                        Dim POSITION As New xr_universe_position

                                                                                                        ' Val reads the leading number of each attribute
                                                                                                        ' with a period as the decimal point, whatever the
                                                                                                        ' culture, so "1.5e3" gives 1500 and a value that
                                                                                                        ' does not start with a number gives 0.
                                                                                                        POSITION.X = Val(xtr.GetAttribute("x"))
                                                                                                        POSITION.Y = Val(xtr.GetAttribute("y"))
                                                                                                        POSITION.Z = Val(xtr.GetAttribute("z"))

                                                                                                        ZONE.ZonePosition = POSITION
                                                                                                End Select
                                                                                            Loop While xtr.Name <> "offset"
                                                                                    End Select
                                                                                End If
                                                                            Loop Until xtr.Name = "connection"
                                                                        End If
                                                                    Else
                                                                        ' An ordinary zone is built from the connection. Its
                                                                        ' name becomes the key and the position inside
                                                                        ' offset becomes its position. The macro child gives
                                                                        ' its id and, when its connection attribute is
                                                                        ' sector, the link back to SCT.
                                                                        Dim NZone As New XRB.xr_universe_zone With {.Key = ConKey}

                                                                        Do
                                                                            xtr.Read()

                                                                            If xtr.IsStartElement = True Then
                                                                                Select Case xtr.Name
                                                                                    Case "offset"
                                                                                        Do
                                                                                            xtr.Read()

                                                                                            Select Case xtr.Name
                                                                                                Case "position"
                                                                                                    Dim POSITION As New xr_universe_position

                                                                                                    POSITION.X = Val(xtr.GetAttribute("x"))
                                                                                                    POSITION.Y = Val(xtr.GetAttribute("y"))
                                                                                                    POSITION.Z = Val(xtr.GetAttribute("z"))

                                                                                                    NZone.Position = POSITION
                                                                                            End Select
                                                                                        Loop While xtr.Name <> "offset"
                                                                                    Case "macro"
                                                                                        NZone.Id = xtr.GetAttribute("ref")

                                                                                        If xtr.GetAttribute("connection") = "sector" Then
                                                                                            NZone.Sector = SCT
                                                                                        End If
                                                                                End Select
                                                                            End If
                                                                        Loop Until xtr.Name = "connection"

                                                                        ' The zone is stored under its connection name as
                                                                        ' key, once the reader has reached the closing
                                                                        ' connection tag.
                                                                        SCT.Zones.Add(NZone, NZone.Key)
                                                                        ' Continue Do goes to the end test of the
                                                                        ' connections loop, which is where control would
                                                                        ' arrive anyway after this branch.
                                                                        Continue Do
                                                                    End If

                                                                ' A zone highway connection becomes a new highway
                                                                ' keyed by its connection name. Besides offset and
                                                                ' macro, it can carry nested connections that name
                                                                ' its entry and exit points.
                                                                Case "zonehighways"
                                                                    'Переход на перехраняемый объект Highway
                                                                    Dim NHighWay As New xr_universe_highway With {.Key = ConKey}

                                                                    Do
                                                                        xtr.Read()

                                                                        If xtr.IsStartElement = True Then
                                                                            Select Case xtr.Name
                                                                                Case "offset"
                                                                                    Do
                                                                                        xtr.Read()

                                                                                        Select Case xtr.Name
                                                                                            Case "position"
                                                                                                Dim POSITION As New xr_universe_position

                                                                                                POSITION.X = Val(xtr.GetAttribute("x"))
                                                                                                POSITION.Y = Val(xtr.GetAttribute("y"))
                                                                                                POSITION.Z = Val(xtr.GetAttribute("z"))

                                                                                                NHighWay.Position = POSITION
                                                                                        End Select
                                                                                    Loop While xtr.Name <> "offset"
                                                                                Case "macro"
                                                                                    NHighWay.Id = xtr.GetAttribute("ref")

                                                                                    If xtr.GetAttribute("connection") = "sector" Then
                                                                                        NHighWay.Sector = SCT
                                                                                    End If

                                                                                    ' An empty macro element has no closing tag, so
                                                                                    ' reading on until a node named macro would run past
                                                                                    ' this connection into later elements. This check
                                                                                    ' limits the loop to macros that have children.
                                                                                    If xtr.IsEmptyElement = False Then
                                                                                        Do
                                                                                            xtr.Read()

                                                                                            If xtr.IsStartElement() = True Then
                                                                                                If xtr.Name = "connections" Then
                                                                                                    ' Each nested connection becomes a highway point
                                                                                                    ' whose Ref names its role; its macro child supplies
                                                                                                    ' Id from the connection attribute and Path from
                                                                                                    ' path.
                                                                                                    Do
                                                                                                        xtr.Read()

                                                                                                        If xtr.IsStartElement = True Then
                                                                                                            If xtr.Name = "connection" Then
                                                                                                                Dim HwConRef As String = xtr.GetAttribute("ref"), _
                                                                                                                    XEP As New xr_universe_highway_point With {.Ref = HwConRef}

                                                                                                                Do
                                                                                                                    xtr.Read()

                                                                                                                    If xtr.IsStartElement = True Then
                                                                                                                        If xtr.Name = "macro" Then
                                                                                                                            XEP.Id = xtr.GetAttribute("connection")
                                                                                                                            XEP.Path = xtr.GetAttribute("path")
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                Loop Until xtr.Name = "connection"
                                                                                                                ' Only the refs exitpoint and entrypoint are kept. A
                                                                                                                ' point with any other ref is dropped, and a later
                                                                                                                ' point with the same ref replaces an earlier one.
                                                                                                                If XEP.Ref = "exitpoint" Then
                                                                                                                    NHighWay.ExitPoint = XEP
                                                                                                                ElseIf XEP.Ref = "entrypoint" Then
                                                                                                                    NHighWay.EntryPoint = XEP
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                    Loop Until xtr.Name = "connections"
                                                                                                End If
                                                                                            End If
                                                                                        Loop Until xtr.Name = "macro"
                                                                                    End If
                                                                            End Select
                                                                        End If
                                                                    Loop Until xtr.Name = "connection"

                                                                    ' The highway is added once the reader has passed
                                                                    ' the closing connection tag, keyed by the
                                                                    ' connection name like the zones.
                                                                    SCT.HighWays.Add(NHighWay, NHighWay.Key)
                                                            End Select
                                                        End If
                                                    End If
                                                Loop Until xtr.Name = "connections"
                                            ' Fills the sector's identification, sunlight and map
                                            ' short name, reading until the closing properties
                                            ' tag.
                                            Case "properties"
                                                Do
                                                    xtr.Read()

                                                    If xtr.IsStartElement = True Then
                                                        Select Case xtr.Name
                                                            Case "identification"
                                                                SCT.Name = xtr.GetAttribute("name")
                                                                SCT.Description = xtr.GetAttribute("description")
                                                                SCT.Owner = xtr.GetAttribute("owner")
                                                            Case "area"
                                                                ' Sunlight goes through Val and then CSng, so a
                                                                ' non-numeric value becomes 0.
                                                                SCT.Sunlight = CSng(Val(xtr.GetAttribute("sunlight")))
                                                            Case "map"
                                                                ' GetAttribute returns Nothing for an absent
                                                                ' attribute, so ShortName keeps its previous value
                                                                ' unless shortvariation is present.
                                                                If IsNothing(xtr.GetAttribute("shortvariation")) = False Then SCT.ShortName = xtr.GetAttribute("shortvariation")
                                                        End Select
                                                    End If
                                                Loop Until xtr.Name = "properties"
                                        End Select
                                    End If
                                Loop Until xtr.Name = "macro"
                            End If
                        End If
                End Select
            End If
            Catch ex As XmlException
                ' An error inside a sector macro is handled the same way as one in the outer read.
                MsgBox(Localize.Text("[1001,301]: ") & vbLf & ex.Message, MsgBoxStyle.Critical)
                xtr.Close()
                ' Sectors filled before the error keep the values written so far, but
                ' StandartGalaxy no longer refers to that galaxy.
                StandartGalaxy = Nothing
                Return False
            End Try
        Loop

        ' Reaching EOF means every sector macro in the file that matched a sector has been
        ' applied.
        xtr.Close()
        Return True
    End Function

End Module
