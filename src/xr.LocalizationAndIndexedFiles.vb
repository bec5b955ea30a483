' Turns the program's embedded XML resources and the game's catalog archives into in-memory data.
' Each resource reader writes its resource text to a file under the given folder, parses it with
' XmlTextReader into module-level collections (NPCSkills, TradeStations), then deletes the file.
' Read_IndexedFiles scans the .cat catalogs and records where selected XML files lie inside the
' matching .dat files, also filling Loc_Game. Get_IndexedFiles later copies those byte ranges out
' to disk on demand and remembers them in TempFiles. The localization routines pick a language
' number from saved settings and feed the chosen file to Read_Localization or Read_Lang, so
' Get_Localization_Soft must run before Load_Localization_Soft and Read_IndexedFiles before
' Load_Localization_Game.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Reflection


Partial Module xr

#Region "Files Data Extraction"

    ''' <summary>
    ''' Rebuilds NPCSkills from the embedded skills resource. Each skill element becomes one
    ''' xr_specialist_skill keyed by its ref attribute, and each specialist child becomes one
    ''' AddEffect call. Returns False if the XML cannot be parsed or a ref repeats, because
    ''' Collection.Add rejects a duplicate key. NPCSkills then keeps the skills added before the
    ''' failure.
    ''' </summary>
    Private Function Read_Skills(ByVal Location As String) As Boolean

        Dim XMLtext As String = My.Resources.skills
        Dim XMLmainfile As String = Location & "\skills.xml"
        ' Any earlier copy is removed because the writer below opens in append mode and would
        ' otherwise add the resource text after the old content.
        If My.Computer.FileSystem.FileExists(XMLmainfile) Then My.Computer.FileSystem.DeleteFile(XMLmainfile)
        System.IO.File.Delete(Location & "\skills.xml")
        Dim sw As New StreamWriter(XMLmainfile, True, System.Text.Encoding.UTF8)
        sw.Write(XMLtext)
        sw.Flush()
        sw.Close()

        Dim xmlr As XmlTextReader = Nothing

        NPCSkills = New Microsoft.VisualBasic.Collection

        Dim NPCSkill As xr_specialist_skill
        Dim Id As String

        Try
            xmlr = New XmlTextReader(XMLmainfile)
            xmlr.WhitespaceHandling = WhitespaceHandling.None
            ' With no resolver, no external DTD or entity is fetched while parsing.
            xmlr.XmlResolver = Nothing

            While (xmlr.EOF = False)
                With xmlr
                    .MoveToContent()
                    If .IsStartElement And .Name = "skills" Then
                        Do
                            .Read()
                            If .IsStartElement Then
                                Select Case .Name
                                    Case "skill"
                                        Id = .GetAttribute("ref")
                                        NPCSkill = New xr_specialist_skill
                                        NPCSkill.Id = xmlr.GetAttribute("ref")
                                        NPCSkill.Name = xmlr.GetAttribute("name")
                                        If IsNothing(NPCSkills) Then NPCSkills = New Microsoft.VisualBasic.Collection
                                        ' The ref value is the key, so a second skill with the
                                        ' same ref throws here and ends in the Catch with False.
                                        NPCSkills.Add(NPCSkill, Id)
                                        ' A self-closing skill has no children; reading into it
                                        ' would consume the following sibling instead.
                                        If Not .IsEmptyElement Then
                                            Do
                                                .Read()
                                                If .IsStartElement Then
                                                    Select Case .Name
                                                        Case "specialist"
                                                            NPCSkill.AddEffect(.GetAttribute("ref"), .GetAttribute("value"))
                                                        Case Else
                                                            ' Unknown children are skipped whole, so their
                                                            ' descendants are never taken for specialist
                                                            ' entries; the inner loop ends on the skill end tag.
                                                            If Not .IsEmptyElement Then .Skip()
                                                    End Select
                                                End If
                                            Loop While .Name <> "skill"
                                        End If
                                    Case Else
                                        If Not .IsEmptyElement Then .Skip()
                                End Select
                            End If

                        Loop While .Name <> "skills"
                        ' Leaves as soon as the skills end tag is reached, without reading on to
                        ' EOF.
                        Exit While
                    Else
                    End If

                End With
            End While

            If Not IsNothing(xmlr) Then xmlr.Close()

            ' The temporary copy is deleted only on success; the Catch below leaves it in place.
            If My.Computer.FileSystem.FileExists(XMLmainfile) Then My.Computer.FileSystem.DeleteFile(XMLmainfile)
            Return True
        Catch ex As Exception
            If Not IsNothing(xmlr) Then xmlr.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes the embedded addinfo resource to addinfo.xml in Location and leaves it there. It
    ''' parses nothing and returns True; if writing throws, the exception reaches the caller.
    ''' </summary>
    Private Function Set_AddInfo(ByVal Location As String) As Boolean

        Dim XMLtext As String = My.Resources.addinfo
        Dim XMLmainfile As String = Location & "\addinfo.xml"
        If My.Computer.FileSystem.FileExists(XMLmainfile) Then My.Computer.FileSystem.DeleteFile(XMLmainfile)
        System.IO.File.Delete(Location & "\addinfo.xml")

        Dim sw As New StreamWriter(XMLmainfile, True, System.Text.Encoding.UTF8)
        sw.Write(XMLtext)
        sw.Flush()
        sw.Close()

        Return True

    End Function

    ''' <summary>
    ''' Passes each station element of the embedded trade_stations resource to
    ''' TradeStations.AddTradeStation and fills the returned station from its tradeware and limit
    ''' children. Unlike Read_Skills, the temporary file is deleted on failure as well as on
    ''' success.
    ''' </summary>
    Private Function Read_Tradestation(ByVal Location As String) As Boolean

        Dim XMLtext As String = My.Resources.trade_stations
        Dim XMLmainfile As String = Location & "\trade_stations.xml"
        If My.Computer.FileSystem.FileExists(XMLmainfile) Then My.Computer.FileSystem.DeleteFile(XMLmainfile)
        System.IO.File.Delete(XMLmainfile)

        Dim sw As New StreamWriter(XMLmainfile, True, System.Text.Encoding.UTF8)
        sw.Write(XMLtext)
        sw.Flush()
        sw.Close()

        Dim xmlr As XmlTextReader = Nothing

        Dim TradeStation As xr_tradestation

        Try
            xmlr = New XmlTextReader(XMLmainfile)
            xmlr.WhitespaceHandling = WhitespaceHandling.None
            xmlr.XmlResolver = Nothing

            While (xmlr.EOF = False)
                With xmlr
                    .MoveToContent()
                    If .IsStartElement And .Name = "tradestations" Then
                        If Not .IsEmptyElement Then
                            .Read()
                            Do
                                ' Only non-empty start elements are handled, so a self-closing
                                ' station is passed over without being added. Other nodes,
                                ' including end tags, fall to the Else below and are stepped past
                                ' one node at a time.
                                If .IsStartElement And Not .IsEmptyElement Then
                                    Select Case .Name
                                        Case "station"
                                            Dim Macro As String = .GetAttribute("macro")
                                            Dim Id As String = .GetAttribute("ref")
                                            ' A Nothing result means the station was not accepted.
                                            ' Its children are then walked by the outer loop as
                                            ' unknown nodes and not applied.
                                            TradeStation = TradeStations.AddTradeStation(Macro, Id)
                                            If Not IsNothing(TradeStation) Then
                                                .Read()
                                                Do
                                                    If .IsStartElement Then
                                                        Select Case .Name
                                                            Case "tradeware"
                                                                ' Val of each attribute decides the flag: "0" or a
                                                                ' non-numeric value such as "yes" gives False, and
                                                                ' any nonzero number such as "1" gives True.
                                                                TradeStation.AddTradeWare(.GetAttribute("ware"), If(Val(.GetAttribute("allowbuy")) = 0, False, True), If(Val(.GetAttribute("allowsell")) = 0, False, True))
                                                            Case "limit"
                                                                ' Val reads the leading number, so "12.5" gives 12.5
                                                                ' and an empty or non-numeric value gives 0.
                                                                TradeStation.LowerLimit = Val(.GetAttribute("lower"))
                                                                TradeStation.UpperLimit = Val(.GetAttribute("upper"))
                                                            Case Else
                                                                ' Unknown children are entered rather than skipped,
                                                                ' so their descendants are visited too. A tradeware
                                                                ' or limit nested inside one is still applied to
                                                                ' this station.
                                                                If Not .IsEmptyElement Then
                                                                    .Read()
                                                                    Continue Do
                                                                End If
                                                        End Select
                                                    End If
                                                    ' The station loop stops on the station end tag, and
                                                    ' the Read at the bottom of the outer loop steps
                                                    ' past it.
                                                    .Read()
                                                Loop While .Name <> "station"
                                            Else
                                                If Not .IsEmptyElement Then
                                                    .Read()
                                                    Continue Do
                                                End If
                                            End If
                                        Case Else
                                            If Not .IsEmptyElement Then
                                                .Read()
                                                Continue Do
                                            End If
                                    End Select
                                Else
                                    If Not .IsEmptyElement Then
                                        .Read()
                                        Continue Do
                                    End If
                                End If
                                ' Advances after each handled element; branches that already read
                                ' use Continue Do to avoid a double step.
                                .Read()
                            Loop While .Name <> "tradestations"
                        End If
                    Else
                        ' Nodes outside the tradestations root are stepped over: Skip jumps a
                        ' whole element, and a self-closing one is passed with Read.
                        If Not .IsEmptyElement Then .Skip() Else .Read()
                    End If
                End With
            End While

            If Not IsNothing(xmlr) Then xmlr.Close()

            If My.Computer.FileSystem.FileExists(XMLmainfile) Then My.Computer.FileSystem.DeleteFile(XMLmainfile)
            Return True
        Catch ex As Exception
            If Not IsNothing(xmlr) Then xmlr.Close()
            ' Removed here too, so a failed parse leaves no trade_stations.xml behind.
            If My.Computer.FileSystem.FileExists(XMLmainfile) Then My.Computer.FileSystem.DeleteFile(XMLmainfile)
            Return False
        End Try

    End Function

#End Region

#Region "Localization"

    ''' <summary>
    ''' Fills Loc_Soft with the interface language files found directly in Location and named
    ''' XRB2-L*.xml. When XRB2-L007.xml is not there, the embedded copy is written to Destination
    ''' and listed first. Its path is also added to TempFiles. The files in Location are added
    ''' without keys, so the same language can be listed more than once.
    ''' </summary>
    Private Sub Get_Localization_Soft(ByVal Location As String, ByVal Destination As String)

        Dim XMLmainfile As String = "XRB2-L007.xml"
        Dim XMLtext As String
        Dim XMLfile As String

        Loc_Soft = New Microsoft.VisualBasic.Collection

        If Not My.Computer.FileSystem.FileExists(Location & "\" & XMLmainfile) Then
            System.IO.File.Delete(Destination & "\" & XMLmainfile)
            XMLtext = My.Resources.XRB2_L007
            Dim sw As New StreamWriter(Destination & "\" & XMLmainfile, True, System.Text.Encoding.UTF8)
            sw.Write(XMLtext)
            sw.Flush()
            sw.Close()
            Loc_Soft.Add(New localization_file With {.File = Destination & "\" & XMLmainfile})
            TempFiles.Add(Destination & "\" & XMLmainfile)
        End If

        For Each XMLfile In IO.Directory.EnumerateFiles(Location, "XRB2-L*.xml", SearchOption.TopDirectoryOnly)
            Loc_Soft.Add(New localization_file With {.File = XMLfile})
        Next

    End Sub

    ''' <summary>
    ''' Writes the embedded XRB2_L007 resource into the folder stored under the Folders/GamePath
    ''' setting, as XRB2-L000.xml, replacing any earlier file. An empty setting means no game folder
    ''' is known, and nothing is written.
    ''' </summary>
    Public Sub Save_Localization_Soft()

        Dim Destination As String = GetSetting(Application.ProductName, "Folders", "GamePath", "")
        Dim XMLmainfile As String
        Dim XMLtext As String
        XMLmainfile = "XRB2-L000.xml"
        If Len(Destination) <> 0 Then
            System.IO.File.Delete(Destination & "\" & XMLmainfile)
            XMLtext = My.Resources.XRB2_L007
            Dim sw As New StreamWriter(Destination & "\" & XMLmainfile, True, System.Text.Encoding.UTF8)
            sw.Write(XMLtext)
            sw.Flush()
            sw.Close()
        End If

    End Sub

    ''' <summary>
    ''' Chooses the interface language from the Localization/Interface setting and passes each
    ''' Loc_Soft file whose Id matches to Read_Localization. A stored 0, the default when nothing is
    ''' stored, becomes 7 and is saved. If no file matched, 7 is saved and loaded instead. If no
    ''' file has Id 7 either, no interface text is read.
    ''' </summary>
    Private Sub Load_Localization_Soft()

        Dim FileLoaded As Boolean = False
        Dim Localization As Integer

        ' GetSetting returns a string; converting it to Integer throws if the stored value is not
        ' numeric.
        Localization = GetSetting(Application.ProductName, "Localization", "Interface", "0")
        If Localization = 0 Then
            Localization = 7
            SaveSetting(Application.ProductName, "Localization", "Interface", Localization)
        End If

        ' Every matching file is read, not only the first, in the order the files were added to
        ' Loc_Soft.
        For Each Localize_Soft As localization_file In Loc_Soft
            If Localize_Soft.Id = Localization Then
                Read_Localization(Localize_Soft.File)
                FileLoaded = True
            End If
        Next

        If Not FileLoaded Then
            Localization = 7
            SaveSetting(Application.ProductName, "Localization", "Interface", Localization)
            For Each Localize_Soft As localization_file In Loc_Soft
                If Localize_Soft.Id = Localization Then
                    Read_Localization(Localize_Soft.File)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Picks the game language number and then extracts and parses the matching catalog
    ''' localization file. The number comes from the Localization/Game setting, then from the first
    ''' line of lang.dat in Location, then defaults to 44, and whichever is chosen is saved. Returns
    ''' True at the first Loc_Game file that Read_Lang parses, and False when none matches or all
    ''' fail.
    ''' </summary>
    Private Function Load_Localization_Game(ByVal Location As String, ByVal Destination As String) As Boolean

        Dim Localization As Integer
        Dim FilesId As Microsoft.VisualBasic.Collection
        Dim FileId As String

        Localization = GetSetting(Application.ProductName, "Localization", "Game", "0")
        If Localization = 0 AndAlso System.IO.File.Exists(Location & "\lang.dat") Then
            ' File number 1 is also used by Read_IndexedFiles and Get_IndexedFiles, so none of
            ' them may hold it open while this runs.
            FileOpen(1, Location & "\lang.dat", OpenMode.Input, OpenAccess.Read, OpenShare.LockWrite)
            Localization = FileSystem.LineInput(1)
            SaveSetting(Application.ProductName, "Localization", "Game", Localization)
            FileClose(1)
        End If

        If Localization = 0 Then
            Localization = 44
            SaveSetting(Application.ProductName, "Localization", "Game", Localization)
        End If

        For Each Loc As localization_file In Loc_Game
            If Loc.Id = Localization Then
                FilesId = New Microsoft.VisualBasic.Collection
                ' Strips the extension to get the catalog key: "0001-L044.xml" gives "0001-L044",
                ' the FileID that Read_IndexedFiles stored.
                FileId = Mid(Loc.File, 1, InStrRev(Loc.File, ".xml") - 1)
                FilesId.Add(FileId, FileId)
                ' Get_IndexedFiles returns extracted paths keyed by id; item 1 is the single file
                ' just requested.
                If Read_Lang(Get_IndexedFiles(FilesId, Destination)(1)) Then Return True
            End If
        Next

        Return False

    End Function

#End Region

#Region "IndexedFiles"

    ''' <summary>
    ''' Builds IndexedFiles from every .cat file directly under Location. Each catalog line names
    ''' one entry in the .dat file of the same base name. An entry's 1-based byte offset is 1 plus
    ''' the sizes of all earlier lines in that catalog. Kept entries are macro files, the names in
    ''' FirstFiles and 0001-L language files, which also go into Loc_Game. Any failure sets
    ''' IndexedFiles to Nothing and returns False.
    ''' </summary>
    Private Function Read_IndexedFiles(ByVal Location As String) As Boolean

        Dim FilePath As String
        Dim CATbuffer As String
        Dim lst1 As Integer
        Dim lst2 As Integer
        Dim FileID As String
        Dim FileName As String
        Dim FileSize As Long
        Dim FileStorage As String
        Dim FilePos As Long
        Dim UpdatedXMLFile As xr_file_XML = Nothing
        Dim bFileFound As Boolean = False

        ' Each name matches only with a slash before it and a space after it, so the whole name
        ' must match and it must sit inside a folder; "a/xmacros.xml " does not match
        ' "macros.xml".
        Dim FirstFiles As New Microsoft.VisualBasic.Collection
        FirstFiles.Add("wares.xml")
        FirstFiles.Add("macros.xml")
        FirstFiles.Add("macro.xml")
        FirstFiles.Add("factions.xml")
        FirstFiles.Add("galaxy.xml")
        FirstFiles.Add("clusters.xml")
        FirstFiles.Add("sectors.xml")
        FirstFiles.Add("zones.xml")
        FirstFiles.Add("sechighways.xml")
        FirstFiles.Add("zonehighways.xml")
        FirstFiles.Add("region_definitions.xml")
        FirstFiles.Add("ships.xml")

        IndexedFiles = New Microsoft.VisualBasic.Collection

        Try
            For Each FilePath In IO.Directory.EnumerateFiles(Location, "*.cat", SearchOption.TopDirectoryOnly)
                Try
                    FileOpen(1, FilePath, OpenMode.Input, OpenAccess.Read, OpenShare.LockWrite)

                    lst2 = InStrRev(FilePath, ".")
                    ' Storage is the catalog path with its extension replaced: "C:\g\01.cat" gives
                    ' "C:\g\01.dat".
                    FileStorage = Mid(FilePath, 1, lst2) & "dat"

                    ' Starts at 1 because FileGet in Get_IndexedFiles takes 1-based byte
                    ' positions.
                    FilePos = 1
                    While (Not EOF(1))

                        CATbuffer = FileSystem.LineInput(1)

                        ' Parsed from the right so that paths containing spaces still work. The
                        ' size is the third space-separated field from the end, and the path is
                        ' everything before it. For "a/b/wares.xml 1234 567 abc" the size is 1234,
                        ' FileName is "wares.xml" and FileID is "wares". A line with fewer than
                        ' three spaces, or a name without a dot, gives Mid a negative length,
                        ' which throws.
                        lst2 = InStrRev(CATbuffer, " ")
                        lst1 = InStrRev(Mid(CATbuffer, 1, lst2 - 1), " ")
                        lst1 = InStrRev(Mid(CATbuffer, 1, lst2 - 1), " ")
                        lst2 = InStrRev(Mid(CATbuffer, 1, lst1 - 1), " ")
                        FileSize = Mid(CATbuffer, lst2 + 1, lst1 - lst2 - 1)

                        Dim CatalogEntryPath As String = Mid(CATbuffer, 1, lst2 - 1)
                        lst2 = InStrRev(CatalogEntryPath, "/")
                        FileName = Mid(CatalogEntryPath, lst2 + 1)
                        lst1 = InStrRev(FileName, ".")
                        FileID = Mid(FileName, 1, lst1 - 1)

                        ' Entries ending in _macro.xml are indexed. If the FileID is already known
                        ' from an earlier line or catalog, that record is overwritten. The last
                        ' occurrence, in the order EnumerateFiles returns catalogs, decides the
                        ' .dat file and offset.
                        If InStr(CATbuffer, "_macro.xml ") <> 0 Then
                            bFileFound = False
                            If IndexedFiles.Count > 0 Then
                                For Each File As xr_file_XML In IndexedFiles
                                    If File.Id = FileID Then
                                        UpdatedXMLFile = File
                                        bFileFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not bFileFound Then
                                IndexedFiles.Add(New xr_file_XML, FileID)
                                UpdatedXMLFile = IndexedFiles.Item(FileID)
                            End If
                            UpdatedXMLFile.Id = FileID
                            UpdatedXMLFile.Name = FileName
                            UpdatedXMLFile.Path = ""
                            UpdatedXMLFile.Storage = FileStorage
                            UpdatedXMLFile.Size = FileSize
                            UpdatedXMLFile.Offset = FilePos
                        End If

                        ' Same update for the fixed names; an entry that already matched the macro
                        ' rule is found by Id and rewritten.
                        For Each FirstFile As String In FirstFiles
                            If InStr(CATbuffer, "/" & FirstFile & " ") <> 0 Then
                                bFileFound = False
                                If IndexedFiles.Count > 0 Then
                                    For Each File As xr_file_XML In IndexedFiles
                                        If File.Id = FileID Then
                                            UpdatedXMLFile = File
                                            bFileFound = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                If Not bFileFound Then
                                    IndexedFiles.Add(New xr_file_XML, FileID)
                                    UpdatedXMLFile = IndexedFiles.Item(FileID)
                                End If
                                UpdatedXMLFile.Id = FileID
                                UpdatedXMLFile.Name = FileName
                                UpdatedXMLFile.Path = ""
                                UpdatedXMLFile.Storage = FileStorage
                                UpdatedXMLFile.Size = FileSize
                                UpdatedXMLFile.Offset = FilePos
                            End If
                        Next

                        ' Language entries need both substrings, as in "t/0001-L044.xml 1234 567
                        ' abc". Only the first occurrence of a FileID adds a Loc_Game entry; later
                        ' ones just update the index record.
                        If InStr(CATbuffer, "0001-L") > 0 And InStr(CATbuffer, ".xml ") > 0 Then
                            bFileFound = False
                            If IndexedFiles.Count > 0 Then
                                For Each File As xr_file_XML In IndexedFiles
                                    If File.Id = FileID Then
                                        UpdatedXMLFile = File
                                        bFileFound = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not bFileFound Then
                                IndexedFiles.Add(New xr_file_XML, FileID)
                                UpdatedXMLFile = IndexedFiles.Item(FileID)

                                If IsNothing(Loc_Game) Then Loc_Game = New Microsoft.VisualBasic.Collection
                                Dim locfile As New localization_file With {.File = FileName}
                                Loc_Game.Add(locfile, FileID)
                            End If
                            UpdatedXMLFile.Id = FileID
                            UpdatedXMLFile.Name = FileName
                            UpdatedXMLFile.Path = ""
                            UpdatedXMLFile.Storage = FileStorage
                            UpdatedXMLFile.Size = FileSize
                            UpdatedXMLFile.Offset = FilePos
                        End If

                        ' Advances for every line, kept or not, since offsets are cumulative.
                        ' Sizes 100 and 50 give offsets 1 and 101, and the next entry starts at
                        ' 151.
                        FilePos = FilePos + FileSize
                    End While
                    FileClose(1)
                Catch ex As Exception
                    ' One bad catalog discards everything indexed so far, including entries from
                    ' earlier catalogs.
                    FileClose(1)
                    IndexedFiles = Nothing
                    Return False
                End Try
            Next
            Return True
        Catch ex As Exception
            IndexedFiles = Nothing
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Copies each requested entry out of its .dat file into Destination and returns the resulting
    ''' paths keyed by FileID. Ids missing from IndexedFiles are left out, so the result can be
    ''' shorter than FilesId. An entry already extracted is returned without copying it again. When
    ''' nothing was found, the DLC lookups supply the result instead.
    ''' </summary>
    Public Function Get_IndexedFiles(ByVal FilesId As Microsoft.VisualBasic.Collection,
                                     ByVal Destination As String) As Microsoft.VisualBasic.Collection

        Dim NewFilesId As Microsoft.VisualBasic.Collection
        Dim SelectedFile As xr_file_XML = Nothing
        Dim FoundFile As Boolean = False
        Dim FileContentSize As Long
        Dim StringBuffer As String
        Dim FileId As String

        If IsNothing(FilesId) Then
            Return Nothing
        End If

        NewFilesId = New Microsoft.VisualBasic.Collection
        For Each FileId In FilesId

            FoundFile = False
            For Each IndexedFile As xr_file_XML In IndexedFiles
                If IndexedFile.Id = FileId Then
                    SelectedFile = IndexedFile
                    FoundFile = True
                    Exit For
                End If
            Next

            If FoundFile Then
                FoundFile = False
                ' TempFiles also holds plain path strings, hence the type test. An extracted
                ' record stays in TempFiles with its Destination path, so a later request for the
                ' same id finds it here.
                For Each TempItem As Object In TempFiles
                    If TypeOf TempItem Is xr_file_XML Then
                        If TempItem.Path = SelectedFile.Path Then
                            FoundFile = True
                            Exit For
                        End If
                    End If
                Next
                If FoundFile Then
                    NewFilesId.Add(SelectedFile.Path, SelectedFile.Id)
                Else
                    ' Registered under its Id before the copy; the Path set next is what later
                    ' calls compare against.
                    TempFiles.Add(SelectedFile, SelectedFile.Id)
                    SelectedFile.Path = Destination & "\" & SelectedFile.Name
                    If IO.File.Exists(SelectedFile.Path) Then IO.File.Delete(SelectedFile.Path)
                    Try
                    FileOpen(1, SelectedFile.Storage, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite)
                    FileOpen(2, SelectedFile.Path, OpenMode.Binary, OpenAccess.Write, OpenShare.LockReadWrite)
                    FileContentSize = SelectedFile.Offset
                    ' The chunks are 255 bytes: with the fixed-length flag, FileGet reads exactly
                    ' as many bytes as the buffer holds, starting at FileContentSize.
                    StringBuffer = New String(" ", 255)
                    While FileContentSize < SelectedFile.Offset + SelectedFile.Size
                        FileGet(1, StringBuffer, FileContentSize, True)
                        FileContentSize += Len(StringBuffer)
                        ' Trims the last chunk to the entry's end. With Offset 1 and Size 600 the
                        ' reads cover bytes 1-255, 256-510 and 511-765. The position is then 766,
                        ' which is 165 past the end at 601, so the last chunk is cut to 90 bytes
                        ' and 600 bytes are written in all.
                        If FileContentSize > SelectedFile.Offset + SelectedFile.Size Then StringBuffer = Mid(StringBuffer, 1, CInt(Len(StringBuffer) - (FileContentSize - (SelectedFile.Offset + SelectedFile.Size))))
                        ' No position is given, so each chunk follows the previous one in the
                        ' output file.
                        FilePut(2, StringBuffer)
                    End While
                    Finally
                    ' Both file numbers are released even when the copy throws; the exception
                    ' itself still reaches the caller.
                    FileClose(2)
                    FileClose(1)
                    End Try
                    NewFilesId.Add(SelectedFile.Path, SelectedFile.Id)
                End If
            End If
        Next

        If NewFilesId.Count <> 0 Then
            Return NewFilesId
        Else
            NewFilesId = Nothing
            ' The DLC lookups use the module's FilesDestination, not Destination. When both DLCs
            ' are enabled, the second result replaces the first.
            If DLC1Enabled Then NewFilesId = Get_DLC1_IndexedFiles(FilesId, FilesDestination)
            If DLC2Enabled Then NewFilesId = Get_DLC2_IndexedFiles(FilesId, FilesDestination)
            Return NewFilesId
        End If

    End Function

#End Region

    ''' <summary>
    ''' Loads a game language file into Lang, a collection of xr_lang_page keyed by page id, each
    ''' holding its t texts keyed by text id. A missing file shows a message and returns False,
    ''' leaving the previous Lang untouched. An XML syntax error shows a message, sets Lang to
    ''' Nothing and returns False.
    ''' </summary>
    Private Function Read_Lang(ByVal FilePath As String) As Boolean

        If Not File.Exists(FilePath) Then
            MsgBox(Localize.Text("[1001,302]: ") & vbLf & FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return False
        End If

        Dim xml As XmlTextReader = New XmlTextReader(FilePath)
        ' With whitespace nodes dropped, the node after a t element's end tag is the next element,
        ' and the t loop below depends on that.
        xml.WhitespaceHandling = WhitespaceHandling.None
        xml.XmlResolver = Nothing

        Dim SearchPage As Boolean = False
        Dim PageId As String
        Dim TextId As String
        Dim ttext As String
        Dim Xpage As xr_lang_page = Nothing

        Lang = New Microsoft.VisualBasic.Collection

        While (xml.EOF = False)
            ' Only Read is guarded here; a non-numeric page id makes CLng throw out of this
            ' function.
            Try
                xml.Read()
            Catch e As XmlException
                MsgBox(Localize.Text("[1001,301]: ") & vbLf & e.Message, MsgBoxStyle.Critical)
                xml.Close()
                Lang = Nothing
                Return False
            End Try
            If xml.IsStartElement() Then
                    Select Case xml.Name
                        Case "page"
                            PageId = xml.GetAttribute("id")
                            ' Compared as a number: a page with id "1001" or above is kept, while
                            ' "500" is skipped along with all its t entries.
                            If CLng(PageId) < 1001 Then
                                SearchPage = False
                            Else
                                Lang.Add(New xr_lang_page, PageId)
                                Xpage = Lang.Item(PageId)
                                Xpage.Id = PageId
                                SearchPage = True
                            End If
                        Case "t"
                            If SearchPage Then
                                TextId = xml.GetAttribute("id")
                                ' ReadElementString returns the text and moves past the end tag,
                                ' so this loop consumes a run of sibling t elements. It stops on
                                ' the first other node, usually the page end tag, which the outer
                                ' Read then steps past. A repeated text id within one page makes
                                ' Add throw.
                                Do
                                    ttext = xml.ReadElementString()
                                    Xpage.Text.Add(ttext, TextId)
                                    TextId = xml.GetAttribute("id")
                                Loop While xml.Name = "t"
                            Else
                            End If
                    End Select
                End If
        End While

        If Not IsNothing(xml) Then xml.Close()

        Return True

    End Function

End Module
