' Reads game XML files with forward-only XmlTextReader instances and fills shared state: ship
' definitions with cargo storages, per-ship counts of primary wares, component parts, the
' temporary zone with its build connections, and factions with their relations. Read_Ship starts a
' chain: storage connections are resolved through Get_IndexedFiles into Read_Ship_Storages, whose
' cargo connections lead to Read_Ship_Cargobay, which adds storages to the same ship object. A
' ship enters TransportShips only after that chain has given it a Storages collection and its Id
' is not already present. Read_Component_Part, Read_Macro and Read_Factions each write to their
' own target: Component.Parts, TempZone or StandartGalaxy.Factions.
Imports System.IO
Imports System.Xml

Partial Module xr
	''' <summary>
	''' For each connection whose first child carries a ref, every primary resource of that ware's
	''' first entry adds 1 to its count in ware_production. For example, two connections that both
	''' reference a ware whose primary list holds one resource give that resource an Amount of 2.
	''' Because ware_production is passed ByRef, one instance can collect counts across calls.
	''' </summary>
	Private Sub Read_Ship(ByVal filePath As String, ByRef ware_production As xr_ware_production)
		' A missing file adds nothing and raises nothing.
		If Not File.Exists(filePath) Then Exit Sub
		Dim WareAdd As String = ""
		Dim reader As New XmlTextReader(filePath)
		reader.WhitespaceHandling = WhitespaceHandling.None
		' With no resolver, external DTDs and entities referenced by the file are not fetched.
		reader.XmlResolver = Nothing
		Try
			With reader
				.MoveToContent()
				' push_ship stays Nothing until a ship-class macro appears, so identification and
				' storage handling are skipped for other macros.
				Dim push_ship As xr_ship = Nothing
				Dim macroId As String = Nothing
				Dim macroClass As String = Nothing
				Do While Not .EOF
					If .IsStartElement Then
						Select Case .Name
                            Case "macro" 'Ship
                                ' The class is lowercased, so "Ship_L" matches "ship_l" below.
                                macroClass = LCase(.GetAttribute("class"))
                                macroId = LCase(.GetAttribute("name"))
                                ' Only ship_m, ship_l and ship_xl create a ship. A macro with any
                                ' other class does not reset push_ship, so a ship created earlier
                                ' keeps receiving later data.
                                If macroClass = "ship_m" _
                                    Or macroClass = "ship_l" _
                                    Or macroClass = "ship_xl" _
                                    Then
                                    ' Each new ship macro replaces the previous object, so only
                                    ' the last ship in the file can be registered after the loop.
                                    push_ship = New xr_ship
                                    With push_ship
                                        .Id = macroId
                                        .ShipClass = macroClass
                                    End With
                                End If
							Case "identification"
								If Not push_ship Is Nothing Then
									With push_ship
										' Inside "With push_ship" the leading dot refers to the
										' ship, so the reader is named explicitly.
										.Name = reader.GetAttribute("name")
										.BaseName = reader.GetAttribute("basename")
										.Description = reader.GetAttribute("description")
									End With
								End If
							Case "connection"
								' Read moves onto the connection's first child, and that child's
								' ref attribute is the one used. An empty connection has no child,
								' so it is skipped.
								If Not .IsEmptyElement Then
									.Read()
									If .HasAttributes Then
										WareAdd = .GetAttribute("ref")
                                        'Ware production
                                        'One ship may have several cores of one type (one default set and storages with production resources like crystals or computronium fixed in scripts)
                                        Dim wareMacro As xr_ware = Get_WaresByRef(WareAdd)
                                        ' AndAlso stops Item(1) from being read on a missing ware.
                                        ' Only the ware's first entry supplies the primary list.
                                        If Not wareMacro Is Nothing AndAlso wareMacro.Item(1).Primary IsNot Nothing Then
                                            For Each wareRes As xr_ware_resource In wareMacro.Item(1).Primary
                                                Dim resWare As xr_ware_resource = Nothing
                                                ' A Nothing result is treated as "not yet counted"
                                                ' for this ware.
                                                resWare = ware_production(wareRes.Ware)
                                                If resWare Is Nothing Then
                                                    resWare = New xr_ware_resource
                                                    ' Amount counts connections that produce the ware,
                                                    ' not resource quantities.
                                                    resWare.Amount = 1
                                                    resWare.Ware = wareRes.Ware
                                                    ' The entry is keyed by ware id, so the lookup above
                                                    ' finds it on the next occurrence.
                                                    ware_production.Primary.Add(resWare, resWare.Ware)
                                                Else
                                                    resWare.Amount += 1
                                                End If
                                            Next
                                        End If
                                        If Not push_ship Is Nothing Then
                                            ' InStr returns the match position, and any non-zero
                                            ' position counts as True. A ref such as "storage_a"
                                            ' gives 1, so it is followed.
                                            If InStr(WareAdd, "storage") Then
                                                ' The ref is passed as a one-entry collection keyed
                                                ' by itself. Each returned string is used as a file
                                                ' path to parse.
                                                Dim StorageFile As Collection = Get_IndexedFiles(New Collection From {{WareAdd, WareAdd}}, FilesDestination)
                                                If Not IsNothing(StorageFile) Then
                                                    For Each fContent As String In StorageFile
                                                        'parse ship object
                                                        Read_Ship_Storages(fContent, push_ship)
                                                    Next
                                                End If
                                            End If
                                        End If
									End If
								End If
						End Select
					End If
					' This Read runs after every node. After a connection, the reader already
					' stands on the child, so it moves one node further.
					.Read()
				Loop
                ' Only a ship whose Storages collection exists at this point is registered.
                If Not push_ship Is Nothing AndAlso Not IsNothing(push_ship.Storages) Then
                    Dim ship_in_stock As Boolean = False
                    'Search for target ship in stock ship repository
                    If Not TransportShips Is Nothing Then
                        ' A linear search by Id keeps Collection.Add from failing on a key that is
                        ' already stored.
                        For Each oSearch As xr_ship In TransportShips
                            If oSearch.Id = push_ship.Id Then
                                ship_in_stock = True
                                Exit For
                            End If
                        Next
                    End If
                    If Not ship_in_stock Then
                        ' The shared collection is created on first use.
                        If IsNothing(TransportShips) Then TransportShips = New Collection
                        TransportShips.Add(push_ship, push_ship.Id)
                    End If
                End If
			End With
		Catch e As Exception
			' Errors end the file quietly. Counts already added to ware_production stay, and the
			' ship is not registered because registration runs only after the loop.
			reader.Close()
			Exit Sub
		End Try
		reader.Close()
	End Sub
	''' <summary>
	''' The ship is a reference type passed ByVal, so storages added deeper in the chain land on the
	''' caller's object. Only connections whose ref contains "cargo" are followed.
	''' </summary>
	Private Sub Read_Ship_Storages(ByVal filePath As String, ByVal ship As xr_ship)
		Dim reader As New XmlTextReader(filePath)
		reader.WhitespaceHandling = WhitespaceHandling.None
		reader.XmlResolver = Nothing
		Try
			With reader
				.MoveToContent()
				Dim aName As String
				Do While Not .EOF
					If .IsStartElement Then
						aName = .Name
						Select Case aName
							Case "connection"
								' The next node's ref names the cargo macro whose files are
								' resolved and parsed.
								If InStr(.GetAttribute("ref"), "cargo") Then
									.Read()
									Dim ware_add_ref As String = .GetAttribute("ref")
									Dim CargoFile As Collection = Get_IndexedFiles(New Collection From {{ware_add_ref, ware_add_ref}}, FilesDestination)
									If Not IsNothing(CargoFile) Then
										For Each fContent As String In CargoFile
											'parse ship's cargobay object
											Read_Ship_Cargobay(fContent, ship)
										Next
									End If
								End If
						End Select
					End If
					' Advances after every node, whether it was handled or not.
					.Read()
				Loop
			End With
		Catch e As Exception
			reader.Close()
			Exit Sub
		End Try
		reader.Close()
	End Sub
	''' <summary>
	''' Every cargo element with a positive max and non-empty tags adds one storage to the ship. For
	''' example, max="5000" tags="container" calls AddStorage(5000, "container"), while max="0" is
	''' ignored.
	''' </summary>
	Private Sub Read_Ship_Cargobay(ByVal filePath As String, ByVal ship As xr_ship)
		Dim reader As New XmlTextReader(filePath)
		reader.WhitespaceHandling = WhitespaceHandling.None
		reader.XmlResolver = Nothing
		Try
			With reader
				.MoveToContent()
				Dim aName As String
				Do While Not .EOF
					If .IsStartElement Then
						aName = .Name 'working at xml node
						Select Case aName
							Case "cargo"
								' A non-numeric max throws during the implicit conversion. The
								' Catch then ends this file, and storages already added are kept.
								Dim storageCargo As Long = .GetAttribute("max")
                                Dim storageTags As String = .GetAttribute("tags")
                                ' Len returns a number that acts as True when non-zero. Both
                                ' operands of And are always evaluated.
                                If storageCargo > 0 And Len(storageTags) Then
                                    ship.AddStorage(storageCargo, storageTags)
                                End If
						End Select
					End If
					.Read()
				Loop
			End With
		Catch e As Exception
			reader.Close()
			Exit Sub
		End Try
		reader.Close()
	End Sub
	''' <summary>
	''' Scans to the first macro element and builds a part object from its class. It replaces any
	''' entry in Component.Parts keyed by PartId, then copies attributes from the elements inside
	''' properties. It returns False for a missing file, an XML error during the scan, or an unknown
	''' class. If no macro is found, it returns True.
	''' </summary>
	Private Function Read_Component_Part(ByVal FilePath As String, ByVal Component As xr_component, ByVal PartId As String) As Boolean
		' Declared as Object, so every property set below is resolved at run time on the actual
		' part type.
		Dim macroPart As Object = Nothing
		If Not File.Exists(FilePath) Then
			' Warns the user with the missing path and reports failure.
			MsgBox(Localize.Text("[1001,302]: ") & vbLf & FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
			Return False
		End If
		Dim reader As New XmlTextReader(FilePath)
		reader.WhitespaceHandling = WhitespaceHandling.None
		reader.XmlResolver = Nothing
		' The outer loop lets the scan resume after a closing macro tag. Exit Do ends it after the
		' first macro that has been handled.
		Do While Not reader.EOF
			With reader
				Try
					' The condition matches both opening and closing macro tags. IsStartElement
					' below tells them apart.
					Do
						.Read()
					Loop Until .Name = "macro" Or .EOF
				Catch ex As XmlException
					MsgBox(Localize.Text("[1001,301]: ") & vbLf & ex.Message, MsgBoxStyle.Critical)
					reader.Close()
					Return False
				End Try
				If .IsStartElement Then
					' This comparison is case-sensitive, unlike the lowercased class test in
					' Read_Ship.
					Select Case .GetAttribute("class")
						Case "cargobay"
							macroPart = New xr_part_cargobay
						Case "shieldgenerator"
							macroPart = New xr_part_shieldgenerator
						Case "turret"
							macroPart = New xr_part_turret
						Case "dronelaunchpad"
							macroPart = New xr_part_dronelaunchpad
						Case "dockingbay"
							macroPart = New xr_part_dockingbay
						Case "missileturret"
							macroPart = New xr_part_missileturret
						Case Else
							' For an unknown class, nothing is added to Component.Parts.
							If Not IsNothing(reader) Then reader.Close()
							Return False
					End Select
					macroPart.PartClass = .GetAttribute("class")
                    macroPart.Id = PartId
                    'Connect child part to component which was given in parameters
                    If Not Component.Parts Is Nothing Then
                        For Each ePart As Object In Component.Parts
                            If ePart.Id = PartId Then
                                Component.Parts.Remove(PartId)
                                Exit For
                            End If
                        Next
                    End If
                    Component.Parts.Add(macroPart, PartId)
                    'From this place, reference to "MacroPart" (Originally, duplicated "push_part") shouldn't exist!
                    'All innocent Parts could be saved through "Component.Parts" collection
					macroPart = Component.Parts(PartId)
					' Moves to the opening properties tag. This assumes the macro contains one.
					Do
						.Read()
					Loop Until .Name = "properties" 'Center of attention
					.Read()
					' Each element before the closing properties tag is matched by name only. For
					' example, <cargo max="1000" tags="container"/> sets Cargo from "1000" and
					' Type from "container".
					Do
						Select Case .Name
							Case "cargo"
                                macroPart.Cargo = .GetAttribute("max")
                                macroPart.Type = .GetAttribute("tags")
							Case "hull"
                                macroPart.Hull = .GetAttribute("max")
							Case "identification"
                                macroPart.Name = .GetAttribute("name")
                                macroPart.Description = .GetAttribute("description")
							Case "recharge"
                                macroPart.Recharge = .GetAttribute("max")
                                macroPart.Rate = .GetAttribute("rate")
                                macroPart.Delay = .GetAttribute("delay")
							Case "rotationspeed"
								macroPart.RotationSpeed = .GetAttribute("max")
							Case "storage"
								macroPart.Capacity = .GetAttribute("capacity")
						End Select
						.Read()
					Loop Until .Name = "properties" 'Out of attention
					Exit Do
				End If
			End With
		Loop
        If Not IsNothing(reader) Then reader.Close()
        Return True
    End Function
    ''' <summary>
    ''' Looks inside a macros root for the macro named "tempzone" with class "zone". It builds
    ''' TempZone from that macro's name and its build connections. Returns False for a missing file
    ''' or any exception, and True otherwise, including when the root is not macros.
    ''' </summary>
    Private Function Read_Macro(filePath As String) As Boolean
        Dim reader As XmlTextReader = Nothing
        If Not File.Exists(filePath) Then
            MsgBox(Localize.Text("[1001,302]: ") & vbLf & filePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return False
        End If
        reader = New XmlTextReader(filePath)
        reader.WhitespaceHandling = WhitespaceHandling.None
        reader.XmlResolver = Nothing
        Do While Not reader.EOF
            Try
                With reader
                    .MoveToContent()
                    ' If the root is not macros, nothing is read.
                    If .IsStartElement And .Name = "macros" Then
                        Do
                            .Read()
                            If .IsStartElement Then
                                Select Case .Name
                                    Case "macro"
                                        Dim macroTempZoneName As String = .GetAttribute("name")
                                        Dim macroTempZoneClass As String = .GetAttribute("class")
                                        ' This is an exact, case-sensitive match. Each matching
                                        ' macro replaces TempZone with a new zone.
                                        If macroTempZoneName = "tempzone" And macroTempZoneClass = "zone" Then
                                            TempZone = New xr_universe_zone
                                            TempZone.Id = macroTempZoneName
                                            If Not .IsEmptyElement Then
                                                Do
                                                    .Read()
                                                    If .IsStartElement Then
                                                        Select Case .Name
                                                            Case "properties"
                                                                If Not .IsEmptyElement Then
                                                                    Do
                                                                        .Read()
                                                                        If .IsStartElement Then
                                                                            Select Case .Name
                                                                                Case "identification"
                                                                                    TempZone.Name = .GetAttribute("name")
                                                                                Case Else
                                                                                    ' Skip passes over a whole subtree, so nested
                                                                                    ' elements sharing a terminator name do not end the
                                                                                    ' loop early.
                                                                                    If Not .IsEmptyElement Then .Skip()
                                                                            End Select
                                                                        End If
                                                                    Loop Until .Name = "properties"
                                                                End If
                                                            Case "connections"
                                                                If Not .IsEmptyElement Then
                                                                    Do
                                                                        .Read()
                                                                        If .IsStartElement Then
                                                                            Select Case .Name
                                                                                Case "connection"
                                                                                    Dim connRef As String = .GetAttribute("ref")
                                                                                    ' Refs containing "buildcon" are recorded.
                                                                                    ' "buildconnpc01" also contains "buildconnpc", so it
                                                                                    ' goes to BuildconsNPC, while "buildcon01" goes to
                                                                                    ' Buildcons.
                                                                                    If InStr(connRef, "buildcon") Then
                                                                                        ' Build connections without child elements are not
                                                                                        ' recorded.
                                                                                        If Not .IsEmptyElement Then
                                                                                            Dim macroTempZoneBuildcon As New xr_universe_buildcon
                                                                                            macroTempZoneBuildcon.Key = connRef
                                                                                            Do
                                                                                                .Read()
                                                                                                If .IsStartElement Then
                                                                                                    Select Case .Name
                                                                                                        Case "offset"
                                                                                                            Dim buildconPos As New xr_universe_position
                                                                                                            If Not .IsEmptyElement Then
                                                                                                                Do
                                                                                                                    .Read()
                                                                                                                    If .IsStartElement Then
                                                                                                                        Select Case .Name
                                                                                                                            Case "position"
                                                                                                                                ' Val uses a period as the decimal separator
                                                                                                                                ' regardless of culture and yields 0 for non-numeric
                                                                                                                                ' text. For example, "12.5" gives 12.5.
                                                                                                                                buildconPos.X = Val(reader.GetAttribute("x"))
                                                                                                                                buildconPos.Y = Val(reader.GetAttribute("y"))
                                                                                                                                buildconPos.Z = Val(reader.GetAttribute("z"))
                                                                                                                            Case Else
                                                                                                                                If Not .IsEmptyElement Then .Skip()
                                                                                                                        End Select
                                                                                                                    End If
                                                                                                                Loop Until .Name = "offset"
                                                                                                            End If
                                                                                                            ' A build connection without an offset keeps a
                                                                                                            ' position left at its defaults.
                                                                                                            macroTempZoneBuildcon.Position = buildconPos
                                                                                                        Case Else
                                                                                                            If Not .IsEmptyElement Then .Skip()
                                                                                                    End Select
                                                                                                End If
                                                                                            Loop Until .Name = "connection"
                                                                                            macroTempZoneBuildcon.Zone = TempZone
                                                                                            If InStr(connRef, "buildconnpc") Then
                                                                                                ' A repeated key makes Add throw. The Catch below
                                                                                                ' then returns False.
                                                                                                TempZone.BuildconsNPC.Add(macroTempZoneBuildcon, macroTempZoneBuildcon.Key)
                                                                                            Else
                                                                                                TempZone.Buildcons.Add(macroTempZoneBuildcon, macroTempZoneBuildcon.Key)
                                                                                            End If
                                                                                        End If
                                                                                    Else
                                                                                        ' Other connections are skipped by reading until the
                                                                                        ' depth returns to the connection's own level, which
                                                                                        ' happens at its closing tag. For example, a
                                                                                        ' connection at depth 4 stops at </connection> after
                                                                                        ' its depth-5 children.
                                                                                        If Not .IsEmptyElement Then
                                                                                            Dim connDepth As Integer = .Depth
                                                                                            Do
                                                                                                .Read()
                                                                                            Loop Until .Depth = connDepth
                                                                                        End If
                                                                                    End If
                                                                                Case Else
                                                                                    If Not .IsEmptyElement Then .Skip()
                                                                            End Select
                                                                        End If
                                                                    Loop Until .Name = "connections"
                                                                End If
                                                            Case Else
                                                                If Not .IsEmptyElement Then .Skip()
                                                        End Select
                                                    End If
                                                Loop Until .Name = "macro"
                                            End If
                                        Else
                                            If Not .IsEmptyElement Then .Skip()
                                        End If
                                    Case Else
                                        If Not .IsEmptyElement Then .Skip()
                                End Select
                            End If
                        Loop Until .Name = "macros"
                        ' After the closing macros tag, the outer loop ends.
                        Exit Do 'Stop process
                    Else
                        Exit Do
                    End If
                End With
            Catch msg As Exception
                ' Any error closes the file and reports failure. A TempZone built so far remains
                ' assigned.
                reader.Close()
                Return False
            End Try
        Loop
        reader.Close()
        Return True
    End Function
	''' <summary>
	''' Handles a root named factions or a diff root. A faction element creates a new faction in
	''' StandartGalaxy.Factions. An add element whose sel names a faction selects an existing
	''' faction, so the relations and relation elements that follow apply to it. Any error returns
	''' False.
	''' </summary>
	Private Function Read_Factions(filePath As String) As Boolean
		Dim reader As XmlTextReader = Nothing
		Dim faction_group As String = Nothing
		Dim TempFaction As xr_universe_faction = Nothing
		If Not File.Exists(filePath) Then
			MsgBox(Localize.Text("[1001,302]: ") & vbLf & filePath, MsgBoxStyle.Exclamation, Application.ProductName)
			Return False
		End If
		reader = New XmlTextReader(filePath)
		reader.WhitespaceHandling = WhitespaceHandling.None
		reader.XmlResolver = Nothing
		Try
			With reader
				.MoveToContent()
				Do While Not .EOF
					If .IsStartElement Then
						Select Case .Name
							Case "factions"
								' The group name is kept so that the inner loop stops at this
								' root's closing tag.
								faction_group = "factions"
							Case "diff"
								faction_group = "diff"
							Case Else
								faction_group = Nothing
						End Select
						If Not faction_group Is Nothing Then
							.Read()
							Do
								If .IsStartElement Then
									Select Case .Name
										Case "add"
											If .IsStartElement Then
												Dim addSel As String = .GetAttribute("sel")
												' The jump lands on the Read, so the unrelated add
												' element is simply passed.
												If InStr(addSel, "/factions") = 0 Then GoTo ExitSearch
												' Cleared first, so an add that does not name a
												' faction leaves no target. A relation that follows
												' would then throw and return False.
												TempFaction = Nothing
												If InStr(addSel, "/faction[@id=") = 0 Then GoTo ExitSearch
												' The id lies between the first and last single
												' quote. For sel "/factions/faction[@id='argon']",
												' Start is 23 and Finish is 29, so Mid takes 5
												' characters from position 24, giving "argon". A sel
												' without single quotes makes Mid throw.
												Dim Start As Integer = InStr(addSel, "'")
												Dim Finish As Integer = InStrRev(addSel, "'")
												Dim TempId As String = Mid(addSel, Start + 1, Finish - Start - 1)
												' An id that is not in the collection makes the
												' keyed lookup throw, which returns False.
												TempFaction = StandartGalaxy.Factions(TempId)
											End If
										Case "faction"
											If .IsStartElement Then
												TempFaction = New xr_universe_faction
												TempFaction.Id = .GetAttribute("id")
												Dim faction_name As String = .GetAttribute("name")
												' GetAttribute returns Nothing for an absent
												' attribute, so the name is set only when the
												' attribute exists.
												If Not faction_name Is Nothing Then TempFaction.Name = faction_name
												Dim faction_shortname = .GetAttribute("shortname")
												If Not faction_shortname Is Nothing Then TempFaction.ShortName = faction_shortname
												TempFaction.Description = .GetAttribute("description")
												If IsNothing(StandartGalaxy.Factions) Then StandartGalaxy.Factions = New Collection
												' The faction collection is created on first use. A
												' repeated faction id makes Add throw, which returns
												' False.
												StandartGalaxy.Factions.Add(TempFaction, TempFaction.Id)
											End If
										Case "relations"
											' Applies to the faction that was last created or
											' selected.
											If .IsStartElement Then TempFaction.RelationLocked = CInt(.GetAttribute("locked"))
										Case "relation"
											If .IsStartElement Then
												Dim rel_faction As String = .GetAttribute("faction")
												' Val turns a non-numeric relation into 0. For
												' example, "-0.5" gives -0.5.
												Dim rel_value As Double = Val(.GetAttribute("relation"))
												TempFaction.SetRelation(rel_faction, rel_value)
											End If
									End Select
								End If
' Both jumps land here so that the Read always advances the reader.
ExitSearch:
								.Read()
							Loop Until .Name = faction_group
							' Only the first factions or diff group in the file is processed.
							Exit Do
						End If
					End If
					.Read()
				Loop
			End With
		Catch msg As Exception
			' The reader is closed before failure is reported. Factions added before the error
			' stay in the collection.
			If Not reader Is Nothing Then reader.Close()
			Return False
		End Try
		If Not reader Is Nothing Then reader.Close()
		Return True
	End Function
End Module
