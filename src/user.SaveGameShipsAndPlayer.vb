' Reads ship data from a save-game XML stream and sums ware balances for a zone. The readers walk
' nested component and connection elements recursively. ReadShip handles a ship's top component,
' and ReadShipConnection and ReadShipComponent call each other for every nested level.
' ReadShipComponent hands player and buildmodule components to their own readers, which fill
' PlayerModifiers and the ship's build anchors, while cargo wares go to the ship. Each reader
' expects the shared XmlTextReader to sit on its opening element, works toward the matching end
' tag, returns the first non-successful status it meets and turns any exception into HasError.
' Zone_Balance is separate and merges per-ware credit and debit from NPC stations, NPC build
' constructions and the selected complex's stations into one collection keyed by ware id.
Partial Module user

#Region "Schiffs-Load"
    ''' <summary>
    ''' Reads the children of a ship's component element, starting with the reader on that start tag
    ''' and ending on the closing component tag. The position comes from the offset/position
    ''' element, and each connection goes to ReadShipConnection, which recurses into nested
    ''' components with the same ship, so cargo and build anchors at any depth land on this ship.
    ''' Ship may be Nothing; then the position is not stored but the subtree is still read through.
    ''' </summary>
    Private Function ReadShip(ByVal reader As Xml.XmlTextReader, ByVal ship As user_trade_ship) As OperationStatus
        Try
            With reader
                ' Moves from the component start tag to its first child; each pass of the loop
                ' below then handles one node.
                .Read()
                Do
                    ' IsStartElement first moves to content, passing over whitespace and comments;
                    ' empty elements fail this test and go straight to the Read at the bottom, so
                    ' they are passed over.
                    If .IsStartElement() = True And .IsEmptyElement = False Then
                        Select Case .Name
                            Case "connections"
                                .Read()
                                Do
                                    If .IsStartElement() = True And .IsEmptyElement = False Then
                                        Select Case .Name
                                            Case "connection"
                                                ' A failing nested read returns its status at once
                                                ' and no further elements are read; a successful one
                                                ' leaves the reader on the connection end tag.
                                                Dim ReadStatus As OperationStatus = ReadShipConnection(reader, ship)
                                                If ReadStatus <> OperationStatus.Succesful Then Return ReadStatus
                                                ' The connection reader stops on its own end tag, so
                                                ' the Read at the label moves past it to the next
                                                ' sibling.
                                                GoTo ship_next_element
                                            Case Else
                                                If .IsEmptyElement = True Then
                                                    GoTo ship_next_element
                                                End If
                                                ' Skip jumps over the whole unwanted subtree and
                                                ' already lands on the next node, so Continue Do
                                                ' restarts the pass without the extra Read that
                                                ' would otherwise swallow a sibling.
                                                .Skip()
                                                Continue Do
                                        End Select
                                    End If
ship_next_element:
                                    .Read()
                                Loop Until .Name = "connections"
                            Case "offset"
                                ' An offset matters only for its position child; every other child
                                ' is skipped with its content.
                                If .IsEmptyElement = False Then
                                    .Read()
                                    Do
                                        If .IsStartElement() = True Then
                                            Select Case .Name
                                                Case "position"
                                                    If ship Is Nothing = False Then
                                                        ' GetPositionAt receives the raw x, y and z
                                                        ' attribute strings; an exception raised while
                                                        ' building the position is caught below and reported
                                                        ' as HasError.
                                                        ship.Position = GetPositionAt( _
                                                          .GetAttribute("x"), _
                                                          .GetAttribute("y"), _
                                                          .GetAttribute("z") _
                                                        )
                                                    End If
                                                    If .IsEmptyElement = True Then
                                                        GoTo ship_offset_next_element
                                                    End If
                                                    ' A non-empty position element is skipped as a
                                                    ' whole, which leaves the reader on the next node,
                                                    ' hence Continue Do instead of the Read.
                                                    .Skip()
                                                    Continue Do
                                                Case Else
                                                    If .IsEmptyElement = True Then
                                                        GoTo ship_offset_next_element
                                                    End If
                                                    .Skip()
                                                    Continue Do
                                            End Select
                                        End If
ship_offset_next_element:
                                        .Read()
                                    Loop Until .Name = "offset"
                                End If
                            Case Else
                                If .IsEmptyElement = True Then
                                    GoTo ship_next_element_2
                                End If
                                .Skip()
                                Continue Do
                        End Select
                    End If
ship_next_element_2:
                    ' Stops when the current node is named component, normally the closing tag of
                    ' this ship's component, since nested components are read through by the
                    ' recursive readers.
                    .Read()
                Loop Until .Name = "component"
            End With
        Catch ex As Exception
            ' Reader errors such as malformed XML and conversion errors end up here; the exception
            ' itself is discarded and only HasError reaches the caller.
            Return OperationStatus.HasError
        End Try
        Return OperationStatus.Succesful
    End Function

#Region "Connection"
    ''' <summary>
    ''' Reads one connection element, starting on its start tag, and passes each non-empty component
    ''' child to ReadShipComponent, which may read further connections in turn. This mutual
    ''' recursion walks the whole nested component tree. Returns with the reader on the connection
    ''' end tag.
    ''' </summary>
    Private Function ReadShipConnection( _
      ByVal reader As Xml.XmlTextReader, _
      ByVal ship As user_trade_ship _
    ) As OperationStatus
        Try
            With reader
                .Read()
                Do
                    If .IsStartElement() = True And .IsEmptyElement = False Then
                        Select Case .Name
                            Case "component"
                                If .IsEmptyElement = False Then
                                    ' The reader is still on the component start tag, where
                                    ' ReadShipComponent reads its class and macro attributes
                                    ' before reading through to the component's end tag.
                                    Dim ReadProgramStatus As OperationStatus = ReadShipComponent(reader, ship)
                                    If ReadProgramStatus <> OperationStatus.Succesful Then Return ReadProgramStatus
                                    GoTo connection_next_element
                                End If
                            Case Else
                                If .IsEmptyElement = True Then
                                    GoTo connection_next_element
                                End If
                                .Skip()
                                Continue Do
                        End Select
                    End If
connection_next_element:
                    .Read()
                Loop Until .Name = "connection"
            End With
        Catch ex As Exception
            Return OperationStatus.HasError
        End Try
        Return OperationStatus.Succesful
    End Function
#End Region
#Region "Components"
    ''' <summary>
    ''' Reads one component element from its start tag to its end tag. Player and buildmodule
    ''' components go to dedicated readers that read through the element themselves. Any other
    ''' component has its nested connections followed recursively and its cargo summary added to the
    ''' ship.
    ''' </summary>
    Private Function ReadShipComponent( _
      ByVal reader As Xml.XmlTextReader, _
      ByVal ship As user_trade_ship _
    ) As OperationStatus
        Try
            With reader
                Dim ClassX As String
                Dim Macro As String
                ' Class and macro must be read while the reader is still on the start tag; after
                ' the first Read, GetAttribute would refer to a child node.
                ClassX = .GetAttribute("class")
                Macro = .GetAttribute("macro")
                ' A component counts as the player only when both class and macro are player; its
                ' unlocks are read into PlayerModifiers and the ship is not passed on.
                If ClassX = "player" And Macro = "player" Then
                    Dim ReadStatus As OperationStatus = ReadPlayerComponent(reader)
                    If ReadStatus <> OperationStatus.Succesful Then Return ReadStatus
                    ' The delegated reader has already read through to the end tag, so the generic
                    ' child loop is bypassed; running it would read past this component into the
                    ' parent's content.
                    GoTo ship_component_end
                End If
                If ClassX = "buildmodule" Then
                    ' A buildmodule component is read only for its connection ids, which become
                    ' build anchors on the ship.
                    Dim ReadStatus As OperationStatus = ReadShipBuildmodule(reader, ship)
                    If ReadStatus <> OperationStatus.Succesful Then Return ReadStatus
                    GoTo ship_component_end
                End If
                ' Generic component: step inside, handle connections and cargo, and skip
                ' everything else.
                .Read()
                Do
                    If .IsStartElement() = True And .IsEmptyElement = False Then
                        Select Case .Name
                            Case "connections"
                                .Read()
                                Do
                                    If .IsStartElement() = True And .IsEmptyElement = False Then
                                        Select Case .Name
                                            Case "connection"
                                                ' Nested connections recurse through
                                                ' ReadShipConnection with the same ship, which is
                                                ' how cargo deep in the tree reaches it.
                                                Dim ReadStatus As OperationStatus = ReadShipConnection(reader, ship)
                                                If ReadStatus <> OperationStatus.Succesful Then Return ReadStatus
                                                GoTo ship_component_next_element
                                            Case Else
                                                If .IsEmptyElement = True Then
                                                    GoTo ship_component_next_element
                                                End If
                                                .Skip()
                                                Continue Do
                                        End Select
                                    End If
ship_component_next_element:
                                    .Read()
                                Loop Until .Name = "connections"
                            ' Cargo is read through its summary child, whose ware elements carry a
                            ' ware id and an amount.
                            Case "cargo"
                                If .IsEmptyElement = False Then
                                    .Read()
                                    Do
                                        If .IsStartElement() = True Then
                                            Select Case .Name
                                                Case "summary"
                                                    ' An empty summary has no wares and is passed over.
                                                    If Not .IsEmptyElement Then
                                                        .Read()
                                                        Do
                                                            If .IsStartElement() = True Then
                                                                Select Case .Name
                                                                    Case "ware"
                                                                        Dim ware As String = .GetAttribute("ware")
                                                                        ' The amount text is converted implicitly to Long;
                                                                        ' text that cannot be converted raises an exception
                                                                        ' that ends the whole read with HasError.
                                                                        Dim amount As Long = .GetAttribute("amount")
                                                                        ' Wares held in the two fuel storage macros are not
                                                                        ' passed on. For example, a fuel storage reporting
                                                                        ' 500 units adds nothing, while any other storage
                                                                        ' reporting 500 units passes 500 to AddWare. Nothing
                                                                        ' is added when no ship is given.
                                                                        If Not ship Is Nothing AndAlso _
                                                                          (Macro <> "storage_ship_l_fuel_01_macro" And _
                                                                          Macro <> "storage_ship_xl_fuel_01_macro") _
                                                                        Then
                                                                            ship.AddWare(ware, amount)
                                                                        End If
                                                                    Case Else
                                                                        If .IsEmptyElement = True Then
                                                                            GoTo ware_next_element
                                                                        End If
                                                                        .Skip()
                                                                        Continue Do
                                                                End Select
                                                            End If
ware_next_element:
                                                            .Read()
                                                        Loop Until .Name = "summary"
                                                    End If
                                                Case Else
                                                    If .IsEmptyElement = True Then
                                                        GoTo ship_component_cargo_next_element_2
                                                    End If
                                                    .Skip()
                                                    Continue Do
                                            End Select
                                        End If
ship_component_cargo_next_element_2:
                                        .Read()
                                    Loop Until .Name = "cargo"
                                Else
                                    .Skip()
                                    Continue Do
                                End If
                            Case Else
                                If .IsEmptyElement = True Then
                                    GoTo ship_component_next_element_2
                                End If
                                .Skip()
                                Continue Do
                        End Select
                    End If
ship_component_next_element_2:
                    .Read()
                Loop Until .Name = "component"
ship_component_end:
            End With
        Catch ex As Exception
            Return OperationStatus.HasError
        End Try
        Return OperationStatus.Succesful
    End Function

#Region "Buildmodule"
    ''' <summary>
    ''' Reads a buildmodule component from its start tag and records one build anchor per connection
    ''' child on the ship. Returns on the component end tag, or at once for an empty element.
    ''' </summary>
    Private Function ReadShipBuildmodule(ByVal reader As Xml.XmlTextReader, ByVal ship As user_trade_ship) As OperationStatus
        Try
            With reader
                Dim StationId As String = .GetAttribute("id")
                ' An empty buildmodule has no end tag; reading on would walk into the parent's
                ' content, so the reader stays on it and the caller's Read moves past it.
                If .IsEmptyElement Then GoTo ship_buildmodule_end
                .Read()
                Do
                    If .IsStartElement() = True Then
                        Select Case .Name
                            Case "connections"
                                If .IsEmptyElement = False Then
                                    .Read()
                                    Do
                                        If .IsStartElement() = True Then
                                            Select Case .Name
                                                Case "connection"
                                                    Dim cid As String = .GetAttribute("connection")
                                                    Dim cstackid As String = .GetAttribute("id")
                                                    ' Ship may be Nothing on this path, in which case
                                                    ' no anchor is stored.
                                                    If Not ship Is Nothing Then
                                                        ' The anchor collection is created on first use;
                                                        ' later anchors from this or other buildmodules of
                                                        ' the same ship are appended to it.
                                                        If ship.Buildanchors Is Nothing Then ship.Buildanchors = New Collection
                                                        ' Each anchor stores the connection's id attribute;
                                                        ' the Collection is filled without keys, so repeated
                                                        ' ids are kept as separate anchors.
                                                        ship.Buildanchors.Add(New user_buildanchor With {.Id = cstackid})
                                                    End If
                                                    ' An empty connection goes to the Read; a non-empty
                                                    ' one is skipped as a whole, and its children are
                                                    ' not looked at.
                                                    If .IsEmptyElement Then GoTo ship_buildmodule_connection_next_element
                                                    .Skip()
                                                    Continue Do
                                                Case Else
                                                    If .IsEmptyElement = True Then
                                                        GoTo ship_buildmodule_connection_next_element
                                                    End If
                                                    .Skip()
                                                    Continue Do
                                            End Select
                                        End If
ship_buildmodule_connection_next_element:
                                        .Read()
                                    Loop Until .Name = "connections"
                                End If
                            Case Else
                                If .IsEmptyElement = True Then
                                    GoTo ship_buildmodule_next_element
                                End If
                                .Skip()
                                Continue Do
                        End Select
                    End If
ship_buildmodule_next_element:
                    .Read()
                Loop Until .Name = "component"
ship_buildmodule_end:
            End With
        Catch ex As Exception
            Return OperationStatus.HasError
        End Try
        Return OperationStatus.Succesful
    End Function
#End Region
#End Region
#End Region

    ''' <summary>
    ''' Reads the player component from its start tag to its end tag and passes every non-empty
    ''' modifiers element inside unlocks to ReadPlayerModifiers; everything else under the player is
    ''' skipped.
    ''' </summary>
    Public Function ReadPlayerComponent(ByVal reader As Xml.XmlTextReader) As OperationStatus
        Try
            With reader
                .Read()
                Do
                    If .IsStartElement() = True And .IsEmptyElement = False Then
                        Select Case .Name
                            Case "unlocks"
                                .Read()
                                Do
                                    If .IsStartElement() = True And .IsEmptyElement = False Then
                                        Select Case .Name
                                            Case "modifiers"
                                                ' Returns on the modifiers end tag, and the Read at
                                                ' the label then moves past it.
                                                Dim ReadStatus As OperationStatus = ReadPlayerModifiers(reader)
                                                If ReadStatus <> OperationStatus.Succesful Then Return ReadStatus
                                                GoTo player_component_unlock_next_element
                                            Case Else
                                                If .IsEmptyElement = True Then
                                                    GoTo player_component_unlock_next_element
                                                End If
                                                .Skip()
                                                Continue Do
                                        End Select
                                    End If
