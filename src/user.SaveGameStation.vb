' Loads one station's state from a save-game XML stream by moving an XmlTextReader forward through
' the station's component element and writing what it finds into a user_station. ReadSaveStation
' walks the top-level children and hands each connection to ReadSaveStationConnection, which calls
' ReadSaveStationConnectionComponent; that function recurses back through nested connections, so
' the three functions follow the XML nesting. Two collections are filled along the way, the
' module-level usedSpecialists and the local storagesWares, and both are used only after the whole
' component has been read. TurnOnStationStages marks build stages as used and is called from
' snapshot buildtrees and from module connections. A non-successful status from a nested call
' stops its caller and is passed up unchanged.
Imports System.Xml

Partial Module user
    ''' <summary>
    ''' Expects the reader on the station's component start tag. Returns Succesful after reading up
    ''' to the closing component tag and then applying specialists and secondary flags. Returns
    ''' Canceled if CancelOperation is set during the read, and HasError if anything throws inside
    ''' the read loop. Every loop here follows one pattern: Read once, handle start elements by
    ''' name, and stop when the node name equals the enclosing element's name, which is normally its
    ''' end tag.
    ''' </summary>
    Private Function ReadSaveStation(station As user_station, reader As XmlTextReader, tab As Integer, log As Boolean, Version As Integer) As OperationStatus
        ' The static station definition with the same id; it is only passed down so that module
        ' connections can be mapped to a sequence and stage.
        Dim xrStation As XRB.xr_station = Station_GetById(station.Id)
        ' usedSpecialists is module-level and is filled by ReadSaveStationConnectionComponent
        ' while the connections are read. Clearing it here keeps NPCs from a previously loaded
        ' station from being applied to this one.
        usedSpecialists = Nothing
        ' Collects each ware id, once, that has a positive amount in any cargo summary of any
        ' module; it is handed to Set_SecondaryFlags at the end.
        Dim storagesWares As New Collection
        Try
            With reader
                ' Storages, prices, offers and trades are emptied before reading, so the saved
                ' values replace what the station held instead of being merged with it.
                station.ClearStorages()
                station.Prices = Nothing
                station.Offers.Clear()
                station.Trades = Nothing

                reader.GetAttribute("id")

                ' Moves off the component start tag to its first child. The loop below ends at a
                ' node named component, which is the closing tag because nested components are
                ' consumed by the connection readers.
                .Read()
                Do
                    ' DoEvents runs once per node, so the UI keeps responding and a cancel request
                    ' can set CancelOperation. Cancelling returns before the specialist and
                    ' secondary-flag steps at the end, so the station is left partly loaded.
                    Application.DoEvents()
                    If CancelOperation Then Return OperationStatus.Canceled
                    If (.IsStartElement) Then

                        Select Case .Name
                            ' UPGRADES
                            Case "upgrades"
                                If Not .IsEmptyElement Then
                                    .Read()
                                    Do
                                        If .IsStartElement Then
                                            Select Case .Name
                                                Case "summary"
                                                    Dim wareId, connection As String
                                                    ' Here wareId holds the state attribute of the
                                                    ' summary, not a ware id.
                                                    wareId = .GetAttribute("state")
                                                    connection = .GetAttribute("connection")
                                                    ' InStr returns the 1-based position of "wrecked",
                                                    ' so any state containing that text at any position
                                                    ' counts as true. A connection with no matching
                                                    ' stage module is ignored.
                                                    If InStr(wareId, "wrecked") Then
                                                        Dim module1 As XRB.user_module = station.StageModule(connection)
                                                        If module1 IsNot Nothing Then module1.Wrecked = True
                                                    End If
                                                Case Else
                                                    If Not .IsEmptyElement Then
                                                        ' Skip moves past the whole unrecognised subtree to
                                                        ' the node after its end tag. Continue Do then jumps
                                                        ' to the Loop Until test without another Read, so
                                                        ' that node is tested as it is and a parent end tag
                                                        ' right after the skipped element still ends the
                                                        ' loop. Empty elements need no Skip, because the
                                                        ' normal Read passes them.
                                                        .Skip()
                                                        Continue Do
                                                    End If
                                            End Select
                                        End If
                                        .Read()
                                    Loop Until .Name = "upgrades"
                                End If
                                If log Then
                                End If

                            ' OFFSET
                            Case "offset"
                                If Not .IsEmptyElement Then
                                    .Read()
                                    Do
                                        If .IsStartElement And .Name = "position" Then
                                            Select Case .Name
                                                Case "position"
                                                    ' A position marked default="1" leaves
                                                    ' station.Position as it was; otherwise the x, y and
                                                    ' z attribute texts are passed on unconverted.
                                                    If .GetAttribute("default") <> "1" Then station.Position = xr.GetPositionAt(.GetAttribute("x"), .GetAttribute("y"), .GetAttribute("z"))
                                                Case Else
                                                    If Not .IsEmptyElement Then
                                                        .Skip()
                                                        Continue Do
                                                    End If
                                            End Select
                                        End If
                                        .Read()
                                    Loop Until .Name = "offset"
                                Else
                                    If Not .IsEmptyElement Then
                                        .Skip()
                                        Continue Do
                                    End If
                                End If
                                If log Then
                                End If

                            ' SNAPSHOT
                            Case "snapshot"
                                If Not .IsEmptyElement Then
                                    .Read()
                                    Do
                                        If .IsStartElement Then
                                            Select Case .Name
                                                Case "buildtree"
                                                    Dim sequence As String, stage As Integer
                                                    ' Sequence ids are upper-cased, so "a" and "A" both
                                                    ' take the branch below.
                                                    sequence = UCase(.GetAttribute("sequence"))
                                                    ' stage is converted implicitly from the attribute
                                                    ' text; non-numeric text throws, and the Catch
                                                    ' returns HasError.
                                                    stage = .GetAttribute("stage")
                                                    ' For sequence A only, the saved stage is raised by
                                                    ' one: stage="2" becomes 3, so when stage 3 is still
                                                    ' unused TurnOnStationStages turns on stages 1
                                                    ' through 3 of A. Other sequences use the saved
                                                    ' number unchanged.
                                                    If sequence = "A" Then stage += 1
                                                    TurnOnStationStages(station, sequence, stage, tab, log)
                                                Case Else
                                                    If Not .IsEmptyElement Then
                                                        .Skip()
                                                        Continue Do
                                                    End If
                                            End Select
                                        End If
                                        .Read()
                                    Loop Until .Name = "snapshot"
                                Else
                                End If
                                If log Then
                                End If

                            ' TRADE
                            Case "trade"
                                ' An empty trade element is passed over completely, including its
                                ' wares attribute, so AddTrades runs only when the element has
                                ' children.
                                If Not .IsEmptyElement Then
                                    ' addTrades
                                    Dim attribute1 As String = .GetAttribute("wares")
                                    ' The wares attribute goes to AddTrades as one string. When
                                    ' the attribute is absent, GetAttribute gives Nothing and no
                                    ' trades are added.
                                    If attribute1 IsNot Nothing Then station.AddTrades(attribute1)


                                    .Read()
                                    Do
                                        If .IsStartElement Then
                                            Select Case .Name
                                                ' OFFERS
                                                Case "offers"
                                                    ' Offers are read only along the nesting offers,
                                                    ' production, trade; any other child of offers is
                                                    ' skipped whole.
                                                    If Not .IsEmptyElement Then

                                                        .Read()
                                                        Do
                                                            If .IsStartElement Then
                                                                Select Case .Name
                                                                    ' PRODUCTION
                                                                    Case "production"
                                                                        If Not .IsEmptyElement Then
                                                                            .Read()
                                                                            Do
                                                                                If .IsStartElement Then
                                                                                    '  trade
                                                                                    Select Case .Name
                                                                                        Case "trade"
                                                                                            ' For Version below 360, each trade element is
                                                                                            ' skipped whole, so no offers are loaded from such
                                                                                            ' saves.
                                                                                            If Version < 360 Then
                                                                                                ' OBSOLETE BLOCK
                                                                                                If Not .IsEmptyElement Then
                                                                                                    .Skip()
                                                                                                    Continue Do
                                                                                                End If
                                                                                            Else
                                                                                                ' NEW BLOCK
                                                                                                Dim ware As String = reader.GetAttribute("ware")
                                                                                                ' The saved price is an integer in hundredths:
                                                                                                ' price="1550" gives 15.5. The division is
                                                                                                ' floating-point, so the fraction is kept.
                                                                                                Dim price As Single = CLng(reader.GetAttribute("price")) / 100

                                                                                                Dim amount As Long = reader.GetAttribute("amount")
                                                                                                ' amount and desired convert implicitly from text to
                                                                                                ' Long; non-numeric text throws and ends the load
                                                                                                ' with HasError.
                                                                                                Dim desired As Long = reader.GetAttribute("desired")
                                                                                                ' entity stays empty when the trade has no buyer or
                                                                                                ' seller child; with several such children, the last
                                                                                                ' one read wins.
                                                                                                Dim entity As String = ""

                                                                                                If Not .IsEmptyElement Then

                                                                                                    .Read()
                                                                                                    Do
                                                                                                        If .IsStartElement Then
                                                                                                            If .Name = "buyer" Or .Name = "seller" Then
                                                                                                                entity = .GetAttribute("entity")
                                                                                                            Else
                                                                                                                If Not .IsEmptyElement Then
                                                                                                                    .Skip()
                                                                                                                    Continue Do
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                        .Read()
                                                                                                    Loop Until .Name = "trade"
                                                                                                Else
                                                                                                End If

                                                                                                ' One offer is added per trade element, after its
                                                                                                ' children have been read so that entity is known.
                                                                                                ' Offers were cleared at the start, so loading again
                                                                                                ' does not pile up offers.
                                                                                                station.Offers.Add(ware, price, amount, desired, entity)
                                                                                            End If
                                                                                        Case Else
                                                                                            If Not .IsEmptyElement Then
                                                                                                .Skip()
                                                                                                Continue Do
                                                                                            End If
                                                                                    End Select
                                                                                End If
                                                                                .Read()
                                                                            Loop Until .Name = "production"
                                                                        End If
                                                                    Case Else
                                                                        If Not .IsEmptyElement Then
                                                                            .Skip()
                                                                            Continue Do
                                                                        End If
                                                                End Select
                                                            End If
                                                            .Read()
                                                        Loop Until .Name = "offers"
                                                    Else
                                                    End If
                                                    ' PRICES
                                                Case "prices"
                                                    ' Only override entries inside prices are applied;
                                                    ' any other child of prices is skipped whole.
                                                    If Not .IsEmptyElement Then
                                                        .Read()
                                                        Do
                                                            If .IsStartElement Then
                                                                ' NEW BLOCK
                                                                Select Case .Name
                                                                    Case "override"
                                                                        If Not .IsEmptyElement Then

                                                                            .Read()
                                                                            Do
                                                                                If .IsStartElement Then
                                                                                    Select Case .Name
                                                                                        Case "ware"
                                                                                            Dim wareId As String, buyPrice, sellPrice As Long
                                                                                            wareId = .GetAttribute("ware")
                                                                                            buyPrice = .GetAttribute("buy")
                                                                                            sellPrice = .GetAttribute("sell")
                                                                                            ' Only positive values are applied, so a zero or
                                                                                            ' negative value leaves that side's price untouched.
                                                                                            ' For example, buy="1200" with sell="0" sets only
                                                                                            ' the buy price.
                                                                                            If buyPrice > 0 Then station.Price_Buy(wareId) = buyPrice
                                                                                            If sellPrice > 0 Then station.Price_Sell(wareId) = sellPrice
                                                                                        Case Else
                                                                                            If Not .IsEmptyElement Then
                                                                                                .Skip()
                                                                                                Continue Do
                                                                                            End If
                                                                                    End Select
                                                                                End If
                                                                                .Read()
                                                                            Loop Until .Name = "override"

                                                                        End If
                                                                        ' end NEW BLOCK
                                                                    Case Else
                                                                        If Not .IsEmptyElement Then
                                                                            .Skip()
                                                                            Continue Do
                                                                        End If
                                                                End Select
                                                            End If
                                                            .Read()
                                                        Loop Until .Name = "prices"
                                                    End If

                                                ' SETTINGS
                                                Case "settings"
                                                    If Not .IsEmptyElement Then

                                                        .Read()
                                                        Do
                                                            If .IsStartElement Then
                                                                Select Case .Name
                                                                    Case "setting"
                                                                        Dim setting As String = .GetAttribute("name")
                                                                        Dim wares As String = .GetAttribute("wares")
                                                                        ' Settings are applied in document order, one
                                                                        ' SetTradesOperation call per setting element, with
                                                                        ' the wares text and the setting name taken as
                                                                        ' written.
                                                                        station.SetTradesOperation(wares, setting)
                                                                    Case Else
                                                                        If Not .IsEmptyElement Then
                                                                            .Skip()
                                                                            Continue Do
                                                                        End If
                                                                End Select
                                                            End If
                                                            .Read()
                                                        Loop Until .Name = "settings"

                                                    End If

                                                Case Else
                                                    If Not .IsEmptyElement Then
                                                        .Skip()
                                                        Continue Do
                                                    End If

                                            End Select

                                            .Read()
                                        End If
                                    Loop Until .Name = "trade"
                                End If
                                If log Then
                                End If

                            ' OVERRIDES
                            Case "overrides"
                                If Not .IsEmptyElement Then

                                    .Read()
                                    Do
                                        If .IsStartElement Then
                                            Select Case .Name
                                                ' ware
                                                Case "ware"
                                                    ' Each ware override sets a trade limit. The amount
                                                    ' text converts implicitly to Long, so non-numeric
                                                    ' text ends the load with HasError.
                                                    Dim wareId As String, amount As Long
                                                    wareId = .GetAttribute("ware")
                                                    amount = .GetAttribute("amount")
                                                    station.SetTradesLimit(wareId, amount)
                                                Case Else
                                                    If Not .IsEmptyElement Then
                                                        .Skip()
                                                        Continue Do
                                                    End If
                                            End Select

                                        End If

                                        .Read()

                                    Loop Until .Name = "overrides"

                                End If

                            ' CONNECTIONS
                            Case "connections"
                                ' Connections are read in document order, so stages, storages,
                                ' usedSpecialists and storagesWares accumulate across all
                                ' connections before the post-processing below.
                                If Not .IsEmptyElement Then
                                    Dim err As OperationStatus
                                    .Read()
                                    Do
                                        If .IsStartElement Then
                                            Select Case .Name
                                                ' CONNECTION
                                                Case "connection"
                                                    If Not .IsEmptyElement Then
                                                        ' The connection element is handed over while the
                                                        ' reader is still on its start tag.
                                                        ' ReadSaveStationConnection consumes everything
                                                        ' through its end tag, so the Read below moves to
                                                        ' the next sibling. Empty connection elements are
                                                        ' passed over without a call.
                                                        err = ReadSaveStationConnection(station, xrStation, reader, tab + 3, log, storagesWares)
                                                        If err = OperationStatus.Succesful Then
                                                        Else
                                                            ' A failing nested read stops this station at once
                                                            ' and returns the same status, skipping the
                                                            ' specialist and secondary-flag steps below.
                                                            Return err
                                                        End If
                                                    End If
                                                Case Else
                                                    If Not .IsEmptyElement Then
                                                        .Skip()
                                                        Continue Do
                                                    End If
                                            End Select

                                        End If
                                        .Read()

                                    Loop Until .Name = "connections"
                                End If
                                If log Then
                                End If
                            Case Else
                                ' Same Skip and Continue Do pattern as above, applied to every
                                ' unrecognised child of the station component.
                                If Not .IsEmptyElement Then
                                    .Skip()
                                    Continue Do
                                End If
                        End Select
                    End If
                    .Read()
                Loop Until .Name = "component"
            End With
        Catch ex As Exception
            ' Any exception in the read, including a failed text-to-number conversion, ends here,
            ' before specialists and secondary flags are set; the station keeps whatever had been
            ' written before the failure.
            Return OperationStatus.HasError
        End Try

        ' store values related to not used specialist (eg food supply, nursery)
        '    and not used stage modules (the original buildtree not considered)
        If station.Specialists IsNot Nothing Then
            ' Every specialist except sunlight and secondaryresource is first marked unused. The
            ' usedSpecialists loop below then marks only the hired ones as used again, so a
            ' specialist that is not hired in this save ends up unused.
            For Each specialist As user_specialist In station.Specialists

                If specialist.Id <> "sunlight" And specialist.Id <> "secondaryresource" Then
                    specialist.SetUsedValue = False
                End If

            Next

        End If

        ' set the specialist
        '   only the used specialist of the player's station (player had hired)
        If usedSpecialists IsNot Nothing Then
            For Each specialist As user.temp_specialist In usedSpecialists
                ' Matches by specialist id, which is the lowercased entity type stored by
                ' ReadSaveStationConnectionComponent.
                Dim specialistStation As user_specialist = station.Specialist(specialist.Id)

                If specialistStation IsNot Nothing Then
                    ' The name and skills from the save replace what the station's specialist held
                    ' before.
                    specialistStation.NPC_Name = specialist.NPC_Name
                    specialistStation.Skills = specialist.Skills
                    If specialistStation.Used = False Then specialistStation.Used = True
                Else
                    ' A hired specialist that has no entry in the station's list gets a new
                    ' user_specialist, tied to this station and marked used.
                    Dim specialistStation2 As New user_specialist
                    With specialistStation2
                        .Id = specialist.Id
                        .NPC_Name = specialist.NPC_Name
                        .Station = station
                        .Skills = specialist.Skills
                        .SetUsedValue = True

                    End With
                    station.Specialists.Add(specialistStation2)
                End If

            Next
        End If

        ' ForceInits runs after all stages, storages, trades and specialists are set and before
        ' Set_SecondaryFlags, which receives the ware ids seen in cargo.
        station.ForceInits()
        ' set the secondary settings
        Set_SecondaryFlags(station, storagesWares)
        Return OperationStatus.Succesful
    End Function

    ''' <summary>
    ''' Reads one connection element. The reader must be on its start tag, and on success it is left
    ''' on the matching connection end tag. A nested component goes to
    ''' ReadSaveStationConnectionComponent with the lowercased connection name and the same
    ''' IsPlayerShip flag.
    ''' </summary>
    Private Function ReadSaveStationConnection(station As user_station, xrStation As XRB.xr_station,
                                               reader As XmlTextReader, tab As Integer, log As Boolean, storagesWares As Collection, Optional IsPlayerShip As Boolean = False) As OperationStatus

        Dim connection As String = ""
        Try
            With reader
                ' The connection name is lowercased once here. It is compared with
                ' "buildingmodule" below and is used by the component reader to look up this
                ' connection's fabric and storage.
                connection = LCase(.GetAttribute("connection"))

                ' component (station section)
                .Read()
                Do
                    If .IsStartElement Then
                        Select Case .Name
                            Case "component"
                                ' Only non-empty components are passed on. For a module component
                                ' the reader starts with a Read and stops at a node named
                                ' component; for an empty element, that node would only be found
                                ' further along the document.
                                If Not .IsEmptyElement Then
                                    Dim err As OperationStatus
                                    err = ReadSaveStationConnectionComponent(connection, station, xrStation, reader, tab + 3, log, storagesWares, IsPlayerShip)

                                    If err = OperationStatus.Succesful Then
                                    Else
                                        Return err
                                    End If
                                End If
                            Case "connected"
                                If connection = "buildingmodule" Then
                                    ' For the buildingmodule connection, the connection attribute
                                    ' of the connected element becomes the station's build anchor,
                                    ' taken as written without lowercasing.
                                    station.Buildanchor = .GetAttribute("connection")
                                Else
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
                    End If
                    .Read()
                Loop Until .Name = "connection"
            End With
        Catch ex As Exception
            ' Any exception returns HasError, which ReadSaveStation passes back up.
            Return OperationStatus.HasError
        End Try

        Return OperationStatus.Succesful

    End Function

    ''' <summary>
    ''' Reads one component inside a connection and chooses the handling by class and macro. The
    ''' player component goes to ReadPlayerComponent, and an npc component may add a hired
    ''' specialist to usedSpecialists. Any other component is treated as a station module: its hull,
    ''' production state, cargo and nested connections are applied to the fabric and storage found
    ''' under the connection name. For npc and module components, the reader starts on the component
    ''' start tag and ends on its closing tag.
    ''' </summary>
    Private Function ReadSaveStationConnectionComponent(connection As String, station As user_station, xrStation As XRB.xr_station, reader As XmlTextReader, tab As Integer, log As Boolean, storagesWares As Collection,
                                                        Optional IsPlayerShip As Boolean = False) As OperationStatus

        Dim componentClass As String = ""
        Dim componentMacro As String = ""
        Dim skills As Collection = Nothing
        Dim hull As String = Nothing
        Try
            With reader
                ' Class and macro are lowercased, so the comparisons below do not depend on letter
                ' case in the save.
                componentClass = LCase(.GetAttribute("class"))
                componentMacro = LCase(.GetAttribute("macro"))

                ' player
                If componentClass = "player" And componentMacro = "player" Then
                    ' The player component is read entirely by ReadPlayerComponent; its status is
                    ' returned here only when it is not Succesful.
                    Dim err As OperationStatus = ReadPlayerComponent(reader)
                    If err = OperationStatus.Succesful Then
                    Else
                        Return err
                    End If
                    ' npc
                ElseIf componentClass = "npc" Then

                    If Not .IsEmptyElement Then
                        ' skills is cleared for each npc, so a skill list never carries over from
                        ' one npc to the next.
                        skills = Nothing
                        Dim Name As String = .GetAttribute("name")
                        If Not .IsEmptyElement Then
                            .Read()
                            Do
                                If .IsStartElement Then
                                    Select Case .Name
                                        Case "skills"
                                            If Not .IsEmptyElement Then
                                                .Read()
                                                Dim id As String
                                                Dim skill As String
                                                Dim value As Integer
                                                Do
                                                    If .IsStartElement Then
                                                        id = .Name
                                                        Select Case id
                                                            Case "skill"
                                                                skill = .GetAttribute("type")
                                                                value = .GetAttribute("value")
                                                                If skills Is Nothing Then skills = New Collection
                                                                ' Skills are keyed by their type in a VB Collection.
                                                                ' A repeated skill type within one npc therefore
                                                                ' raises an error, which the Catch turns into
                                                                ' HasError.
                                                                skills.Add(New user_specialist_skill With {.Skill = skill, .Value = value}, skill)
                                                            Case Else
                                                                If Not .IsEmptyElement Then
                                                                    .Skip()
                                                                    Continue Do
                                                                End If
                                                        End Select
                                                    End If
                                                    .Read()
                                                Loop Until .Name = "skills"
                                            End If
                                        Case "entity"
                                            Dim control As String, NPCType As String
                                            NPCType = LCase(.GetAttribute("type"))
                                            control = .GetAttribute("control")
                                            ' An npc becomes a hired specialist only when
                                            ' control="1" and it is not inside the player ship. It
                                            ' gets the skills read before this entity element:
                                            ' skills then entity attaches them, while entity then
                                            ' skills leaves Skills as Nothing.
                                            If Not IsPlayerShip And control = "1" Then
                                                If usedSpecialists Is Nothing Then usedSpecialists = New Collection
                                                ' Id is the lowercased entity type, which
                                                ' ReadSaveStation later uses to find the matching
                                                ' station specialist.
                                                usedSpecialists.Add(New temp_specialist With {.Id = NPCType, .NPC_Name = Name, .Skills = skills})
                                            End If
                                        Case Else
                                            If Not .IsEmptyElement Then
                                                .Skip()
                                                Continue Do
                                            End If
                                    End Select
                                End If
                                .Read()
                            Loop Until .Name = "component"
                        End If
                    End If
                Else
                    '  Station modules
                    Dim y As String, x As Integer
                    y = ""
                    x = 0
                    ' Looks up which sequence and stage the static station assigns to this
                    ' connection. Only when both come back set, as a non-empty sequence and a
                    ' non-zero stage, is that stage turned on together with its lower stages.
                    xrStation.SearchConnection(connection, y, x)
                    If y <> "" And x <> 0 Then
                        ' set station.Sequence
                        TurnOnStationStages(station, y, x, tab, log)
                    Else
                    End If


                    ' CICLO component
                    .Read()
                    ' hull is reset for each component. Because production reads it, the hull
                    ' reaches the fabric only when the hull element comes before production.
                    hull = Nothing

                    Do
                        If .IsStartElement Then
                            Select Case .Name
                                Case "hull"
                                    ' The hull is kept as raw text until a later production
                                    ' element applies it to the fabric.
                                    hull = .GetAttribute("value")
                                Case "production"

                                    ' PRODUCTION
                                    Dim state As String = LCase(.GetAttribute("state"))
                                    ' fabric is Nothing when the station has no fabric under this
                                    ' connection. Every use below checks for that, and in that
                                    ' case the state and hull are dropped.
                                    Dim fabric As XRB.user_fabric = station.Fabric(connection)

                                    Dim sequence As String = ""
                                    Dim stage As Integer = 0
                                    If fabric IsNot Nothing Then
                                    xrStation.SearchConnection(fabric.Connection, sequence, stage)
                                    ' The fabric's own connection is mapped to a sequence and
                                    ' stage, and that stage is marked used. Unlike
                                    ' TurnOnStationStages, this does not touch lower stages and no
                                    ' reinitialisation follows.
                                    If station.Sequence(sequence).Stages.Item(stage).Used = False Then station.Sequence(sequence).Stages.Item(stage).Used = True
                                    End If

                                    ' set the hull
                                    If hull IsNot Nothing AndAlso Not IsNothing(fabric) Then

                                        ' The hull text is stored with commas in place of dots:
                                        ' "0.75" becomes "0,75".
                                        fabric.Hull = Replace(hull, ".", ",")
                                    End If

                                    ' set State
                                    Select Case state
                                        ' Each recognised state maps to one ProductionState value;
                                        ' any other text, including a missing attribute, maps to
                                        ' NotWorking.
                                        Case "waitingforresources"
                                            If Not IsNothing(fabric) Then fabric.State = user_fabric.ProductionState.WaitingForResources
                                        Case "waitingforstorage"
                                            If Not IsNothing(fabric) Then fabric.State = user_fabric.ProductionState.WaitingForStorages
                                        Case "producing"
                                            If Not IsNothing(fabric) Then fabric.State = user_fabric.ProductionState.Producing
                                        Case Else
                                            If Not IsNothing(fabric) Then fabric.State = user_fabric.ProductionState.NotWorking
                                    End Select

                                    ' Inside production only the walk over child elements is done;
                                    ' summary elements are passed over without reading anything
                                    ' from them.
                                    If Not .IsEmptyElement Then

                                        ' set Summary
                                        Dim command As String
                                        .Read()
                                        Do
                                            If .IsStartElement Then
                                                command = .Name
                                                Select Case command
                                                    Case "summary"

                                                    Case Else
                                                        If Not .IsEmptyElement Then
                                                            .Skip()
                                                            Continue Do
                                                        End If

                                                End Select
                                            End If
                                            .Read()
                                        Loop Until .Name = "production"
                                    End If

                                Case "cargo"
                                    ' INVENTORY
                                    If Not .IsEmptyElement Then
                                        .Read()
                                        ' storage is looked up once per cargo element. When it is
                                        ' Nothing, the wares are still recorded in storagesWares
                                        ' even though no storage receives them.
                                        Dim storage As user_storage = station.Storage(connection)

                                        Do
                                            If .IsStartElement Then
                                                Select Case .Name
                                                    Case "summary"
                                                        If Not .IsEmptyElement Then
                                                            .Read()
                                                            Do

                                                                If .IsStartElement Then
                                                                    Select Case .Name
                                                                        Case "ware"
                                                                            Dim ware As String = LCase(.GetAttribute("ware"))
                                                                            Dim amount As Long

                                                                            amount = .GetAttribute("amount")

                                                                            ' Zero amounts are ignored entirely: they neither
                                                                            ' add to the storage nor count toward storagesWares.
                                                                            ' The amount text converts implicitly to Long.
                                                                            If amount > 0 Then
                                                                                If Not IsNothing(storage) Then storage.AddWare(ware, amount)

                                                                                ' storagewares collection
                                                                                Dim found As Boolean = False
                                                                                ' A linear search keeps storagesWares free of
                                                                                ' duplicates, so a ware found in three cargo modules
                                                                                ' is added once. Ware ids are lowercased above, so
                                                                                ' the comparison is not thrown off by case.
                                                                                For Each singlestorageware As String In storagesWares
                                                                                    If singlestorageware = ware Then
                                                                                        found = True
                                                                                        Exit For
                                                                                    End If
                                                                                Next
                                                                                If Not found Then storagesWares.Add(ware)

                                                                            End If
                                                                        Case Else
                                                                    End Select
                                                                End If
                                                                .Read()
                                                            Loop Until .Name = "summary"
                                                        Else

                                                        End If
                                                    Case Else
                                                        If Not .IsEmptyElement Then
                                                            .Skip()
                                                            Continue Do
                                                        End If

                                                End Select
                                            End If

                                            .Read()

                                        Loop Until .Name = "cargo"
                                        If log Then
                                        End If
                                    End If
                                ' Nested connections recurse into ReadSaveStationConnection, so
                                ' the same station, storagesWares and usedSpecialists collect data
                                ' from every depth.
                                Case "connections"
                                    '  CONNECTIONS
                                    If Not .IsEmptyElement Then
                                        Dim err As OperationStatus

                                        .Read()
                                        Do


                                            If .IsStartElement Then
                                                Select Case .Name
                                                    ' CONNECTION
                                                    Case "connection"
                                                        If Not .IsEmptyElement Then
                                                            ' Once a component with macro unit_player_ship_macro
                                                            ' is met, every connection below it is read with
                                                            ' IsPlayerShip set. The flag keeps passing down
                                                            ' through deeper levels, so no npc anywhere inside
                                                            ' the player ship is recorded as a station
                                                            ' specialist.
                                                            If IsPlayerShip Or componentMacro = "unit_player_ship_macro" Then
                                                                err = ReadSaveStationConnection(station, xrStation, reader, tab + 3, log, storagesWares, True)
                                                            Else
                                                                err = ReadSaveStationConnection(station, xrStation, reader, tab + 3, log, storagesWares)
                                                            End If

                                                            If err = OperationStatus.Succesful Then

                                                            Else
                                                                ' A failure in a nested connection returns at once
                                                                ' with the reader still inside that subtree, and
                                                                ' ReadSaveStation then stops as well.
                                                                Return err
                                                            End If
                                                        End If
                                                    Case Else
                                                        If Not .IsEmptyElement Then
                                                            .Skip()
                                                            Continue Do
                                                        End If

                                                End Select

                                            End If

                                            .Read()

                                        Loop Until .Name = "connections"

                                    End If

                                Case Else
                                    ' Unrecognised children of a module component are skipped
                                    ' whole, using Continue Do so the node after them is tested
                                    ' without an extra Read.
                                    If Not .IsEmptyElement Then
                                        .Skip()
                                        Continue Do
                                    End If
                            End Select

                        End If
                        .Read()
                    Loop Until .Name = "component"

                End If
            End With
        Catch ex As Exception
            ' Errors anywhere in the component, including implicit conversion of a skill value or
            ' a cargo amount, come back as HasError.
            Return OperationStatus.HasError
        End Try

        Return OperationStatus.Succesful

    End Function


    ' set the SnapShot
    Private Sub TurnOnStationStages(station As user_station, sequenceId As String, stageIndex As Integer, tab As Integer, log As Boolean)

        ' Marks build stage stageIndex of a sequence as used and existing, together with every
        ' lower stage. Stages are 1-based, and an index of zero or less, or a Nothing sequence id,
        ' changes nothing. InitFlag records that a stage was turned on, and only then is
        ' station.Initialize called, so calls for stages already in use cause no reinitialisation.
        Dim InitFlag As Boolean = False

        If station IsNot Nothing Then

            If Not IsNothing(sequenceId) And stageIndex > 0 Then
                ' Nothing is turned on when the requested stage is already used, even if lower
                ' stages are not: with stage 3 used and stage 2 unused, this call leaves stage 2
                ' as it is.
                If station.Sequence(sequenceId).Stages(stageIndex).Used = False Then

                    ' turn On
                    InitFlag = True
                    ' The stage's Sequence link is cleared before Used and Exists change and
                    ' restored afterwards, so it ends up pointing at its owning sequence.
                    station.Sequence(sequenceId).Stages(stageIndex).Sequence = Nothing
                    station.Sequence(sequenceId).Stages(stageIndex).Used = True
                    station.Sequence(sequenceId).Stages(stageIndex).Exists = True
                    station.Sequence(sequenceId).Stages(stageIndex).Sequence = station.Sequence(sequenceId)
                    ' turn on previous stages
                    If stageIndex > 1 Then
                        ' Walks from the requested stage down to 1 and turns on each stage still
                        ' unused. With stageIndex 4 and stages 2 and 3 unused, stages 2, 3 and 4
                        ' end up used, while an already-used stage 1 is left alone.
                        For i As Integer = stageIndex To 1 Step -1
                            If station.Sequence(sequenceId).Stages(i).Used = False Then
                                station.Sequence(sequenceId).Stages(i).Sequence = Nothing
                                station.Sequence(sequenceId).Stages(i).Used = True
                                station.Sequence(sequenceId).Stages(i).Exists = True
                                station.Sequence(sequenceId).Stages(i).Sequence = station.Sequence(sequenceId)
                            End If
                        Next
                    End If

                ElseIf stageIndex < station.Sequence(sequenceId).Stages.Count Then
                    '  turn Off next stages
                    For i As Integer = stageIndex + 1 To station.Sequence(sequenceId).Stages.Count
                        If station.Sequence(sequenceId).Stages(i).Used Then
                            If Not station.Sequence(sequenceId).Stages(i).Used Then
                                InitFlag = True
                                station.Sequence(sequenceId).Stages(i).Sequence = Nothing
                                station.Sequence(sequenceId).Stages(i).Used = False
                                station.Sequence(sequenceId).Stages(i).Exists = False
                                station.Sequence(sequenceId).Stages(i).Sequence = station.Sequence(sequenceId)
                            End If
                        End If
                    Next
                End If

            End If

            ' reset station components
            If InitFlag Then station.Initialize()

        End If

    End Sub


End Module
