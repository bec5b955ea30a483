' Reads XML macro and ship list files and fills station, component and ship data from them.
' Read_Station_Macro builds an xr_station from a macros file, sorting each connection into a
' sequence and a stage, and hands every component macro's files to Read_Station_Component. That
' method fills in the component's class, stats, productions and upgrades, and passes the files of
' each nested part to Read_Component_Part. Read_Ships walks a ship list and passes each ship
' macro's files to Read_Ship. All of them turn macro names into file paths through
' Get_IndexedFiles with FilesDestination, and productions and upgrades are added only for wares
' that Wares or Get_WaresByRef already return. Each file is read once, forward only, with an
' XmlTextReader that drops whitespace nodes.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.Collections.ObjectModel
Imports System.Windows.Forms

Partial Module xr

    ''' <summary>
    ''' Returns the parsed station, or Nothing when the file is missing (after a message box) or
    ''' when anything throws while parsing (with no message). Only the first top-level "macros"
    ''' element is read. Initialize is called only on a station that parsed without error, after the
    ''' reader has been closed.
    ''' </summary>
    Private Function Read_Station_Macro(ByVal filePath As String) As xr_station
        Dim reader As XmlTextReader = Nothing
        Dim station As xr_station = Nothing
        ' ref first holds the macro's name. It is then reused for each connection's ref, which
        ' keys the component inside its stage.
        Dim ref As String = Nothing

        If File.Exists(filePath) = False Then
            MsgBox(Localize.Text("[1001,302]: ") & ControlChars.Lf & filePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return Nothing
        End If

        ' With whitespace nodes removed, each Read lands on an element, text or end tag. Without
        ' this, a whitespace node could sit where a loop below expects the closing tag whose name
        ' ends it.
        reader = New XmlTextReader(filePath)
        reader.WhitespaceHandling = WhitespaceHandling.None

        Try
            With reader
                ' Moves past the declaration and any leading comments, so the first name test is
                ' made on the root element.
                .MoveToContent()
                While .EOF = False
                    If .IsStartElement = True Then
                        Select Case .Name
                            ' Every nested Do ... Loop Until below stops on the first node
                            ' carrying the enclosing element's name, which is normally that
                            ' element's end tag. Skip followed by Continue Do jumps past a whole
                            ' unwanted subtree and goes straight to the condition, so no extra
                            ' Read swallows the next sibling. Empty elements have no end tag, so
                            ' they fall through to the plain Read instead.
                            Case "macros"
                                .Read()
                                Do
                                    If .IsStartElement = True Then
                                        Select Case .Name
                                            Case "macro"
                                                ' Class is compared lower-cased, so "Station" or
                                                ' "OBJECT" also match. A macro of any other class is
                                                ' still read into the station when one already
                                                ' exists, because the test that follows checks
                                                ' station, not class.
                                                If (LCase(.GetAttribute("class")) = "station") Or (LCase(.GetAttribute("class")) = "object") Then
                                                    ref = .GetAttribute("name")
                                                    ' GetAttribute returns Nothing for an absent
                                                    ' attribute, so a matching macro without a name
                                                    ' creates no station and its content is skipped
                                                    ' unless an earlier macro made one.
                                                    If ref IsNot Nothing Then station = New xr_station With {.Macro = ref}
                                                End If

                                                If station IsNot Nothing Then
                                                    .Read()
                                                    Do
                                                        If .IsStartElement = True Then
                                                            Select Case .Name
                                                                Case "properties"
                                                                    ' An empty properties element has no children and no
                                                                    ' end tag. Exit Select leads to the Read at the
                                                                    ' bottom of the macro loop, which moves on to the
                                                                    ' next sibling.
                                                                    If .IsEmptyElement = True Then Exit Select

                                                                    .Read()
                                                                    Do
                                                                        If .IsStartElement = True Then
                                                                            Select Case .Name
                                                                                Case "identification"
                                                                                    ' Only the identification element's name and
                                                                                    ' description are taken from the station's
                                                                                    ' properties. Every other child is stepped over.
                                                                                    station.Name = .GetAttribute("name")
                                                                                    station.Description = .GetAttribute("description")
                                                                                Case Else
                                                                                    If .IsEmptyElement = False Then
                                                                                        .Skip()
                                                                                        Continue Do
                                                                                    End If
                                                                            End Select
                                                                        End If

                                                                        .Read()
                                                                    Loop Until .Name = "properties"

                                                                Case "connections"
                                                                    If .IsEmptyElement = True Then Exit Select

                                                                    .Read()
                                                                    Do
                                                                        If .IsStartElement = True Then
                                                                            Select Case .Name
                                                                                Case "connection"
                                                                                    ' This connection ref becomes both the component's
                                                                                    ' Connection and the key under which the component
                                                                                    ' is stored in its stage, so each stage holds at
                                                                                    ' most one component per connection.
                                                                                    ref = .GetAttribute("ref")

                                                                                    ' Each of these Dims has an initializer, so the
                                                                                    ' values reset for every connection. A build
                                                                                    ' element, stage or Primary flag from one connection
                                                                                    ' never carries over into the next.
                                                                                    If .IsEmptyElement = False Then
                                                                                        Dim Representation As xr_sequence = Nothing
                                                                                        Dim stageItem As xr_stage = Nothing
                                                                                        Dim Primary As Boolean = False
                                                                                        Dim stage_sequence As String = Nothing
                                                                                        Dim stageID As String = Nothing
                                                                                        Dim stagegroup As String = Nothing
                                                                                        Dim component As xr_component = Nothing
                                                                                        Dim componentID As String = Nothing

                                                                                        .Read()
                                                                                        Do
                                                                                            If .IsStartElement = True Then
                                                                                                Select Case .Name
                                                                                                    Case "build"
                                                                                                        ' The sequence is upper-cased, so "a" and "A" share
                                                                                                        ' one sequence, and the stage shift below applies to
                                                                                                        ' either.
                                                                                                        stage_sequence = UCase(.GetAttribute("sequence"))
                                                                                                        stageID = .GetAttribute("stage")
                                                                                                        stagegroup = .GetAttribute("group")
                                                                                                        ' Get-or-create: the station's indexer is expected
                                                                                                        ' to return Nothing for an unknown sequence id. A
                                                                                                        ' new sequence is then added under that id and
                                                                                                        ' fetched back.
                                                                                                        Representation = station(stage_sequence)
                                                                                                        If Representation Is Nothing Then
                                                                                                            station.Sequences.Add(New xr_sequence With {.Id = stage_sequence}, stage_sequence)
                                                                                                            Representation = station(stage_sequence)
                                                                                                        End If

                                                                                                        ' Only in sequence A is the stage number shifted up
                                                                                                        ' by one and stored back as text (Option Strict Off
                                                                                                        ' allows this). For example, sequence="a" stage="0"
                                                                                                        ' gives stage "1", the same stage the default path
                                                                                                        ' below uses when no build element comes first. A
                                                                                                        ' non-numeric stage here makes CInt throw, and the
                                                                                                        ' catch at the end then discards the whole station.
                                                                                                        If stage_sequence = "A" Then stageID = CInt(stageID) + 1
                                                                                                        stageItem = Representation(stageID)
                                                                                                        If stageItem Is Nothing Then
                                                                                                            Representation.Stages.Add(New xr_stage With {.Id = stageID, .Group = stagegroup}, stageID)
                                                                                                            stageItem = Representation(stageID)
                                                                                                            ' Primary becomes True only when this build element
                                                                                                            ' creates the stage and carries a tags attribute. It
                                                                                                            ' marks the component created from the macro that
                                                                                                            ' follows in the same connection.
                                                                                                            If .GetAttribute("tags") IsNot Nothing Then Primary = True
                                                                                                        End If
                                                                                                        If .IsEmptyElement = True Then Exit Select
                                                                                                        .Skip()
                                                                                                        Continue Do

                                                                                                    Case "macro"
                                                                                                        ' A macro with no build before it in the connection
                                                                                                        ' goes to sequence A, stage "1", group "default". A
                                                                                                        ' build element must therefore precede the macro if
                                                                                                        ' it is to place the component.
                                                                                                        If (Representation Is Nothing) Or (stageItem Is Nothing) Then
                                                                                                            stage_sequence = "A"
                                                                                                            stageID = "1"
                                                                                                            stagegroup = "default"
                                                                                                            Representation = station(stage_sequence)
                                                                                                            If Representation Is Nothing Then
                                                                                                                station.Sequences.Add(New xr_sequence With {.Id = stage_sequence}, stage_sequence)
                                                                                                                Representation = station(stage_sequence)
                                                                                                            End If
                                                                                                            stageItem = Representation(stageID)
                                                                                                            If stageItem Is Nothing Then
                                                                                                                Representation.Stages.Add(New xr_stage With {.Id = stageID, .Group = stagegroup}, stageID)
                                                                                                                stageItem = Representation(stageID)
                                                                                                            End If
                                                                                                        End If
                                                                                                        componentID = .GetAttribute("ref")
                                                                                                        If componentID IsNot Nothing Then
                                                                                                            ' Any component already stored under this connection
                                                                                                            ' ref is removed first, so the Add cannot collide on
                                                                                                            ' the key and the last macro for a connection wins.
                                                                                                            component = stageItem(ref)
                                                                                                            If component IsNot Nothing Then stageItem.Components.Remove(ref)
                                                                                                            stageItem.Components.Add(New xr_component With {.Id = componentID, .Connection = ref, .Primary = Primary}, ref)
                                                                                                            component = stageItem(ref)

                                                                                                            Dim stationPartFiles As New Collection
                                                                                                            Dim stationPartFile As Object

                                                                                                            ' Get_IndexedFiles gets a one-item collection
                                                                                                            ' holding the macro name. A Nothing result means no
                                                                                                            ' files were found, and reading is skipped. Every
                                                                                                            ' file returned is read into the same component, so
                                                                                                            ' later files can overwrite fields that earlier
                                                                                                            ' files set.
                                                                                                            stationPartFiles.Add(componentID, componentID)
                                                                                                            stationPartFiles = Get_IndexedFiles(stationPartFiles, FilesDestination)
                                                                                                            If stationPartFiles IsNot Nothing Then
                                                                                                                For Each stationPartFile In stationPartFiles
                                                                                                                    Read_Station_Component(stationPartFile, component)
                                                                                                                Next
                                                                                                            End If
                                                                                                        End If

                                                                                                        If .IsEmptyElement = True Then Exit Select
                                                                                                        .Read()
                                                                                                        Do
                                                                                                            If .IsStartElement = True Then
                                                                                                                Select Case .Name
                                                                                                                    Case "component"
                                                                                                                        ' A component child is used only when the macro
                                                                                                                        ' itself had no ref and so created no component. In
                                                                                                                        ' that case it creates the component and reads its
                                                                                                                        ' files the same way. Otherwise the element is
                                                                                                                        ' skipped.
                                                                                                                        If component Is Nothing Then
                                                                                                                            componentID = .GetAttribute("ref")
                                                                                                                            If componentID Is Nothing Then Exit Select
                                                                                                                            If stageItem(ref) IsNot Nothing Then stageItem.Components.Remove(ref)
                                                                                                                            stageItem.Components.Add(New xr_component With {.Id = componentID, .Connection = ref, .Primary = Primary}, ref)
                                                                                                                            component = stageItem(ref)

                                                                                                                            Dim stationPartFiles As New Collection
                                                                                                                            Dim stationPartFile As Object

                                                                                                                            stationPartFiles.Add(componentID, componentID)
                                                                                                                            stationPartFiles = Get_IndexedFiles(stationPartFiles, FilesDestination)
                                                                                                                            If stationPartFiles Is Nothing Then Exit Select
                                                                                                                            For Each stationPartFile In stationPartFiles
                                                                                                                                Read_Station_Component(stationPartFile, component)
                                                                                                                            Next

                                                                                                                            Exit Select
                                                                                                                        End If

                                                                                                                        If .IsEmptyElement = True Then Exit Select
                                                                                                                        .Skip()
                                                                                                                        Continue Do

                                                                                                                    Case "connections"
                                                                                                                        ' Nested connections are read only once a component
                                                                                                                        ' exists, since the parts and upgrades found here
                                                                                                                        ' are attached to it. Otherwise the whole subtree is
                                                                                                                        ' skipped.
                                                                                                                        If component IsNot Nothing Then
                                                                                                                            If .IsEmptyElement = True Then Exit Select

                                                                                                                            .Read()
                                                                                                                            Do
                                                                                                                                If .IsStartElement = True Then
                                                                                                                                    Select Case .Name
                                                                                                                                        Case "connection"
                                                                                                                                            If .IsEmptyElement = True Then Exit Select
                                                                                                                                            ' parts_connection names the slot the part fills. It
                                                                                                                                            ' keys the one-item lookup collection and is passed
                                                                                                                                            ' on to Read_Component_Part.
                                                                                                                                            Dim parts_connection As String = .GetAttribute("ref")
                                                                                                                                            .Read()
                                                                                                                                            Do
                                                                                                                                                If .IsStartElement = True Then
                                                                                                                                                    Select Case .Name
                                                                                                                                                        Case "macro"
                                                                                                                                                            Dim macroFiles As New Collection
                                                                                                                                                            macroFiles.Add(.GetAttribute("ref"), parts_connection)
                                                                                                                                                            macroFiles = Get_IndexedFiles(macroFiles, FilesDestination)

                                                                                                                                                            If IsNothing(macroFiles) = False Then
                                                                                                                                                                Dim macroFile As Object
                                                                                                                                                                For Each macroFile In macroFiles
                                                                                                                                                                    Read_Component_Part(macroFile, component, parts_connection)
                                                                                                                                                                Next

                                                                                                                                                                ' The same macro ref is also looked up as a ware,
                                                                                                                                                                ' but only when part files were found. resourceItem
                                                                                                                                                                ' is the first entry of the ware's "default" entry.
                                                                                                                                                                ' The ware's name and description only fill a blank
                                                                                                                                                                ' name or description on the component.
                                                                                                                                                                Dim wareItem As xr_ware = Get_WaresByRef(.GetAttribute("ref"))
                                                                                                                                                                If wareItem IsNot Nothing Then
                                                                                                                                                                    Dim resourceItem As xr_ware_resource = wareItem("default")(1)
                                                                                                                                                                    If component.Name = "" Then component.Name = wareItem.Name
                                                                                                                                                                    If component.Description = "" Then component.Description = wareItem.Description
                                                                                                                                                                    component.Upgrades.Add(resourceItem)
                                                                                                                                                                End If
                                                                                                                                                            End If

                                                                                                                                                            If .IsEmptyElement = True Then Exit Select
                                                                                                                                                            .Skip()
                                                                                                                                                            Continue Do
                                                                                                                                                        Case Else
                                                                                                                                                            If .IsEmptyElement = False Then
                                                                                                                                                                .Skip()
                                                                                                                                                                Continue Do
                                                                                                                                                            End If
                                                                                                                                                    End Select
                                                                                                                                                End If
                                                                                                                                                ' Advances within the nested connection. This loop
                                                                                                                                                ' ends on the connection's end tag, and the
                                                                                                                                                ' enclosing loops then see their own end tags in
                                                                                                                                                ' turn.
                                                                                                                                                .Read()
                                                                                                                                            Loop Until .Name = "connection"

                                                                                                                                        Case Else
                                                                                                                                            If .IsEmptyElement = False Then
                                                                                                                                                .Skip()
                                                                                                                                                Continue Do
                                                                                                                                            End If
                                                                                                                                    End Select
                                                                                                                                End If

                                                                                                                                .Read()
                                                                                                                            Loop Until .Name = "connections"

                                                                                                                            Exit Select
                                                                                                                        End If

                                                                                                                        If .IsEmptyElement = True Then Exit Select
                                                                                                                        .Skip()
                                                                                                                        Continue Do

                                                                                                                    Case Else
                                                                                                                        If .IsEmptyElement = False Then
                                                                                                                            .Skip()
                                                                                                                            Continue Do
                                                                                                                        End If
                                                                                                                End Select
                                                                                                            End If

                                                                                                            .Read()
                                                                                                        Loop Until .Name = "macro"

                                                                                                    Case Else
                                                                                                        If .IsEmptyElement = False Then
                                                                                                            .Skip()
                                                                                                            Continue Do
                                                                                                        End If
                                                                                                End Select
                                                                                            End If

                                                                                            ' Loop ends on the end tag of the outer connection.
                                                                                            ' Nested connection end tags are already consumed
                                                                                            ' inside the macro loop above.
                                                                                            .Read()
                                                                                        Loop Until .Name = "connection"
                                                                                    End If
                                                                                Case Else
                                                                                    If .IsEmptyElement = False Then
                                                                                        .Skip()
                                                                                        Continue Do
                                                                                    End If
                                                                            End Select
                                                                        End If

                                                                        .Read()
                                                                    Loop Until .Name = "connections"

                                                                Case Else
                                                                    If .IsEmptyElement = False Then
                                                                        .Skip()
                                                                        Continue Do
                                                                    End If
                                                            End Select
                                                        End If

                                                        .Read()
                                                    Loop Until .Name = "macro"
                                                Else
                                                    If .IsEmptyElement = False Then
                                                        .Skip()
                                                        Continue Do
                                                    End If
                                                End If
                                            Case Else
                                                If .IsEmptyElement = False Then
                                                    .Skip()
                                                    Continue Do
                                                End If
                                        End Select
                                    End If
                                    ' Moves to the next child of "macros"; the loop ends on the
                                    ' macros end tag.
                                    .Read()
                                Loop Until .Name = "macros"
                                ' Only the first "macros" element is processed; anything after it
                                ' in the file is ignored.
                                Exit While
                            Case Else
                                If .IsEmptyElement = False Then
                                    .Skip()
                                    Continue While
                                End If
                        End Select
                    End If
                    .Read()
                End While
            End With
        Catch ex As Exception
            ' Any exception, whether XML, conversion or key related, discards the partly filled
            ' station, so the caller gets Nothing just as for a missing file, but without a
            ' message.
            station = Nothing
        End Try

        ' The catch does not return, so the reader is closed on both the success and failure
        ' paths.
        If reader IsNot Nothing Then reader.Close()
        If station IsNot Nothing Then station.Initialize()

        Return station
    End Function

    ''' <summary>
    ''' Fills the given component from one macro file: its class, base data, stats, productions and
    ''' part upgrades. Returns False when the file is missing or when an XmlException occurs while
    ''' searching for the macro element. Otherwise it returns True, even when the file holds no
    ''' macro or properties. Other exceptions pass to the caller after Finally closes the reader;
    ''' from Read_Station_Macro they land in its catch-all.
    ''' </summary>
    Private Function Read_Station_Component(ByVal FilePath As String, ByVal Component As xr_component) As Boolean
        Dim reader As XmlTextReader
        Dim componentItem As xr_component = Component
        Dim parts_connection As String
        Dim resourceItem As xr_ware_resource
        Dim wareItem As xr_ware

        ' These values are shared across the properties loop. stationWaresMode is set by
        ' production or builder, and buildModule by builder or queue. Together they decide whether
        ' the production wares list is expanded after the loop.
        Dim stationWares As String = ""
        Dim stationWare As String = ""
        ' The method from a build element is reused by a later builder element and by the wares
        ' list. A queue overwrites it, so whichever element comes last in the file decides the
        ' method.
        Dim buildMethod As String = ""
        Dim buildModule As Boolean = False
        Dim buildProductionItem As xr_ware_production = Nothing
        Dim stationWaresMode As Boolean = False

        If File.Exists(FilePath) = False Then
            MsgBox(Localize.Text("[1001,302]: ") & ControlChars.Lf & FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return False
        End If

        reader = New XmlTextReader(FilePath)
        reader.WhitespaceHandling = WhitespaceHandling.None

        Dim buildStages As New Collection

        Try
        With reader
            ' This loop runs at most once, because it always ends in Exit Do. It exists so every
            ' early exit can jump to Return True.
            Do While .EOF = False
                Try
                    ' Reads forward to the first node named macro and takes its class attribute as
                    ' the component's class. If the end of the file comes first, the start-element
                    ' test below ends processing.
                    Do
                        .Read()
                    Loop Until .Name = "macro" Or .EOF

                    componentItem.ComponentClass = .GetAttribute("class")
                Catch ex As XmlException
                    ' The error is shown with the parser's message. Returning from inside the Try
                    ' still runs the Finally, so the reader is closed.
                    MsgBox(Localize.Text("[1001,301]: ") & ControlChars.Lf & ex.Message, MsgBoxStyle.Critical)
                    Return False
                End Try

                ' No macro element was found. Exit Do leads to Return True with only the class
                ' set.
                If .IsStartElement = False Then Exit Do

                Do
                    .Read()
                Loop Until .Name = "properties" Or .EOF
                ' The macro has no properties element, so the component keeps only its class and
                ' True is returned.
                If .EOF = True Then Exit Do

                ' This loop Reads every node, including deeper descendants, and never Skips. So a
                ' matching element nested at any depth inside properties is also applied. The loop
                ' ends at the first node named properties, normally its end tag.
                Do
                    .Read()
                    'Genetic properties
                    If .IsStartElement = True Then
                        Select Case .Name
                            Case "identification"
                                'Base data
                                componentItem.Name = .GetAttribute("name")
                                componentItem.Description = .GetAttribute("description")

                            Case "storage"
                                componentItem.Capacity = .GetAttribute("capacity")

                            Case "radar"
                                componentItem.RadarRange = .GetAttribute("range")

                            Case "hull"
                                componentItem.Hull = .GetAttribute("max")

                            Case "production"
                                'Building using production modules
                                stationWares = .GetAttribute("wares")
                                stationWaresMode = True

                            Case "build"
                                'Building using ships for components
                                buildMethod = .GetAttribute("method")

                            Case "builder"
                                If .IsEmptyElement = False Then
                                    Do
                                        .Read()
                                        ' Each macro under builder names a ware by ref. The ware's
                                        ' indexer picks its production for the current build
                                        ' method, which is stamped with the ware's Id and Name and
                                        ' added under that Id.
                                        If .IsStartElement And .Name = "macro" Then
                                            stationWaresMode = True
                                            wareItem = Get_WaresByRef(.GetAttribute("ref"))
                                            buildProductionItem = Nothing
                                            If wareItem IsNot Nothing Then buildProductionItem = wareItem(buildMethod)
                                            If buildProductionItem IsNot Nothing Then
                                                buildProductionItem.Id = wareItem.Id
                                                buildProductionItem.Name = wareItem.Name
                                                componentItem.Productions.Add(buildProductionItem, buildProductionItem.Id)
                                            End If

                                        End If
                                    Loop Until .Name = "builder"

                                    ' Set after a non-empty builder, so the production wares list
                                    ' is not expanded as well.
                                    buildModule = True
                                End If

                            Case "queue"
                                ' A queue comes in two forms. Either its own attributes name one
                                ' ware and method, or it holds item children that each name a ware
                                ' and method.
                                If .AttributeCount > 0 Then 'Old type id sensor method listing
                                    stationWare = .GetAttribute("ware")
                                    buildMethod = .GetAttribute("method")

                                    ' An absent attribute comes back as Nothing, which VB compares
                                    ' equal to an empty string, so a missing or empty method falls
                                    ' back to "default".
                                    If buildMethod = "" Then buildMethod = "default"

                                    wareItem = Wares(stationWare)

                                    If IsNothing(wareItem) = False Then
                                        ' Every production of the ware whose Method matches is
                                        ' added, stamped with the ware's Id and Name. A ware id
                                        ' not known to Wares adds nothing.
                                        For Each productionItem As xr_ware_production In wareItem.Productions
                                            If productionItem.Method = buildMethod Then
                                                buildProductionItem = productionItem
                                                With buildProductionItem
                                                    .Id = wareItem.Id
                                                    .Name = wareItem.Name
                                                End With
                                                componentItem.Productions.Add(buildProductionItem, buildProductionItem.Id)
                                            End If
                                        Next
                                    End If
                                Else
                                    ' Steps onto the first child and reads item after item. The
                                    ' loop stops at the first node not named item, normally the
                                    ' queue's end tag, which the outer loop then passes.
                                    .Read()
                                    Do
                                        stationWare = .GetAttribute("ware")
                                        buildMethod = .GetAttribute("method")

                                        If buildMethod = "" Then buildMethod = "default"

                                        wareItem = Wares(stationWare)

                                        If IsNothing(wareItem) = False Then
                                            For Each productionItem As xr_ware_production In wareItem.Productions
                                                If productionItem.Method = buildMethod Then
                                                    buildProductionItem = productionItem
                                                    With buildProductionItem
                                                        .Id = wareItem.Id
                                                        .Name = wareItem.Name
                                                    End With
                                                    componentItem.Productions.Add(buildProductionItem, buildProductionItem.Id)
                                                End If
                                            Next
                                        End If
                                        .Read()
                                    Loop Until .Name <> "item"
                                End If

                                buildModule = True

                            Case "efficiency"
                                ' Val takes the leading number of the text, so a non-numeric or
                                ' missing bonus gives 0 instead of throwing.
                                componentItem.Efficiency = Val(.GetAttribute("bonus"))

                            Case "secrecy"
                                componentItem.Secrecy = .GetAttribute("level")
                        End Select
                    End If
                Loop Until .Name = "properties"

                ' Reached only when a production element was seen and neither builder nor queue
                ' was. The wares list is split on spaces. For example, "wa wb": InStr gives 3,
                ' "wa" is handled, and the rest becomes "wb". The next InStr gives 0, ending the
                ' loop, and "wb" is handled below.
                If stationWaresMode = True And buildModule = False Then

                    Dim macroWares As String = stationWares
                    Dim length As Integer = 0

                    If buildMethod = "" Then buildMethod = "default"

                    Do
                        ' InStr is 1-based and returns 0 when no space is left, which ends the
                        ' loop.
                        length = InStr(macroWares, " ")

                        If length > 0 Then
                            stationWare = Mid(macroWares, 1, length - 1)
                            wareItem = Wares(stationWare)
                            If IsNothing(wareItem) = False Then
                                For Each productionItem As xr_ware_production In wareItem.Productions
                                    If productionItem.Method = buildMethod Then
                                        buildProductionItem = productionItem
                                        With buildProductionItem
                                            .Id = wareItem.Id
                                            .Name = wareItem.Name
                                        End With
                                        componentItem.Productions.Add(buildProductionItem, buildProductionItem.Id)
                                    End If
                                Next
                            End If
                            macroWares = Mid(macroWares, length + 1, Len(macroWares))
                        End If
                    Loop While length > 0

                    ' The loop only handles tokens that are followed by a space, so the last or
                    ' only token is looked up here.
                    wareItem = Wares(macroWares)
                    If IsNothing(wareItem) = False Then
                        For Each productionItem As xr_ware_production In wareItem.Productions
                            If productionItem.Method = buildMethod Then
                                buildProductionItem = productionItem
                                With buildProductionItem
                                    .Id = wareItem.Id
                                    .Name = wareItem.Name
                                End With
                                componentItem.Productions.Add(buildProductionItem, buildProductionItem.Id)
                            End If
                        Next
                    End If
                End If

                ' Reads past the properties end tag. If the next node is not a non-empty
                ' connections element, Exit Do leads straight to Return True.
                .Read()
                If .Name <> "connections" Then Exit Do
                If .IsEmptyElement = True Then Exit Do
                Do
                    .Read()
                    If .IsStartElement = True Then
                        ' Each start element inside connections is taken as a connection. The Read
                        ' that follows moves to its first child, whose ref names both the part's
                        ' macro files and the ware looked up below.
                        parts_connection = .GetAttribute("ref")
                        .Read()

                        Dim partsFiles As New Collection
                        Dim partFile As Object

                        partsFiles.Add(.GetAttribute("ref"), parts_connection)
                        partsFiles = Get_IndexedFiles(partsFiles, FilesDestination)
                        If IsNothing(partsFiles) = False Then
                            For Each partFile In partsFiles
                                Read_Component_Part(partFile, componentItem, parts_connection)
                            Next
                        End If

                        ' Unlike the matching path in Read_Station_Macro, the ware lookup here
                        ' runs whether or not any part files were found.
                        wareItem = Get_WaresByRef(.GetAttribute("ref"))
                        If IsNothing(wareItem) = False Then
                            resourceItem = wareItem("default")(1)

                            If componentItem.Name = "" Then componentItem.Name = wareItem.Name
                            If componentItem.Description = "" Then componentItem.Description = wareItem.Description
                            componentItem.Upgrades.Add(resourceItem)
                        End If
                    End If
                Loop Until .Name = "connections"

                Exit Do
            Loop

            Return True
        End With
        Finally
            ' Runs on every exit after the reader opens, including the XmlException return and
            ' exceptions passed to the caller.
            reader.Close()
        End Try
    End Function

    ''' <summary>
    ''' Walks a ship list file. For each ship whose macro name does not contain "_old_", it resolves
    ''' the macro's files and calls Read_Ship on each one. Returns False, without a message, when
    ''' the file is missing or anything throws; otherwise it returns True.
    ''' </summary>
    Private Function Read_Ships(ByVal filePath As String) As Boolean
        Dim reader As XmlTextReader
        Dim shipMacro As String
        Dim buildProduction As xr_ware_production

        If File.Exists(filePath) = False Then Return False

        reader = New XmlTextReader(filePath)
        reader.WhitespaceHandling = WhitespaceHandling.None

        Try
            With reader
                .MoveToContent()
                ' Elements other than ship are entered with Read, not skipped, so ship elements
                ' nested at any depth are found.
                Do While .EOF = False
                    If .IsStartElement = True Then
                        Select Case .Name
                            Case "ship"
                                shipMacro = .GetAttribute("macro")
                                ' InStr returns 0 when the searched string is Nothing, so a ship
                                ' with no macro attribute falls into the else branch, where the
                                ' Nothing check stops the lookup.
                                If InStr(shipMacro, "_old_") <> 0 Then
                                    If .IsEmptyElement = True Then
                                        .Read()
                                    Else
                                        .Skip()
                                    End If
                                Else
                                    If shipMacro IsNot Nothing Then
                                        Dim macroFiles As New Collection
                                        Dim macroFile As Object

                                        macroFiles.Add(shipMacro, shipMacro)
                                        macroFiles = Get_IndexedFiles(macroFiles, FilesDestination)

                                        If IsNothing(macroFiles) = False Then
                                            For Each macroFile In macroFiles
                                                ' A fresh production object is created for each file
                                                ' found and passed to Read_Ship.
                                                buildProduction = New xr_ware_production
                                                Read_Ship(macroFile, buildProduction)
                                            Next
                                        End If
                                    End If
                                    ' Steps past the ship element: Read when it is empty, since
                                    ' there is no end tag, or Skip so its children are not visited
                                    ' by the outer loop.
                                    If .IsEmptyElement = True Then
                                        .Read()
                                    Else
                                        .Skip()
                                    End If
                                End If
                            Case Else
                                .Read()
                        End Select
                    Else
                        .Read()
                    End If
                Loop
            End With
        Catch ex As Exception
            ' Any exception closes the reader and returns False. The normal path closes it below,
            ' so the reader is closed either way.
            reader.Close()
            Return False
        End Try

        reader.Close()
        Return True
    End Function
End Module