player_component_unlock_next_element:
                                    .Read()
                                Loop Until .Name = "unlocks"
                            Case Else
                                If .IsEmptyElement = True Then
                                    GoTo player_component_next_element
                                End If
                                .Skip()
                                Continue Do
                        End Select
                    End If
player_component_next_element:
                    .Read()
                Loop Until .Name = "component"
            End With
        Catch ex As Exception
            Return OperationStatus.HasError
        End Try
        Return OperationStatus.Succesful
    End Function

    ''' <summary>
    ''' Reads one modifiers element from its start tag and adds each modifier with a positive amount
    ''' to PlayerModifiers. A modifier is either an empty element carrying entity, name, type and
    ''' amount itself, or a non-empty element carrying a faction, with commission or discount
    ''' children that supply name and amount.
    ''' </summary>
    Public Function ReadPlayerModifiers(ByVal reader As Xml.XmlTextReader) As OperationStatus
        Try
            With reader
                .Read()
                Do
                    If .IsStartElement() Then
                        Select Case .Name
                            Case "modifier"
                                ' These values are reset for every modifier, so nothing carries
                                ' over from one modifier to the next; a value that a modifier's
                                ' form does not supply stays empty, such as Entity in the faction
                                ' form and Faction in the attribute form.
                                Dim Entity As String = ""
                                Dim Name As String = ""
                                Dim Type As user_modifier.ModifierType = user_modifier.ModifierType.None
                                Dim _Type As String = ""
                                Dim Amount As Double = 0
                                Dim Faction As String = ""
                                If .IsEmptyElement = True Then
                                    Entity = .GetAttribute("entity")
                                    Name = .GetAttribute("name")
                                    _Type = .GetAttribute("type")
                                    ' Type texts other than commission and discount leave the type
                                    ' as None; such a modifier is still added if its amount is
                                    ' positive.
                                    Select Case _Type
                                        Case "commission"
                                            Type = user_modifier.ModifierType.Commission
                                        Case "discount"
                                            Type = user_modifier.ModifierType.Discouint
                                    End Select
                                    ' Val reads the leading number in the text, with a period as
                                    ' decimal separator, and returns 0 when there is none. For
                                    ' example, amount="0.15" gives 0.15 and amount="1,5" gives 1.
                                    Amount = Val(.GetAttribute("amount"))
                                Else
                                    Faction = .GetAttribute("faction")
                                    .Read()
                                    Do
                                        If .IsStartElement() Then
                                            Select Case .Name
                                                ' If several commission or discount children appear,
                                                ' each one overwrites the values of the one before,
                                                ' so only the last reaches PlayerModifiers.
                                                Case "commission"
                                                    Name = .GetAttribute("name")
                                                    _Type = .GetAttribute("type")
                                                    Type = user_modifier.ModifierType.Commission
                                                    Amount = Val(.GetAttribute("amount"))
                                                    GoTo player_modifiers_next_element
                                                Case "discount"
                                                    Name = .GetAttribute("name")
                                                    _Type = .GetAttribute("type")
                                                    Type = user_modifier.ModifierType.Discouint
                                                    Amount = Val(.GetAttribute("amount"))
                                                    GoTo player_modifiers_next_element
                                                Case Else
                                                    ' Empty unknown children fall through to the Read;
                                                    ' non-empty ones are skipped with their content.
                                                    If Not .IsEmptyElement Then
                                                        .Skip()
                                                        Continue Do
                                                    End If
                                            End Select
                                        End If
