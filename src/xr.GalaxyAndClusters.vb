' Loads a galaxy and its clusters from XML macro files into the shared StandartGalaxy object.
' Read_Galaxy parses a galaxy macro file, or a diff file that adds to an existing galaxy, and
' stores the galaxy's id, component ref and name. It passes each connection element to
' Read_Galaxy_Connection, which adds either a cluster entry or a jumpway to the galaxy's keyed
' collections. Read_Clusters runs after that: it looks up each cluster macro by name among the
' clusters the galaxy already holds and adds sectors, highways, regions and properties to it. All
' three walk a forward-only XmlTextReader by hand, so each nested loop ends by testing the name of
' the node the reader stops on.
Imports System.IO
Imports System.Xml

'===========================================================================================================
' Module: xr 
'===========================================================================================================
Partial Module xr

#Region "Public Declarations"

    '=======================================================================================================
    ' Variable declarations --> OPTIONS
    '=======================================================================================================

#End Region

#Region "Methods"

    '=======================================================================================================
    ' Function 'Read_Galaxy'
    ' Used to read galaxy macros and fill CustomGalaxy object
    '=======================================================================================================
    Private Function Read_Galaxy(ByVal filePath As String) As Boolean
        ' node_ records which root was recognised ("macros" or "diff"); it stays Nothing for any
        ' other root, and then the macro-reading block below is bypassed.
        Dim textReader As XmlTextReader = Nothing
        Dim node_ As String = Nothing
        Dim name_ As String = ""
        Dim class_ As String = ""

        ' A missing file is reported to the user and gives False before any reader is opened, so
        ' the Close calls below never see an unopened reader.
        If File.Exists(filePath) = False Then
            MsgBox(Localize.Text("[1001,302]: ") & vbLf & filePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return False
        End If

        textReader = New XmlTextReader(filePath)
        ' Dropping whitespace nodes means every Read lands on an element, end element or text,
        ' which the name-based loop exits below depend on.
        textReader.WhitespaceHandling = WhitespaceHandling.None

        Try

            With textReader
                ' MoveToContent positions the reader on the root element, so the first pass of the
                ' While loop examines the document root.
                .MoveToContent()

                While (.EOF = False)

                    If (.IsStartElement()) Then

                        Select Case (.Name)
                            ' A macros root starts a new galaxy only if none exists yet, so
                            ' calling this again on a second macros file fills the same shared
                            ' object.
                            Case "macros"
                                ' define standart galaxy
                                If StandartGalaxy Is Nothing Then
                                    StandartGalaxy = New xr_universe_galaxy()
                                    StandartGalaxy.IsStandartGalaxy = True
                                End If
                                node_ = "macros"
                                .Read()
                            ' A diff root is applied only on top of an already loaded galaxy; with
                            ' no galaxy its content is skipped, and if the file then reaches EOF
                            ' the function returns True without changing anything.
                            Case "diff"
                                If Not StandartGalaxy Is Nothing Then
                                    node_ = "diff"
                                    .Read()
                                Else
                                    If Not .IsEmptyElement Then
                                        .Skip()
                                        Continue While
                                    End If
                                End If
                            ' An unknown non-empty root is skipped to the end of the document, and
                            ' Continue While goes straight to the EOF test, so the function ends
                            ' with True.
                            Case Else
                                If Not .IsEmptyElement Then
                                    .Skip()
                                    Continue While
                                End If
                        End Select


                        '--- check standart galaxy
                        If StandartGalaxy Is Nothing Then
                            ' Reached for an empty or unknown root when no galaxy exists yet, and
                            ' for a diff root with no galaxy if its element is empty.
                            .Close()
                            Return False
                        End If


                        '--- continue reading galaxy macros
                        If Not node_ Is Nothing Then

                            ' Read descends into children, so this one loop visits every
                            ' descendant of the root in document order; it ends on the root's end
                            ' tag, whose name equals node_.
                            Do

                                If .IsStartElement Then

                                    Select Case .Name
                                        Case "macro"
                                            name_ = .GetAttribute("name")
                                            class_ = .GetAttribute("class")

                                            ' Only a macro with class "galaxy" is accepted; its
                                            ' name becomes the galaxy Id that the diff "add"
                                            ' selectors below are matched against.
                                            If class_ = "galaxy" Then

                                                StandartGalaxy.Id = name_

                                            Else
                                                ' Any other class aborts the load and clears the
                                                ' shared galaxy, so a following Read_Clusters finds
                                                ' no galaxy and adds nothing.
                                                MsgBox(Localize.Text("[1001,304]: ") & vbCrLf & "name=" & name_ & vbCrLf & "class=" & class_, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
                                                StandartGalaxy = Nothing
                                                .Close()
                                                Return False
                                            End If

                                        Case "component"
                                            ' The component ref is taken from the component
                                            ' element's own attribute; its children, if any, are
                                            ' visited by the following Reads and fall to Case
                                            ' Else.
                                            StandartGalaxy.Ref = .GetAttribute("ref")

                                        Case "properties"
                                            ' Steps inside properties; the inner loop ends on the
                                            ' properties end tag, and the Read at the bottom of
                                            ' the outer loop then moves past it.
                                            .Read()
                                            Do
                                                If .IsStartElement Then

                                                    Select Case .Name
                                                        Case "identification"
                                                            StandartGalaxy.Name = .GetAttribute("name")

                                                        Case Else
                                                            If Not .IsEmptyElement Then
                                                                .Skip()
                                                                ' Continue Do jumps to the Loop Until test, so the
                                                                ' sibling reached by Skip is checked for the end tag
                                                                ' without an extra Read.
                                                                Continue Do
                                                            End If
                                                    End Select
                                                End If
                                                ' The identification element is left with this Read,
                                                ' which also moves into any children it has; those
                                                ' fall to Case Else.
                                                .Read()
                                            Loop Until .Name = "properties"

                                        Case "connections"
                                            .Read()
                                            Do
                                                If .IsStartElement Then

                                                    Select Case .Name
                                                        Case "connection"
                                                            ' Read_Galaxy_Connection leaves the reader on the
                                                            ' connection end tag, and the Read below then moves
                                                            ' on to the next sibling; its Boolean result is not
                                                            ' checked here.
                                                            Read_Galaxy_Connection(textReader, StandartGalaxy)
                                                        Case Else
                                                            If Not .IsEmptyElement Then
                                                                .Skip()
                                                                Continue Do
                                                            End If
                                                    End Select

                                                End If
                                                .Read()
                                            Loop Until .Name = "connections"

                                        Case "add"
                                            ' InStr returns the 1-based position of the Id inside
                                            ' the selector, and any nonzero value counts as True;
                                            ' with Id "g1" and sel
                                            ' "/macros/macro[@name='g1']/connections" it returns
                                            ' 22, so the added connections are merged into this
                                            ' galaxy.
                                            If InStr(.GetAttribute("sel"), StandartGalaxy.Id) Then
                                                .Read()
                                                Do
                                                    If .IsStartElement Then

                                                        Select Case .Name
                                                            Case "connection"
                                                                Read_Galaxy_Connection(textReader, StandartGalaxy)

                                                            Case Else
                                                                If Not .IsEmptyElement Then
                                                                    .Skip()
                                                                    Continue Do
                                                                End If
                                                        End Select
                                                    End If
                                                    .Read()
                                                Loop Until .Name = "add"

                                            Else
                                                ' An add element whose selector does not contain the
                                                ' galaxy Id is skipped whole.
                                                If Not .IsEmptyElement Then
                                                    .Skip()
                                                    Continue Do
                                                End If
                                            End If

                                        Case Else
                                            If Not .IsEmptyElement Then
                                                .Skip()
                                                Continue Do
                                            End If

                                    End Select

                                Else
                                    ' A non-start node named like the root is its end tag, which
                                    ' ends the walk.
                                    If .Name = node_ Then Exit Do
                                End If

                                .Read()
                            Loop Until .Name = node_

                            ' Only the first recognised root is processed; the outer While exists
                            ' to reach that root.
                            Exit While

                        End If

                    Else
                        ' At this level the reader is expected to sit on an element; any other
                        ' node type reaches Stop, which breaks into the debugger.
                        Stop
                    End If

                    ' Advances past an empty unrecognised element that was not skipped, then the
                    ' EOF test decides whether to continue.
                    .Read()
                End While
            End With

        Catch except As Exception
            ' Any exception while parsing closes the reader and yields False; whatever was stored
            ' in StandartGalaxy before the failure is kept.
            If (textReader Is Nothing) = False Then
                textReader.Close()
            End If

            Return False
        End Try

        If (textReader Is Nothing) = False Then
            textReader.Close()
        End If

        Return True
    End Function

    '=======================================================================================================
    ' Function 'Read_Galaxy_Connection'
    ' Used to read single connection in galaxy macro
    '=======================================================================================================
    Private Function Read_Galaxy_Connection(ByVal reader As XmlTextReader, ByVal galaxy As xr_universe_galaxy) As Boolean
        ' Expects the reader on a connection start element and leaves it on that connection's end
        ' tag. The ref attribute decides whether a cluster entry or a jumpway is created.
        Dim name_ As String
        Dim ref_ As String

        Dim connection_ As String

        Try

            With reader

                ' The connection name becomes the collection key for a cluster or the base of the
                ' key for a jumpway.
                name_ = .GetAttribute("name")

                ref_ = .GetAttribute("ref")
                Select Case ref_
                    Case "clusters"
                        ' A cluster entry holds only the key, offset position, macro id and
                        ' back-link to the galaxy; the cluster's own contents are filled later by
                        ' Read_Clusters.
                        Dim cluster_ As New xr_universe_cluster

                        cluster_.Key = name_

                        ' Read comes first in each pass, so the connection start element itself is
                        ' never reexamined; the loop stops on the first node named connection,
                        ' which is the end tag.
                        Do
                            Dim node_ As String
                            Dim childnode_ As String

                            .Read()

                            If .IsStartElement Then
                                node_ = .Name
                                Select Case node_
                                    ' Only an offset whose first child is a position element sets
                                    ' the position; otherwise the cluster keeps its default
                                    ' Position.
                                    Case "offset"
                                        .Read()
                                        If .IsStartElement Then
                                            childnode_ = .Name
                                            If childnode_ = "position" Then
                                                Dim position_ As New xr_universe_position

                                                ' Val takes the leading number of the text and
                                                ' always uses a period as decimal separator, so
                                                ' "1.5e3" gives 1500 whatever the current culture.
                                                position_.X = Val(reader.GetAttribute("x"))
                                                position_.Y = Val(reader.GetAttribute("y"))
                                                position_.Z = Val(reader.GetAttribute("z"))

                                                cluster_.Position = position_
                                            End If
                                        End If

                                    ' The macro ref is the cluster Id that Read_Clusters later
                                    ' matches against cluster macro names via GetClusterById.
                                    Case "macro"
                                        cluster_.Id = .GetAttribute("ref")
                                        connection_ = .GetAttribute("connection")
                                        If connection_ = "galaxy" Then
                                            cluster_.Galaxy = galaxy
                                        End If
                                End Select
                            End If
                        Loop Until .Name = "connection"

                        ' Keyed by connection name. Any exception thrown here or during reading is
                        ' caught below and turned into False, which Read_Galaxy does not check.
                        galaxy.Clusters.Add(cluster_, name_)

                    Case "destination" '--- jumpways
                        Dim id_ As String
                        ' Each jumpway gets a unique key from the connection name plus a running
                        ' number: named "jw" with 2 jumpways already stored, the key is "jw_3".
                        id_ = name_ & "_" & (galaxy.JumpWays.Count() + 1)

                        Dim jumpway_ As New xr_universe_jumpway
                        jumpway_.Id = name_
                        jumpway_.Key = id_
                        jumpway_.Galaxy = galaxy

                        Dim path_ As String
                        path_ = .GetAttribute("path")

                        Dim galaxy_destination_ As New xr_universe_jumpway_destination
                        galaxy_destination_.Path = path_
                        ' The connection's own path is always the first destination, so a
                        ' connection with one nested macro path "b" and its own path "a" yields
                        ' destinations a then b.
                        jumpway_.Destinations.Add(galaxy_destination_)

                        ' Every macro element inside the connection adds one further destination,
                        ' in document order, until the connection end tag.
                        Do

                            .Read()

                            If .IsStartElement Then
                                Select Case .Name
                                    Case "macro"
                                        ' read jumpway destination
                                        Dim point_path As String
                                        point_path = .GetAttribute("path")
                                        Dim destination_ As New xr_universe_jumpway_destination
                                        destination_.Path = point_path
                                        jumpway_.Destinations.Add(destination_)
                                End Select
                            End If

                        Loop Until .Name = "connection"

                        ' The jumpway Id keeps the plain connection name, while the generated key
                        ' distinguishes repeated names in the collection.
                        galaxy.JumpWays.Add(jumpway_, id_)

                    Case Else
                        ' A connection of any other kind is skipped whole. The reader is then on
                        ' the next sibling rather than an end tag, and the caller's following Read
                        ' moves one node further.
                        If .IsEmptyElement = False Then
                            .Skip()
                        End If
                End Select

            End With

        Catch ex As Exception
            ' Any exception becomes False; the caller has no other signal of which connection
            ' failed.
            Return False
        End Try
        Return True
    End Function


    '=======================================================================================================
    ' Function 'Read_Clusters'
    ' Used to read cluster macros and fill galaxy object
    '=======================================================================================================
    Private Function Read_Clusters(ByVal FilePath As String) As Boolean
        Dim textReader As XmlTextReader = Nothing
        ' The galaxy built by Read_Galaxy is taken as a local copy of the reference; with no
        ' galaxy every cluster lookup returns Nothing, and nothing is stored.
        Dim galaxy As xr_universe_galaxy = StandartGalaxy
        ' cluster is the target of every later component, connections and properties element until
        ' the next cluster macro changes it.
        Dim cluster As xr_universe_cluster = Nothing

        Dim node_ As String
        Dim name_ As String = ""
        Dim class_ As String = ""

        '--- open xml-file
        If File.Exists(FilePath) = False Then
            ' A missing file is reported and gives False before any reader exists.
            MsgBox(Localize.Text("[1001,302]: ") & vbLf & FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return False
        End If


        textReader = New XmlTextReader(FilePath)
        textReader.WhitespaceHandling = WhitespaceHandling.None

        ' The Finally closes the reader on every exit, including the Return inside the
        ' XmlException handler and any other exception, which is not caught here and propagates to
        ' the caller.
        Try
        While (textReader.EOF = False)
            '--- read xml-file
            Try
                ' Each pass reads exactly one node; nested loops below read further themselves and
                ' leave the reader on an end tag, which this Read then steps over.
                textReader.Read()
            Catch except As Xml.XmlException
                MsgBox(Localize.Text("[1001,301]: ") & vbLf & except.Message, MsgBoxStyle.Critical)
                ' Malformed XML discards the shared galaxy, so the clusters read before the error
                ' are lost along with it.
                StandartGalaxy = Nothing
                Return False
            End Try


            With textReader

                If .IsStartElement Then

                    '--- cluster
                    Select Case .Name
                        ' A file may hold several cluster macros; each one rebinds cluster, so
                        ' later elements are added to the most recently matched cluster.
                        Case "macro"
                            '--- declaration
                            name_ = .GetAttribute("name")
                            class_ = .GetAttribute("class")

                            If class_ = "cluster" Then
                                ' The macro name is matched against the Id that
                                ' Read_Galaxy_Connection stored from the galaxy's connection macro
                                ' ref.
                                cluster = If(IsNothing(galaxy), Nothing, galaxy.GetClusterById(name_))
                                If IsNothing(cluster) Then
                                    ' A cluster the galaxy does not know leaves cluster as
                                    ' Nothing, so its component, connections and properties are
                                    ' ignored as they are reached.
                                    Continue While
                                End If
                            Else
                                MsgBox(Localize.Text("[1001,305]: ") & vbCrLf & "name=" & name_ & vbCrLf & "class=" & class_, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
                                ' A macro of another class reports the problem and clears the
                                ' local galaxy reference only, so every later cluster macro in
                                ' this file resolves to Nothing.
                                galaxy = Nothing
                                Continue While
                            End If


                        ' Takes the ref from the component element's own attribute.
                        Case "component"
                            If IsNothing(cluster) Then
                                Continue While
                            End If

                            cluster.Ref = .GetAttribute("ref")

                        Case "connections"
                            If IsNothing(cluster) Then
                                Continue While
                            End If


                            ' Visits every descendant of connections until its end tag; the
                            ' connection's name attribute is the key for sectors and highways.
                            Do
                                .Read()
                                ' Continue Do goes to the Loop Until test, so end tags are checked
                                ' for the connections name but otherwise passed over.
                                If Not .IsStartElement Then Continue Do

                                Select Case .Name

                                    Case "connection"
                                        Dim name As String = .GetAttribute("name") ' the connection name
                                        Dim ref As String = .GetAttribute("ref")   ' the continue name

                                        Select Case ref
                                            ' A sector connection holds the sector's key, optional
                                            ' offset position and macro ref; it ends on the
                                            ' connection end tag.
                                            Case "sectors"
                                                '--- sector
                                                Dim sector_ As New xr_universe_sector
                                                sector_.Key = name

                                                ' Read comes first each pass, so the loop starts
                                                ' inside the connection and stops on the first node
                                                ' named connection.
                                                Do
                                                    .Read()
                                                    If .IsStartElement() Then
                                                        node_ = .Name
                                                        Select Case node_
                                                            Case "offset"
                                                                '--- read position
                                                                .Read()

                                                                ' If the node after offset is not a position
                                                                ' element, the offset is left behind and the sector
                                                                ' keeps its default position.
                                                                If Not .IsStartElement() Then Continue Do
                                                                node_ = .Name
                                                                If Not node_ = "position" Then Continue Do

                                                                Dim pos_ As New xr_universe_position
                                                                pos_.X = Val(.GetAttribute("x"))
                                                                pos_.Y = Val(.GetAttribute("y"))
                                                                pos_.Z = Val(.GetAttribute("z"))

                                                                sector_.Position = pos_

                                                            ' A connection attribute of "cluster" links the
                                                            ' sector back to the current cluster; any other
                                                            ' value leaves that link unset.
                                                            Case "macro"

                                                                sector_.Id = .GetAttribute("ref")
                                                                Dim galaxy_ As String = .GetAttribute("connection")

                                                                If galaxy_ = "cluster" Then
                                                                    sector_.Cluster = cluster
                                                                End If
                                                        End Select
                                                    End If
                                                Loop Until .Name = "connection"

                                                ' Keyed by connection name, so a repeated name
                                                ' within one cluster is handled by the Sectors
                                                ' collection's own rules.
                                                cluster.Sectors.Add(sector_, name)
                                            ' A highway connection may carry an offset position
                                            ' and a macro whose nested connections give the
                                            ' highway's entry and exit points.
                                            Case "sechighways"
                                                '--- sechighway
                                                Dim sechighway_ As New xr_universe_sechighway
                                                sechighway_.Key = name

                                                Do
                                                    .Read()
                                                    If .IsStartElement() Then
                                                        node_ = .Name
                                                        Select Case node_
                                                            Case "offset"
                                                                ' Reads through the offset's children until the
                                                                ' offset end tag, taking any position element found
                                                                ' there.
                                                                Do
                                                                    '--- read position
                                                                    .Read()
                                                                    Dim childnode_ As String = .Name
                                                                    Select Case childnode_
                                                                        Case "position"
                                                                            Dim pos_ As New xr_universe_position
                                                                            pos_.X = Val(.GetAttribute("x"))
                                                                            pos_.Y = Val(.GetAttribute("y"))
                                                                            pos_.Z = Val(.GetAttribute("z"))

                                                                            sechighway_.Position = pos_
                                                                    End Select
                                                                Loop Until .Name = "offset"
                                                            Case "macro"

                                                                sechighway_.Id = .GetAttribute("ref")
                                                                Dim galaxy_ As String = .GetAttribute("connection")

                                                                If galaxy_ = "cluster" Then
                                                                    sechighway_.Cluster = cluster
                                                                End If

                                                                ' Walks the macro's children until the macro end
                                                                ' tag, reading only its connections block.
                                                                Do
                                                                    .Read()
                                                                    If .IsStartElement Then
                                                                        Select Case .Name
                                                                            Case "connections"
                                                                                ' Each inner connection becomes one point holding
                                                                                ' its ref and the id and path of its macro; the loop
                                                                                ' ends on the connections end tag.
                                                                                Do
                                                                                    .Read()
                                                                                    If .IsStartElement Then
                                                                                        Select Case .Name
                                                                                            Case "connection"
                                                                                                Dim xrhway_ref As String = .GetAttribute("ref")

                                                                                                Dim xrhway_cluster_point_ As New xr_universe_sechighway_point
                                                                                                xrhway_cluster_point_.Ref = xrhway_ref

                                                                                                Do
                                                                                                    .Read()
                                                                                                    If .IsStartElement Then
                                                                                                        Select Case .Name
                                                                                                            Case "macro"
                                                                                                                xrhway_cluster_point_.Id = .GetAttribute("ref")
                                                                                                                xrhway_cluster_point_.Path = .GetAttribute("path")
                                                                                                        End Select
                                                                                                    End If
                                                                                                Loop Until .Name = "connection"

                                                                                                ' Only refs "exitpoint" and "entrypoint" are kept; a
                                                                                                ' later point with the same ref replaces the earlier
                                                                                                ' one, and points with other refs are dropped.
                                                                                                Select Case xrhway_cluster_point_.Ref
                                                                                                    Case "exitpoint"
                                                                                                        sechighway_.ExitPoint = xrhway_cluster_point_
                                                                                                    Case "entrypoint"
                                                                                                        sechighway_.EntryPoint = xrhway_cluster_point_
                                                                                                End Select

                                                                                        End Select
                                                                                    End If
                                                                                Loop Until .Name = "connections"
                                                                        End Select
                                                                    End If
                                                                Loop Until .Name = "macro"
                                                        End Select
                                                    End If
                                                Loop Until .Name = "connection"

                                                ' The highway's Key was set from the connection
                                                ' name, so this is the same key a sector would use.
                                                cluster.SecHighWays.Add(sechighway_, sechighway_.Key)

                                            Case "regions"
                                                ' The reader is still on the connection start
                                                ' element here, so this is the connection name, the
                                                ' same value held in name.
                                                Dim key As String = .GetAttribute("name")

                                                Dim region_ As New xr_universe_region
                                                ' Any position element inside the region connection
                                                ' sets the region position, and a region element
                                                ' sets its name from its ref, until the connection
                                                ' end tag.
                                                Do
                                                    .Read()
                                                    If .IsStartElement Then
                                                        Select Case .Name
                                                            Case "position"

                                                                With region_.Position
                                                                    .X = Val(textReader.GetAttribute("x"))
                                                                    .Y = Val(textReader.GetAttribute("y"))
                                                                    .Z = Val(textReader.GetAttribute("z"))
                                                                End With
                                                            ' The region's Name is the ref of the region
                                                            ' element, not the connection name used as its
                                                            ' collection key.
                                                            Case "region"
                                                                region_.Name = .GetAttribute("ref")
                                                        End Select
                                                    End If
                                                Loop Until .Name = "connection"

                                                ' Keyed by connection name, like sectors and
                                                ' highways.
                                                cluster.Regions.Add(region_, key)
                                        End Select
                                End Select
                            Loop Until .Name = "connections"

                        ' Reads properties of the current cluster until the properties end tag;
                        ' elements other than the three below are read through and ignored.
                        Case "properties"
                            If IsNothing(cluster) Then
                                Continue While
                            End If
                            ' Read is done before each test, so the loop starts inside properties
                            ' rather than on its start tag.
                            Do
                                .Read()
                                If .IsStartElement Then

                                    Select Case .Name
                                        Case "identification"
                                            cluster.Name = .GetAttribute("name")
                                            cluster.Description = .GetAttribute("description")

                                        Case "area"
                                            ' The sunlight value goes through Val, so missing or
                                            ' non-numeric text yields 0.
                                            cluster.Sunlight = Val(.GetAttribute("sunlight"))

                                        Case "map"
                                            ' GetAttribute returns Nothing when the attribute is
                                            ' absent, so ShortName keeps its previous value unless
                                            ' shortvariation is present.
                                            If Not IsNothing(.GetAttribute("shortvariation")) Then
                                                Dim name As String = .GetAttribute("shortvariation")
                                                cluster.ShortName = name
                                            End If

                                    End Select
                                End If
                            Loop Until .Name = "properties"

                    End Select
                End If

            End With

        End While

        Finally
            ' Runs on every exit from the Try, so the file handle is released even when an
            ' exception propagates to the caller.
            textReader.Close()
        End Try

        ' True means the whole file was read, even if no cluster in it matched the galaxy.
        Return True
    End Function

#End Region
End Module
