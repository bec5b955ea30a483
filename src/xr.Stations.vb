' Reads station definitions from XML files into the builder and station model. Read_Buildmodule
' scans a build-module file for the station refs listed under a builder element and registers an
' empty xr_station for each new ref in the matching builder's module. Read_Station then fills
' those registered stations from a station file: the macro, the name and description, and
' sequences, stages and components built from connection elements. Read_NPCStation parses the same
' layout into a standalone station that it returns without registering it with any builder.
' Components are enriched through Get_IndexedFiles, Read_Station_Component and Get_WaresByRef, and
' stations are finished by calling Initialize.
Option Explicit On
Option Strict On
Imports System.Xml

Partial Module xr

#Region "Models collection"

#End Region

#Region "Collection management"

    ''' <summary>
    ''' Returns a Collection of the newly registered station refs as strings, each keyed by itself.
    ''' Refs already present in the module are neither added again nor returned. A missing file or
    ''' malformed XML shows a message and returns Nothing, so callers must test for Nothing before
    ''' iterating.
    ''' </summary>
    Private Function Read_Buildmodule(ByVal FilePath As String) As Collection 'of xr_station
        Dim ResultCollection As Collection = Nothing
        Dim XPath As String = ""

        If Not IO.File.Exists(FilePath) Then
            MsgBox(Localize.Text("[1001,302]: ") & ControlChars.Lf & FilePath,
                   MsgBoxStyle.Exclamation,
                   Application.ProductName
                   )
            Return Nothing
        End If

        ' Whitespace nodes are suppressed so that a single Read after a start tag lands on the
        ' next element rather than on indentation text.
        Dim XReader As XmlTextReader = New XmlTextReader(FilePath)
        XReader.WhitespaceHandling = WhitespaceHandling.None
        ResultCollection = New Collection

        ' One reader is shared by all builders and is never rewound. Only the first builder whose
        ' module name appears in the path consumes the file, and any later matching builder finds
        ' the reader already at EOF.
        For Each Builder As xr_builder In Builders
            ' InStr returns 0 when the module name is not a substring of the path. A match
            ' anywhere in the path counts, including in directory names.
            If InStr(FilePath, Builder.Buildmodule.Name) = 0 Then Continue For

            While Not XReader.EOF
                Try
                    ' A malformed document raises XmlException from Read. The partial result is
                    ' dropped and Nothing is returned, but stations already added to the module
                    ' before the error stay registered.
                    XReader.Read()
                Catch e As XmlException
                    MsgBox(Localize.Text("[1001,301]: ") & ControlChars.Lf & e.Message,
                           MsgBoxStyle.Critical
                           )
                    ResultCollection = Nothing
                    XReader.Close()
                    Return Nothing
                End Try
                ' IsStartElement also moves to content, so end tags, text, comments and
                ' declarations are passed over and only start tags reach the Select.
                If Not XReader.IsStartElement Then Continue While

                Select Case XReader.Name
                    Case "builder"
                        ' Steps from the builder start tag to its first child; with whitespace
                        ' suppressed this is the first listed element.
                        XReader.Read()
                        ' The body runs before the Until test. The first child is therefore taken
                        ' whatever its name, and later siblings are taken only while they are
                        ' named macro.
                        Do
                            XPath = XReader.GetAttribute("ref")

                            ' Lock marks a ref already registered in this module. A station listed
                            ' twice, or in two files, is created once and keeps the data it
                            ' already holds.
                            Dim Lock As Boolean = False
                            If Not Builder.Buildmodule.Stations Is Nothing Then
                                For Each ExistingStation As xr_station In Builder.Buildmodule.Stations
                                    If ExistingStation.Id = XPath Then
                                        Lock = True
                                        Exit For
                                    End If
                                Next ExistingStation
                            End If
                            If Lock = False Then
                                ' The station is keyed by its ref so that Stations(XPath) and
                                ' later lookups by id can find it; Builder links it back to its
                                ' owning builder.
                                Builder.Buildmodule.Stations.Add(New xr_station With {.Id = XPath},
                                                                               XPath
                                                                               )
                                With Builder.Buildmodule.Stations(XPath)
                                    .Id = XPath
                                    .Builder = Builder.Id
                                    ' The ref used as key cannot collide here, because Lock has
                                    ' already excluded every ref present in the module, including
                                    ' refs added earlier in this file.
                                    ResultCollection.Add(XPath, XPath)
                                End With
                            End If
                            ' Advances to the next sibling. When that sibling is not a macro, for
                            ' example the builder end tag, the loop ends and the outer scan
                            ' continues from there.
                            XReader.Read()
                        Loop Until XReader.Name <> "macro"
                End Select
            End While
        Next Builder

        ' Also reached when no builder matched the path; in that case the result is an empty
        ' collection rather than Nothing.
        If Not IsNothing(XReader) Then XReader.Close()
        Return ResultCollection
    End Function

    ''' <summary>
    ''' Fills the stations already registered by Read_Buildmodule from a station file. Returns True
    ''' after a normal pass. A missing file or malformed XML shows a message and returns Nothing,
    ''' which the Boolean return type turns into False. The Finally block closes the reader on every
    ''' exit path, including those returns.
    ''' </summary>
    Private Function Read_Station(ByVal FilePath As String) As Boolean
        Dim IsPrimaryComponent As Boolean
        Dim XPath As String = ""
        Dim TempSequence As xr_sequence, SequenceId As String, TempStage As xr_stage, StageId As String,
            TempComponent As xr_component, ComponentId As String, IndexedFiles As Collection, TempWare As xr_ware,
            BuildGroup As String

        If Not IO.File.Exists(FilePath) Then
            MsgBox(Localize.Text("[1001,302]: ") & ControlChars.Lf & FilePath,
                   MsgBoxStyle.Exclamation,
                   Application.ProductName
                   )
            Return Nothing
        End If

        Dim XReader As XmlTextReader = New XmlTextReader(FilePath)
        XReader.WhitespaceHandling = WhitespaceHandling.None
        Dim ConnectionCollection As New Collection 'of String

        Try
        For Each Builder As xr_builder In Builders
            For Each Station As xr_station In Builder.Buildmodule.Stations
                ' A station matches when its id occurs anywhere in the file path. Stations that do
                ' not match still fall through to Initialize below.
                If InStr(FilePath, Station.Id) <> 0 Then

                    ' A station that already has a Name was filled by an earlier call. Continue
                    ' For moves straight to the next station, so its Initialize is skipped as
                    ' well.
                    If Not Station.Name Is Nothing Then Continue For

                    ' As in Read_Buildmodule, the reader is not rewound, so once one station has
                    ' consumed the file, a second matching station reads nothing.
                    While XReader.EOF = False
                        Try
                            XReader.Read()
                        Catch e As XmlException
                            MsgBox(Localize.Text("[1001,301]: ") & ControlChars.Lf & e.Message,
                                   MsgBoxStyle.Critical)
                            Return Nothing
                        End Try

                        If Not XReader.IsStartElement Then Continue While

                        Select Case XReader.Name
                            Case "macro"
                                ' Only a macro element that carries a name attribute updates
                                ' Station.Macro, so the last such element in the file wins.
                                If Not IsNothing(XReader.GetAttribute("name")) Then Station.Macro = XReader.GetAttribute("name")

                            Case "identification"
                                ' Setting Name is what marks the station as read for the Name
                                ' check above.
                                Station.Name = XReader.GetAttribute("name")
                                Station.Description = XReader.GetAttribute("description")

                            Case "connection"
                                XPath = XReader.GetAttribute("ref")
                                ' Only connections whose ref contains this marker are parsed.
                                ' Other connections are skipped, and their children are then met
                                ' by the outer loop as ordinary elements.
                                If InStr(XPath, "ConnectionFor_struct_econ_") = 0 Then Continue While
                                ' Moves to the connection's first child, which decides the form:
                                ' either a build element carrying sequence, stage and group, or a
                                ' bare macro reference.
                                XReader.Read()
                                If XReader.Name = "build" Then
                                    SequenceId = XReader.GetAttribute("sequence")
                                    StageId = XReader.GetAttribute("stage")
                                    BuildGroup = XReader.GetAttribute("group")
                                    IsPrimaryComponent = False

                                    ' Stages of sequence A are shifted up by one: stage "0"
                                    ' becomes "1" and "2" becomes "3". Stage "0" of A therefore
                                    ' lands in the same stage "1" that the macro branch uses. A
                                    ' non-numeric stage value makes the conversion throw.
                                    If SequenceId = "A" Then
                                        StageId = CType(CType(StageId, Integer) + 1, String)
                                    End If
                                    ' Item returns Nothing when no sequence has that id. A new
                                    ' sequence is added keyed by its id and then read back through
                                    ' Item.
                                    TempSequence = Station.Item(SequenceId)
                                    If IsNothing(TempSequence) Then
                                        TempSequence = New xr_sequence
                                        TempSequence.Id = SequenceId
                                        Station.Sequences.Add(TempSequence, SequenceId)
                                        TempSequence = Station.Item(SequenceId)
                                    End If
                                    ' Group comes from the connection that creates the stage.
                                    ' Later connections into the same stage do not change it, even
                                    ' if their group attribute differs.
                                    TempStage = TempSequence.Item(StageId)
                                    If IsNothing(TempStage) Then
                                        TempStage = New xr_stage
                                        TempStage.Id = StageId
                                        TempStage.Group = BuildGroup
                                        TempSequence.Stages.Add(TempStage, StageId)
                                        TempStage = TempSequence.Item(StageId)
                                        ' Primary is decided only when a stage is first created,
                                        ' from its tags attribute. A connection joining an
                                        ' existing stage stays non-primary.
                                        If Not IsNothing(XReader.GetAttribute("tags")) Then IsPrimaryComponent = True Else IsPrimaryComponent = False
                                    End If
                                    ' Moves to the build element's child. If that node has no ref
                                    ' attribute, one more Read takes the ref from the following
                                    ' node, which handles a wrapper element between build and the
                                    ' component reference.
                                    XReader.Read()

                                    ComponentId = XReader.GetAttribute("ref")

                                    If IsNothing(ComponentId) Then
                                        XReader.Read()
                                        ComponentId = XReader.GetAttribute("ref")

                                    End If

                                    ' Components are keyed by connection ref. A connection ref
                                    ' repeated within one stage therefore makes Collection.Add
                                    ' throw an ArgumentException, and the Finally block still
                                    ' closes the reader.
                                    TempStage.Components.Add((New xr_component() _
                                                                              With {.Id = ComponentId, .Connection = XPath}),
                                                                              XPath
                                                                              )
                                    TempComponent = TempStage.Item(XPath)
                                    TempComponent.Primary = IsPrimaryComponent
                                    ' The one-item collection keyed by the component id asks
                                    ' Get_IndexedFiles for the files indexed under that id. Each
                                    ' returned page is parsed into the component by
                                    ' Read_Station_Component.
                                    IndexedFiles = Get_IndexedFiles(New Collection From {{ComponentId, ComponentId}}, FilesDestination)
                                    If Not IsNothing(IndexedFiles) Then
                                        For Each Page As String In IndexedFiles
                                            Read_Station_Component(Page, TempComponent)
                                        Next Page
                                    End If
                                    ' Ware data fills Name and Description only where the
                                    ' component files left them empty, so values read from those
                                    ' files take precedence. Resource is set whenever a ware is
                                    ' found.
                                    TempWare = Get_WaresByRef(ComponentId)
                                    If Not IsNothing(TempWare) Then
                                        If TempComponent.Name = "" Then TempComponent.Name = TempWare.Name
                                        If TempComponent.Description = "" Then TempComponent.Description = TempWare.Description
                                        TempComponent.Resource = TempWare
                                    End If

                                ElseIf XReader.Name = "macro" Then
                                    ' In this form the connection's first child is the component
                                    ' macro itself. Its ref, or the ref of the node after it,
                                    ' names the component.
                                    ComponentId = XReader.GetAttribute("ref")
                                    If IsNothing(ComponentId) Then
                                        XReader.Read()
                                        ComponentId = XReader.GetAttribute("ref")
                                    End If

                                    If IsNothing(ComponentId) Then System.Diagnostics.Debugger.Break()

                                    ' Components of this form always go to sequence A, stage "1",
                                    ' group "default". The tags test below examines the node
                                    ' reached by this Read, not the macro element.
                                    XReader.Read()
                                    SequenceId = "A"
                                    StageId = "1"
                                    TempSequence = Station.Item(SequenceId)
                                    If IsNothing(TempSequence) Then
                                        TempSequence = New xr_sequence
                                        TempSequence.Id = SequenceId
                                        Station.Sequences.Add(TempSequence, SequenceId)
                                        TempSequence = Station.Item(SequenceId)
                                    End If
                                    TempStage = TempSequence.Item(StageId)
                                    If IsNothing(TempStage) Then
                                        TempStage = New xr_stage
                                        TempStage.Id = StageId
                                        TempStage.Group = "default"
                                        TempSequence.Stages.Add(TempStage, StageId)
                                        TempStage = TempSequence.Item(StageId)
                                        If Not IsNothing(XReader.GetAttribute("tags")) Then IsPrimaryComponent = True Else IsPrimaryComponent = False
                                    End If
                                    TempStage.Components.Add((New xr_component() _
                                                                              With {.Id = ComponentId, .Connection = XPath}),
                                                                              XPath
                                                                              )
                                    TempComponent = TempStage.Item(XPath)
                                    TempComponent.Primary = IsPrimaryComponent
                                    IndexedFiles = Get_IndexedFiles(New Collection From {{ComponentId, ComponentId}}, FilesDestination)
                                    If Not IsNothing(IndexedFiles) Then
                                        For Each Page As String In IndexedFiles
                                            Read_Station_Component(Page, TempComponent)
                                        Next Page
                                    End If
                                    TempWare = Get_WaresByRef(ComponentId)
                                    If Not IsNothing(TempWare) Then
                                        If TempComponent.Name = "" Then TempComponent.Name = TempWare.Name
                                        If TempComponent.Description = "" Then TempComponent.Description = TempWare.Description
                                        TempComponent.Resource = TempWare
                                    End If
                                End If
                        End Select
                    End While
                End If

                ' Initialize runs for every station that the Name check did not skip, whether or
                ' not that station matched this file.
                Station.Initialize()
            Next Station
        Next Builder
        Finally
        If Not IsNothing(XReader) Then XReader.Close()
        End Try
        ' True means the pass finished; it does not mean that any station matched the path.
        Return True
    End Function

    ''' <summary>
    ''' Parses a station file into a new xr_station that is returned to the caller and is not added
    ''' to any builder's module. Unlike Read_Station, it does not check whether the station was
    ''' already read. A missing file or malformed XML shows a message and returns Nothing.
    ''' </summary>
    Private Function Read_NPCStation(ByVal FilePath As String) As xr_station
        Dim IsPrimaryComponent As Boolean
        Dim XPath As String = ""
        Dim TempSequence As xr_sequence, SequenceId As String, TempStage As xr_stage, StageId As String,
            TempComponent As xr_component, ComponentId As String, IndexedFiles As Collection, TempWare As xr_ware,
            BuildGroup As String
        Dim TempStation As New xr_station

        If Not IO.File.Exists(FilePath) Then
            MsgBox(Localize.Text("[1001,302]: ") & ControlChars.Lf & FilePath,
                   MsgBoxStyle.Exclamation,
                   Application.ProductName
                   )
            Return Nothing
        End If

        Dim XReader As XmlTextReader = New XmlTextReader(FilePath)
        XReader.WhitespaceHandling = WhitespaceHandling.None
        Dim ConnectionCollection As New Collection 'of String

        ' The reader is closed on the XmlException path and after the loop. The station is built
        ' entirely from this one pass over the file.
        Do Until XReader.EOF()
            Try
                XReader.Read()
            Catch e As XmlException
                MsgBox(Localize.Text("[1001,301]: ") & ControlChars.Lf & e.Message, MsgBoxStyle.Critical)
                XReader.Close()
                Return Nothing
            End Try

            If Not XReader.IsStartElement Then Continue Do

            Select Case XReader.Name
                Case "macro"
                    Dim Value As String = XReader.GetAttribute("name")
                    ' A macro element without a name attribute leaves the earlier station macro in
                    ' place. Read_Station does the same.
                    If (IsNothing(Value)) Then Continue Do
                    TempStation.Macro = Value

                Case "identification"
                    TempStation.Name = XReader.GetAttribute("name")
                    TempStation.Description = XReader.GetAttribute("description")

                Case "connection"
                    XPath = XReader.GetAttribute("ref")
                    ' This filter is broader than the one in Read_Station, so every connection
                    ' whose ref contains ConnectionFor_ becomes a component, including struct_econ
                    ' ones.
                    If InStr(XPath, "ConnectionFor_") = 0 Then Continue Do
                    XReader.Read()
                    If XReader.Name = "build" Then
                        SequenceId = XReader.GetAttribute("sequence")
                        StageId = XReader.GetAttribute("stage")
                        BuildGroup = XReader.GetAttribute("group")
                        ' Same shift as in Read_Station: stage "0" of sequence A becomes "1", and
                        ' a non-numeric stage makes the conversion throw.
                        If SequenceId = "A" Then
                            StageId = CType(CType(StageId, Integer) + 1, String)
                        End If
                        TempSequence = TempStation.Item(SequenceId)
                        If IsNothing(TempSequence) Then
                            TempSequence = New xr_sequence
                            TempSequence.Id = SequenceId
                            TempStation.Sequences.Add(TempSequence, SequenceId)
                            TempSequence = TempStation.Item(SequenceId)
                        End If
                        TempStage = TempSequence.Item(StageId)
                        If IsNothing(TempStage) Then
                            TempStage = New xr_stage
                            TempStage.Id = StageId
                            TempStage.Group = BuildGroup
                            TempSequence.Stages.Add(TempStage, StageId)
                            TempStage = TempSequence.Item(StageId)
                            If Not IsNothing(XReader.GetAttribute("tags")) Then IsPrimaryComponent = True Else IsPrimaryComponent = False
                        End If
                        ' Moves into the build element. If the node reached has no ref, one more
                        ' Read takes the ref from the following node.
                        XReader.Read()


                        ComponentId = XReader.GetAttribute("ref")


                        If IsNothing(ComponentId) Then
                            XReader.Read()
                            ComponentId = XReader.GetAttribute("ref")

                        End If

                        ' Keyed by connection ref, so a ref repeated within one stage makes
                        ' Collection.Add throw. Here that exception leaves this method without
                        ' closing the reader.
                        TempStage.Components.Add((New xr_component() _
                                                                  With {.Id = ComponentId, .Connection = XPath}),
                                                                  XPath
                                                                  )
                        TempComponent = TempStage.Item(XPath)
                        TempComponent.Primary = IsPrimaryComponent
                        IndexedFiles = Get_IndexedFiles(New Collection From {{ComponentId, ComponentId}}, FilesDestination)
                        If Not IsNothing(IndexedFiles) Then
                            For Each Page As String In IndexedFiles
                                Read_Station_Component(Page, TempComponent)
                            Next Page
                        End If
                        TempWare = Get_WaresByRef(ComponentId)
                        If Not IsNothing(TempWare) Then
                            If TempComponent.Name = "" Then TempComponent.Name = TempWare.Name
                            If TempComponent.Description = "" Then TempComponent.Description = TempWare.Description
                            TempComponent.Resource = TempWare
                        End If

                    ElseIf XReader.Name = "macro" Then
                        ' The macro form: the connection's first child names the component
                        ' directly, or through the node after it.
                        ComponentId = XReader.GetAttribute("ref")
                        If IsNothing(ComponentId) Then
                            XReader.Read()
                            ComponentId = XReader.GetAttribute("ref")
                        End If

                        ' Components of this form always go to sequence A, stage "1", group
                        ' "default", and the tags test uses the node reached by this Read.
                        XReader.Read()
                        SequenceId = "A"
                        StageId = "1"
                        TempSequence = TempStation.Item(SequenceId)
                        If IsNothing(TempSequence) Then
                            TempSequence = New xr_sequence
                            TempSequence.Id = SequenceId
                            TempStation.Sequences.Add(TempSequence, SequenceId)
                            TempSequence = TempStation.Item(SequenceId)
                        End If
                        TempStage = TempSequence.Item(StageId)
                        If IsNothing(TempStage) Then
                            TempStage = New xr_stage
                            TempStage.Id = StageId
                            TempStage.Group = "default"
                            TempSequence.Stages.Add(TempStage, StageId)
                            TempStage = TempSequence.Item(StageId)
                            If Not IsNothing(XReader.GetAttribute("tags")) Then IsPrimaryComponent = True Else IsPrimaryComponent = False
                        End If
                        TempStage.Components.Add((New xr_component() _
                                                                  With {.Id = ComponentId, .Connection = XPath}),
                                                                  XPath
                                                                  )
                        TempComponent = TempStage.Item(XPath)
                        TempComponent.Primary = IsPrimaryComponent
                        IndexedFiles = Get_IndexedFiles(New Collection From {{ComponentId, ComponentId}}, FilesDestination)
                        If Not IsNothing(IndexedFiles) Then
                            For Each Page As String In IndexedFiles
                                Read_Station_Component(Page, TempComponent)
                            Next Page
                        End If
                        TempWare = Get_WaresByRef(ComponentId)
                        If Not IsNothing(TempWare) Then
                            If TempComponent.Name = "" Then TempComponent.Name = TempWare.Name
                            If TempComponent.Description = "" Then TempComponent.Description = TempWare.Description
                            TempComponent.Resource = TempWare
                        End If
                        If XReader.IsEmptyElement Then
                        End If
                    End If

            End Select

        Loop
        ' Initialize runs once, after the whole file has been read. The station is returned even
        ' when no identification element was found; in that case Name and Description keep
        ' whatever values the new station started with.
        TempStation.Initialize()
        If Not IsNothing(XReader) Then XReader.Close()

        Return TempStation
    End Function

#End Region

End Module