player_modifiers_next_element:
                                        .Read()
                                    Loop Until .Name = "modifier"
                                End If
                                ' The amount acts as the filter: zero, negative or non-numeric
                                ' amounts drop the modifier, so amount="-0.1" or amount="abc" adds
                                ' nothing.
                                If Amount > 0 Then
                                    ' PlayerModifiers lives outside this method, so modifiers
                                    ' build up across every modifiers element read during the
                                    ' load.
                                    PlayerModifiers.Add(Entity, Name, Type, Amount, Faction)
                                End If
                            Case Else
                                If .IsEmptyElement = True Then
                                    GoTo player_modifiers_next_element_2
                                End If
                                .Skip()
                                Continue Do
                        End Select
                    End If
player_modifiers_next_element_2:
                    .Read()
                Loop Until .Name = "modifiers"
            End With
        Catch ex As Exception
            Return OperationStatus.HasError
        End Try
        Return OperationStatus.Succesful
    End Function

#Region "Bilanzen"
#Region "Zone"
    'Liefert Bilanzen für alle Waren in einem Sektor und gibt diese zurück
    Public Function Zone_Balance( _
      ByVal Zone As xr_universe_zone, _
      ByVal Time As Integer, _
      ByVal UserStations As Boolean, _
      ByVal NPCStations As Boolean, _
      ByVal CheckReputation As Boolean, _
      Optional ByVal Offers As Boolean = False, _
      Optional ByVal OnlyProducingFabrics As Boolean = True, _
      Optional ByVal AveragePriceCheckMask As String = "" _
    ) As Collection
        ' Returns Nothing only for a missing zone; a zone with no matching stations yields an
        ' empty collection. Otherwise one merged item per ware is returned, summing credit and
        ' debit over the selected station groups.
        If Zone Is Nothing Then Return Nothing
        Dim b_onlist As Boolean = False
        ' Result items are keyed by ware id, so callers can look a ware up directly; each key is
        ' added once, because a new item is added only after the search below finds no match.
        Dim resultlist As New Collection
        Dim resultitem As user_balance_item = Nothing
        Dim stationbalance As Collection = Nothing
        'NPC-Stationen
        If NPCStations = True Then
            For Each cStation As xr_universe_npc_station In Zone.NPC_Stations
                ' NPC stations without a station object contribute nothing.
                If Not cStation.Station Is Nothing Then
                    ' With reputation checking on, a station whose owner faction's relation to the
                    ' player is at or below relationEnemyForPlayer is left out; if the faction
                    ' lookup yields Nothing, the station still counts.
                    If CheckReputation = True AndAlso Not cStation.Owner Is Nothing Then
                        Dim cFaction As xr_universe_faction = Form_Main.SelectedUniverse.Galaxy.Factions(cStation.Owner)
                        If Not cFaction Is Nothing AndAlso cFaction.Relation("player") <= relationEnemyForPlayer Then GoTo naechste_npcstation
                    End If
                    ' Offers mode asks the station for its offers filtered by
                    ' AveragePriceCheckMask and does not pass Time; otherwise the balance for Time
                    ' is computed with OnlyProducingFabrics passed through.
                    If Offers = True Then
                        stationbalance = cStation.Station.Balance_Offers(AveragePriceCheckMask)
                    Else
                        stationbalance = cStation.Station.Balance_New(Time, True, OnlyProducingFabrics)
                    End If
                    If Not stationbalance Is Nothing Then
                        For Each userware As user_balance_item In stationbalance
                            'Check if current ware is already in list
                            b_onlist = False
                            ' After Exit For, resultitem still refers to the matched item, which
                            ' the Else branch below updates; without a match it is replaced by a
                            ' new item.
                            For Each resultitem In resultlist
                                If resultitem.Ware.Id = userware.Ware.Id Then
                                    b_onlist = True
                                    Exit For
                                End If
                            Next
                            'Create or add item
                            If b_onlist = False Then
                                ' A new item is built instead of storing the station's own item,
                                ' so later additions change only the merged total. Example:
                                ' station A gives energy credit 100 and debit 0, station B credit
                                ' 0 and debit 40; the result holds one energy item with credit 100
                                ' and debit 40.
                                resultitem = New user_balance_item
                                resultitem.Credit = userware.Credit
                                resultitem.Debit = userware.Debit
                                ' Every merged item is stamped with the requested Time, in offers
                                ' mode too.
                                resultitem.Time = Time
                                resultitem.Ware = userware.Ware
                                resultlist.Add(resultitem, userware.Ware.Id)
                            Else
                                resultitem.Credit += userware.Credit
                                resultitem.Debit += userware.Debit
                            End If
                        Next
                    End If
                End If
