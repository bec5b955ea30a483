' Loads game data from XML into module-level state and resolves text references for display.
' Read_Wares fills Wares and WaresSpecialists, drops ship wares whose component ref contains
' "_old_", then passes each remaining ship's component files to Read_Ship once per production
' method. Read_Builders fills Builders from macro files, and Read_Macros returns the matching
' entry names of one file. Get_Lang turns "{file,word}" references into text through Lang.
' Get_WaresByRef and Get_WaresByGroup read the Wares that Read_Wares filled, so they must run
' after it.
Imports System.Xml

Partial Module xr

#Region "Args"

    ''' <summary>
    ''' Resolves a reference such as "{1001,2}" or "{1001.2}" by looking up the word in Lang for
    ''' that file, then removes "(...)" spans. Text with no "{" comes back as it is. Any text after
    ''' the first "}" is resolved too and appended after a space.
    ''' </summary>
    Public Function Get_Lang(ByVal Text As String) As String
        Dim Result As String = ""

        Dim Replaced As Boolean = False
        If InStr(Text, "{") = 0 Then
            Return Text
        End If

        ' This replaces every dot in the whole text, trailing text included, so a dot and a comma
        ' both act as the separator between file and word.
        Text = Replace(Text, ".", ",")

        ' Drops the first and last characters of the trimmed text, so "{1001,2}" (length 8) gives
        ' Mid(text, 2, 6) = "1001,2".
        Dim Arg As String = Mid(Trim(Text), 2, Len(Trim(Text)) - 2)

        Dim i As Integer = InStr(Arg, ",")

        Dim File As String = Trim(Mid(Arg, 1, i - 1))
        Dim Word As String
        ' When more text follows the first reference, Arg still holds "}" and later text, so the
        ' word is cut at the first "}". For example, "1001,2} {5,6" gives word "2".
        If InStr(Arg, "}") = 0 Then
            Word = Trim(Mid(Arg, i + 1, Len(Arg)))
        Else
            Word = Trim(Mid(Arg, i + 1, InStr(Arg, "}") - i - 1))
        End If


        Dim Ost As String = ""
        If InStr(Text, "}") < Len(Text) Then
            Ost = Trim(Mid(Trim(Text), InStr(Text, "}") + 1))
        End If

        If Arg = "" Then
            Return Text
        End If


        Arg = Lang(File).Text(Word)
        ' When the looked-up text holds references of its own, each "{...}" span is resolved
        ' recursively and the results are joined with spaces. Text outside the braces is not
        ' carried over. Replaced then skips the parenthesis stripping below.
        If InStr(Arg, "{") > 0 Then
            Replaced = True
            Do While InStr(Arg, "}") > 0
                i = InStr(Arg, "}")
                Dim ii As Integer = InStr(Arg, "{")

                Result = Result + " " + Get_Lang(Mid(Arg, ii, i - ii + 1))
                Arg = Mid(Arg, i + 1, Len(Arg))
            Loop
            Arg = Trim(Result)
        End If


        If Len(Ost) <> 0 Then
            Arg = Arg + " " + Get_Lang(Ost)
        End If

        Arg = Replace(Arg, "\n", vbNewLine)
        Arg = Replace(Arg, "\(", "//[")
        Arg = Replace(Arg, "\)", "//]")

        If Not Replaced Then

            ' Removes each "(" through the next ")" together with its content. For example,
            ' "Fighter (M5)" becomes "Fighter ", keeping the space. If there is no later ")",
            ' iFinish is 0 and everything from "(" on is dropped. Each pass removes at least one
            ' "(", so the loop ends.
            Do While InStr(Arg, "(") > 0

                Dim iStart As Integer = InStr(Arg, "(")
                Dim iFinish As Integer = InStr(iStart + 1, Arg, ")")

                Dim iLen As Integer = Len(Arg)

                Dim arg1 As String = ""
                Dim arg2 As String = ""

                If iStart > 1 Then
                    arg1 = Mid(Arg, 1, iStart - 1)
                End If

                If iFinish > iStart Then
                    arg2 = Mid(Arg, iFinish + 1)
                End If

                Arg = arg1 + arg2

            Loop

        End If

        Arg = Replace(Arg, "//[", "(")
        Arg = Replace(Arg, "//]", ")")

        Return Arg
    End Function

#End Region
#Region "Wares"

    ''' <summary>
    ''' Streams the file with XmlTextReader. Ignore is True while the reader is inside a ware, so
    ''' price, production, primary, secondary and effects elements are only applied after a "ware"
    ''' element and until a "default" element. Returns False, after a message, if the file is
    ''' missing or the XML is malformed; in the malformed case it also sets Wares to Nothing.
    ''' </summary>
    Private Function Read_Wares(ByVal FilePath As String) As Boolean

        If Not IO.File.Exists(FilePath) Then
            MsgBox(Localize.Text("[1001,302]: ") + vbLf + FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return False
        End If

        Dim Reader As New XmlTextReader(FilePath)
        Reader.WhitespaceHandling = WhitespaceHandling.None

        Dim Ignore As Boolean = False

        Dim Ware As xr_ware = Nothing
        Dim Prod As xr_ware_production = Nothing
        Dim Resource As xr_ware_resource = Nothing

        Dim Text As String = ""

        ' An existing Wares collection is kept, so repeated calls add to it. A ware id that is
        ' already present makes Collection.Add throw.
        If Wares Is Nothing Then Wares = New Collection

        Try
        Do While Not Reader.EOF

            Try
                Reader.Read()
            Catch ex As XmlException
                MsgBox(Localize.Text("[1001,302]: ") + vbLf + FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
                Wares = Nothing
                Return False
            End Try

            If Reader.IsStartElement Then

                Select Case Reader.Name

                    Case "default"

                        Ignore = False

                    Case "ware"

                        Text = Reader.GetAttribute("id")
                        Wares.Add(New xr_ware, Text)
                        Ware = Wares(Text)

                        With Ware

                            .Id = Text
                            .Name = Reader.GetAttribute("name")
                            .Description = Reader.GetAttribute("description")
                            .Transport = Reader.GetAttribute("transport")
                            .Size = Reader.GetAttribute("size")
                            .Specialist = Reader.GetAttribute("specialist")
                            ' Specialists other than the three listed values are recorded once
                            ' each in WaresSpecialists, keyed by id. The linear search first stops
                            ' a repeated id from hitting the duplicate-key error in
                            ' Collection.Add.
                            If Len(.Specialist) <> 0 AndAlso (.Specialist <> "manager" And .Specialist <> "defenceofficer" And .Specialist <> "ingeneer") Then
                                Dim Found As Boolean = False
                                If WaresSpecialists IsNot Nothing Then
                                    For Each sp As xr_universe_found_specialist In WaresSpecialists
                                        If sp.Id = .Specialist Then
                                            Found = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                If Not Found Then
                                    If WaresSpecialists Is Nothing Then WaresSpecialists = New Collection
                                    WaresSpecialists.Add(New xr_universe_found_specialist With {.Id = Ware.Specialist}, .Specialist)
                                End If
                            End If
                            .Volume = CType(Reader.GetAttribute("volume"), Integer)
                            .Tags = Reader.GetAttribute("tags")

                        End With

                        Ignore = True

                    Case "price"
                        If Not Ignore Then Continue Do

                        With Ware
                            ' The price always goes onto the most recently added ware.
                            .Price.Min = CType(Reader.GetAttribute("min"), Long)
                            .Price.Average = CType(Reader.GetAttribute("average"), Long)
                            .Price.Max = CType(Reader.GetAttribute("max"), Long)
                        End With

                    Case "production"

                        If Not Ignore Then Continue Do

                        Text = Reader.GetAttribute("method")
                        ' Productions are keyed by method name within the current ware. Later
                        ' primary, secondary and effects elements go onto this production through
                        ' Prod.
                        Ware.Productions.Add(New xr_ware_production With {.Method = Text}, Text)
                        Prod = Ware(Text)
                        With Prod
                            .Time = CType(Reader.GetAttribute("time"), Integer)
                            .Amount = CType(Reader.GetAttribute("amount"), Integer)
                            .Method = Text
                            .MethodName = Reader.GetAttribute("name")
                        End With


                    Case "primary"

                        If Not Ignore Then Continue Do

                        ' Moves to the first child. The Do loop then reads consecutive "ware"
                        ' children and stops at the first node with another name.
                        Reader.Read()
                        Do
                            Text = Reader.GetAttribute("ware")
                            Dim pfound As Boolean = False
                            For Each pw As xr_ware_resource In Prod.Primary
                                If pw.Ware = Text Then
                                    pfound = True
                                    Resource = pw
                                    Exit For
                                End If
                            Next
                            ' Repeated inputs of the same ware in one production are summed. For
                            ' example, amounts 10 and 5 for one ware leave a single resource with
                            ' amount 15.
                            If Not pfound Then
                                Prod.Primary.Add(New xr_ware_resource With {.Ware = Text}, Text)
                                Resource = Prod(Text)
                                With Resource
                                    .Ware = Text
                                    .Amount = CType(Reader.GetAttribute("amount"), Integer)
                                End With
                            Else
                                With Resource
                                    .Amount += Reader.GetAttribute("amount")
                                End With
                            End If
                            Reader.Read()
                        Loop While Reader.Name = "ware"


                    Case "secondary"

                        If Not Ignore Then Continue Do

                        Reader.Read()
                        Do
                            Text = Reader.GetAttribute("ware")
                            ' Here there is no duplicate check, so each ware may appear only once
                            ' per secondary list. A repeated key makes Collection.Add throw.
                            Prod.Secondary.Add(New xr_ware_resource With {.Ware = Text}, Text)
                            Resource = Prod.Secondary(Text)
                            With Resource
                                .Ware = Text
                                .Amount = CType(Reader.GetAttribute("amount"), Integer)
                            End With
                            Reader.Read()
                        Loop While Reader.Name = "ware"

                    Case "effects"

                        If Not Ignore Then Continue Do

                        Reader.Read()
                        Do
                            Text = Reader.GetAttribute("type")
                            Prod.Effects.Add(New xr_ware_effect With {.Type = Text}, Text)
                            With Prod.Effects(Text)
                                .Type = Text
                                ' Val reads the leading number of the attribute, so text that does
                                ' not start with a number gives 0.
                                .Product = CType(Val(Reader.GetAttribute("product")), Single)
                            End With
                            Reader.Read()
                        Loop While Reader.Name = "effect"


                    Case "component"

                        ' A component is recorded only inside a ware. It sets the ref that the
                        ' ship pass below and Get_WaresByRef rely on.
                        If Ignore Then
                            With Ware.Component
                                .Ref = Reader.GetAttribute("ref")
                                .Amount = CType(Reader.GetAttribute("amount"), Integer)
                            End With
                        End If

                End Select

            End If

        Loop
        Finally
            ' Finally closes the reader on every exit from the loop, including the early Return
            ' False inside the catch.
            Reader.Close()
        End Try

        ' Removes ship wares whose component ref contains "_old_" before the second pass, so
        ' Read_Ship never sees them.
        For Each Ware In Wares
            If Ware.Transport <> "ship" Then Continue For
            If InStr(Ware.Component.Ref, "_old_") = 0 Then Continue For
            Wares.Remove(Ware.Id)
        Next

        For Each Ware In Wares
            Dim Files As Collection

            Select Case Ware.Transport
                Case "ship"

                    ' Asks Get_IndexedFiles for the files of this one ref, passing a single-entry
                    ' collection whose key and value are both the ref. If it returns Nothing, the
                    ' ware is skipped.
                    Files = Get_IndexedFiles(New Collection From {{Ware.Component.Ref, Ware.Component.Ref}}, FilesDestination)
                    If IsNothing(Files) Then
                        Continue For
                    End If

                    ' Read_Ship runs once for each file and production pair. For example, 2 files
                    ' and 3 production methods give 6 calls.
                    For Each File As String In Files
                        For Each WareProd As xr_ware_production In Ware.Productions
                            Read_Ship(File, WareProd)
                        Next
                    Next

            End Select


        Next


        ' Returns True even when some ship wares had no indexed files.
        Return True
    End Function

    ''' <summary>
    ''' Returns the first ware whose component ref equals Ref, or Nothing when none does. Wares must
    ''' already be filled.
    ''' </summary>
    Public Function Get_WaresByRef(ByVal Ref As String) As xr_ware
        For Each Ware As xr_ware In Wares
            If Ware.Component.Ref = Ref Then
                Return Ware
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Puts the usable wares into four collections by Group, then rebuilds each collection in order
    ''' of resolved display name. The buckets are passed ByRef and created only when first needed,
    ''' so a category with no wares stays Nothing.
    ''' </summary>
    Public Sub Get_WaresByGroup(ByVal Wares As Collection, ByRef Economies As Collection, ByRef Weapons As Collection, ByRef Drones As Collection, ByRef Ships As Collection)
        If IsNothing(Wares) Then Return

        For Each Ware As xr_ware In Wares
            If IsNothing(Ware) Then Continue For

            ' Parts, inventory and equipment wares are skipped, as are names containing "Test". So
            ' are names without "{", which means only referenced names that Get_Lang can resolve
            ' get through.
            If Ware.Size = "part" Then Continue For
            If Ware.Transport = "inventory" Or Ware.Transport = "equipment" Then Continue For
            If InStr(Ware.Name, "Test") Then Continue For
            If InStr(Ware.Name, "{") = 0 Then Continue For

            Select Case Ware.Group
                Case Is = xr_ware.WareTypes.Economy
                    If IsNothing(Economies) Then Economies = New Collection
                    Economies.Add(Ware, Ware.Id)

                Case Is = xr_ware.WareTypes.Weapon
                    If IsNothing(Weapons) Then Weapons = New Collection
                    Weapons.Add(Ware, Ware.Id)

                Case Is = xr_ware.WareTypes.Drone
                    If IsNothing(Drones) Then Drones = New Collection
                    Drones.Add(Ware, Ware.Id)

                Case Is = xr_ware.WareTypes.Ship
                    If IsNothing(Ships) Then Ships = New Collection
                    Ships.Add(Ware, Ware.Id)
            End Select

        Next


        Dim wt As Collection
        wt = Nothing
        ' Each pass picks one of the four buckets through wt, so one sorting routine serves all of
        ' them.
        For t As Integer = 1 To 4

            Select Case t
                Case 1
                    wt = Economies
                Case 2
                    wt = Weapons
                Case 3
                    wt = Drones
                Case 4
                    wt = Ships
            End Select

            If Not IsNothing(wt) Then

                Dim ordwares As New SortedList(Of String, xr_ware)
                Dim nm As String
                For Each WT_Ware As xr_ware In wt

                    nm = Get_Lang(WT_Ware.Name)

                    ' Repeated display names get numbered suffixes so that SortedList keys stay
                    ' unique. For three wares named "Fighter", the keys are "Fighter", then
                    ' "Fighter_1", and on the third pass "Fighter_1" is taken, so it becomes
                    ' "Fighter_2".
                    If ordwares.ContainsKey(nm) Then
                        Dim n As Integer = 1
                        Dim t_nm As String = nm
                        Do
                            nm = t_nm + "_" + CStr(n)
                            n += 1
                        Loop While ordwares.ContainsKey(nm)

                    End If

                    ordwares.Add(nm, WT_Ware)

                Next

                ' Replaces the bucket with a new Collection in the SortedList's key order. Items
                ' stay keyed by ware id, so lookups by id still work.
                Select Case t
                    Case 1
                        Economies = New Collection
                        For Each pair As KeyValuePair(Of String, xr_ware) In ordwares
                            Economies.Add(pair.Value, pair.Value.Id)
                        Next
                    Case 2
                        Weapons = New Collection
                        For Each pair As KeyValuePair(Of String, xr_ware) In ordwares
                            Weapons.Add(pair.Value, pair.Value.Id)
                        Next
                    Case 3
                        Drones = New Collection
                        For Each pair As KeyValuePair(Of String, xr_ware) In ordwares
                            Drones.Add(pair.Value, pair.Value.Id)
                        Next
                    Case 4
                        Ships = New Collection
                        For Each pair As KeyValuePair(Of String, xr_ware) In ordwares
                            Ships.Add(pair.Value, pair.Value.Id)
                        Next

                End Select

            End If

        Next

    End Sub