' Jumping here acts as a continue and moves on to the next NPC station.
naechste_npcstation:
            Next
            'Buildcons
            For Each cBuildcon As xr_universe_buildcon In Zone.BuildconsNPC
                ' NPC build constructions are merged like NPC stations, through the station
                ' attached to each, under the same reputation filter.
                If Not cBuildcon.NPC_Station Is Nothing AndAlso Not cBuildcon.NPC_Station.Station Is Nothing Then
                    If CheckReputation = True AndAlso Not cBuildcon.NPC_Station.Owner Is Nothing Then
                        Dim cFaction As xr_universe_faction = Form_Main.SelectedUniverse.Galaxy.Factions(cBuildcon.NPC_Station.Owner)
                        If Not cFaction Is Nothing AndAlso cFaction.Relation("player") <= relationEnemyForPlayer Then GoTo naechste_buildcon
                    End If
                    If Offers = True Then
                        stationbalance = cBuildcon.NPC_Station.Station.Balance_Offers(AveragePriceCheckMask)
                    Else
                        stationbalance = cBuildcon.NPC_Station.Station.Balance_New(Time, True, OnlyProducingFabrics)
                    End If
                    If Not stationbalance Is Nothing Then
                        For Each userware As user_balance_item In stationbalance
                            'Check if current ware is already in list
                            b_onlist = False
                            For Each resultitem In resultlist
                                If resultitem.Ware.Id = userware.Ware.Id Then
                                    b_onlist = True
                                    Exit For
                                End If
                            Next
                            'Create or add item
                            If b_onlist = False Then
                                resultitem = New user_balance_item
                                resultitem.Credit = userware.Credit
                                resultitem.Debit = userware.Debit
                                resultitem.Time = Time
                                resultitem.Ware = userware.Ware
                                resultlist.Add(resultitem, userware.Ware.Id)
                            Else
                                resultitem.Credit += userware.Credit
                                resultitem.Debit += userware.Debit
                            End If
                        Next
                    End If
                End If