#End Region
#Region "Macros"

    ''' <summary>
    ''' Collects each distinct "entry" name that contains MacrosMask as a Collection keyed by that
    ''' name. Returns Nothing if the file is missing, the mask is empty or the XML is malformed.
    ''' </summary>
    Private Function Read_Macros(ByVal FilePath As String, ByVal MacrosMask As String) As Collection

        Dim Reader As XmlTextReader
        Dim Macros As Collection = Nothing

        Dim Text As String = ""
        Dim Found As Boolean = False

        If Not IO.File.Exists(FilePath) Then
            MsgBox(Localize.Text("[1001,302]: ") + vbLf + FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return Nothing
        End If
        If MacrosMask = "" Then Return Nothing

        Reader = New XmlTextReader(FilePath)
        Reader.WhitespaceHandling = WhitespaceHandling.None
        Macros = New Collection

        Do While Not Reader.EOF

            Try
                Reader.Read()
            Catch ex As XmlException
                MsgBox(Localize.Text("[1001,301]: ") + vbLf + ex.Message, MsgBoxStyle.Critical)
                Macros = Nothing
                Reader.Close()
                Return Nothing
            End Try

            If Reader.IsStartElement Then

                Select Case Reader.Name

                    Case "entry"

                        Text = Reader.GetAttribute("name")

                        ' An entry without a name attribute gives InStr a result of 0, so it is
                        ' skipped as well.
                        If InStr(Text, MacrosMask) = 0 Then Continue Do

                        Found = False
                        If Macros.Count > 0 Then

                            ' The linear scan stops a repeated name from hitting the duplicate-key
                            ' error in Collection.Add.
                            For Each mc As String In Macros

                                If mc = Text Then
                                    Found = True
                                    Exit For
                                End If

                            Next

                        End If

                        If Found Then
                            Continue Do
                        End If

                        Macros.Add(Text, Text)

                    Case "macro"
                        Stop


                End Select


            End If

        Loop

        ' Closes the reader after a normal end of file; the error path closes it itself before
        ' returning.
        If Not IsNothing(Reader) Then Reader.Close()

        If IsNothing(Macros) Then
            Return Nothing
        Else
            Return Macros
        End If

    End Function

#End Region
#Region "Builder"

    ''' <summary>
    ''' Reads each file in order. It remembers the last "macro" name and creates a builder keyed by
    ''' that name at "identification". It then takes the first matching connection ref as the build
    ''' module name. Returns False if no paths are given, or if any file's XML is malformed, in
    ''' which case Builders is also set to Nothing.
    ''' </summary>
    Private Function Read_Builders(ByVal FilePaths As Collection) As Boolean

        Dim Reader As XmlTextReader
        Dim Con As String = ""
        Dim Build As xr_builder = Nothing
        Dim Macro As String = ""

        If IsNothing(FilePaths) Then
            MsgBox(Localize.Text("[1001,303]"), MsgBoxStyle.Exclamation, Application.ProductName)
            Return False
        End If

        If IsNothing(Builders) Then Builders = New Collection

        For Each Path As String In FilePaths

            Reader = New XmlTextReader(Path)
            Reader.WhitespaceHandling = WhitespaceHandling.None

            Try

            Do While Not Reader.EOF

                Try
                    Reader.Read()
                Catch ex As XmlException
                    MsgBox(Localize.Text("[1001,301]: ") + vbLf + ex.Message, MsgBoxStyle.Critical)
                    Builders = Nothing
                    Return False
                End Try

                If Reader.IsStartElement Then

                    Select Case Reader.Name

                        Case "macro"
                            Macro = Reader.GetAttribute("name")

                        Case "identification"
                            ' Build holds the builder of the latest identification. A macro name
                            ' seen twice, even in different files, makes Collection.Add throw.
                            Builders.Add(New xr_builder, Macro)
                            Build = Builders(Macro)
                            With Build
                                .Id = Macro
                                .Name = Reader.GetAttribute("name")
                                .Description = Reader.GetAttribute("description")
                            End With

                        Case "connection"
                            ' Steps to the node after the connection element and reads its ref,
                            ' which is where this code expects the reference to be.
                            Reader.Read()
                            Con = Reader.GetAttribute("ref")

                            If InStr(Con, "buildmodule_stations_") = 0 Then Continue Do
                            Build.Buildmodule.Name = Con
                            ' Only the first station build-module connection counts. Exit Do stops
                            ' reading the rest of the file, and Finally still closes the reader.
                            Exit Do

                    End Select

                End If

            Loop
            Finally
                Reader.Close()
            End Try

        Next

        Return True

    End Function

#End Region

End Module