naechste_buildcon:
            Next
        End If
        'Spieler-Stationen
        If UserStations = True AndAlso Not Form_Main.SelectedComplex Is Nothing Then
            ' Player stations come only from the selected complex, looked up by the zone's key;
            ' without a selected complex they are left out even when UserStations is true.
            Dim zonestations As Collection = Form_Main.SelectedComplex.StationsByZone(Zone.Key)
            If Not zonestations Is Nothing Then
                For Each cStation As user_station In zonestations
                    ' Only stations marked both used and existing contribute; outside offers mode
                    ' only their existing stages are counted, and reputation is not checked.
                    If cStation.Used = True AndAlso cStation.Exists = True Then
                        If Offers = True Then
                            stationbalance = cStation.Balance_Offers(AveragePriceCheckMask)
                        Else
                            stationbalance = cStation.Balance_ForExistsStages(Time, OnlyProducingFabrics)
                        End If
                        If Not stationbalance Is Nothing Then
                            For Each userware As user_balance_item In stationbalance
                                'Check if current ware is already in list
                                b_onlist = False
                                For Each resultitem In resultlist
                                    If resultitem.Ware.Id = userware.Ware.Id Then
                                        b_onlist = True
                                        Exit For
                                    End If
                                Next
                                'Create or add item
                                If b_onlist = False Then
                                    resultitem = New user_balance_item
                                    resultitem.Credit = userware.Credit
                                    resultitem.Debit = userware.Debit
                                    resultitem.Time = Time
                                    resultitem.Ware = userware.Ware
                                    resultlist.Add(resultitem, userware.Ware.Id)
                                Else
                                    resultitem.Credit += userware.Credit
                                    resultitem.Debit += userware.Debit
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If
        ' The collection holds items from every included source, merged per ware in the order each
        ' ware was first met.
        Return resultlist
    End Function
#End Region
#End Region

End Module
