' Loads the game data a tool for the X Rebirth game needs at startup, and keeps the results in
' module-wide collections and objects that the rest of the program reads. LoadGameData first
' checks for other running copies and a beacon file in the temp folder, then calls Read_Game_Data.
' Read_Game_Data finds the game folder from a saved setting or a folder dialog and uses the temp
' folder for extracted files. It then reads wares, ships, builders, stations and the universe, in
' that order, followed by the two DLC sets, links regions, jumpways and gates, and deletes the
' temp files. Read_Localization and Read_AddInfo turn XML files into the Localize table and the
' AddInfo collection.
Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary

Imports Microsoft.Win32



Partial Module xr
    '_____Gloval vars_________
    Public NPC_Stations As Collection
    Public IndexedFiles As Collection
    Public Lang As Collection
    Public FilesDestination As String = Nothing
    Public StandartGalaxy As xr_universe_galaxy = Nothing
    Public TempZone As xr_universe_zone = Nothing
    Public TradeStations As New xr_tradestations
    ''' <summary>
    ''' True only while LoadGameData is running; Read_Game_Data shows progress on Form_Load only
    ''' when this is set.
    ''' </summary>
    Private IsLoading As Boolean = False
    Public Wares As Collection
    Public Builders As Collection
    Public AddInfo As Collection
    Public TempFiles As Collection
    Public TransportShips As Collection
    Public WaresSpecialists As Collection = Nothing
    ''' <summary>
    ''' Built from the shared temp folder and a fixed name, so every running copy of the program
    ''' sees the same beacon path; only whether the file exists matters, not what it contains.
    ''' </summary>
    Private _file_beacon As String = Get_TempPath() & "\X Rebirth build 2.process"
    Public NPCSkills As Collection
    Public Regions As Collection
    Public Loc_Game As Collection
    Public Loc_Soft As Collection
    ''' <summary>
    ''' Read_Localization uses this to choose between its two "file not found" messages: the first
    ''' when the value is "007", the English one for any other value.
    ''' </summary>
    Private GameLocalization As String = "007"
    Private UseLocalization As String = ""
    Public Localize As New localization
    ''' <summary>
    ''' Set by Read_Game_Data after the game folder has been chosen and saved; the local variable of
    ''' the same name inside that function hides this field, so it is written through the module
    ''' name.
    ''' </summary>
    Private FilesLocation As String = Nothing
    '----DLC-----------------------------------------
    Private Const DLC1Path As String = "\extensions\ego_dlc_teladi_outpost"
    ''' <summary>
    ''' Cleared when Read_DLC1_Data returns False; a failed DLC read does not stop the main load.
    ''' </summary>
    Public DLC1Enabled As Boolean = False
    Public DLC1IndexedFiles As Collection
    Private Const DLC2Path As String = "\extensions\ego_dlc_2"
    ''' <summary>
    ''' Cleared when Read_DLC2_Data returns False, in the same way as the first DLC flag.
    ''' </summary>
    Public DLC2Enabled As Boolean = False
    Public DLC2IndexedFiles As Collection

    '______Code____________
    'Проверка на другие копии программы
    Private Function CheckInstances() As Boolean
        ' Returns True as soon as any process other than this one shares either the executable
        ' name or the application product name; the second search catches copies whose file was
        ' renamed but whose product name is the same.
        Dim p As Boolean = False
        Dim cp As Process = Process.GetCurrentProcess
        Dim fn As String = cp.MainModule.ModuleName
        ' Drops ".exe" and everything after it, because GetProcessesByName expects the bare
        ' process name, for example "tool.exe" becomes "tool".
        fn = fn.Substring(0, fn.IndexOf(".exe"))
        Dim pc() As Process = Process.GetProcessesByName(fn)
        For i As Integer = 0 To pc.Length - 1
            If pc(i).Id <> cp.Id Then
                p = True
                Return p
            End If
        Next
        '
        fn = Application.ProductName
        pc = Process.GetProcessesByName(fn)
        For i As Integer = 0 To pc.Length - 1
            If pc(i).Id <> cp.Id Then
                p = True
                Return p
            End If
        Next
        Return p
    End Function
    Public Sub LoadGameData()
        ' A second copy ends only when another copy is running and the beacon also exists, that
        ' is, while that other copy is still loading; once loading has finished, more copies may
        ' start.
        If CheckInstances() And IO.File.Exists(_file_beacon) Then
            End
        End If

        ' Removes a beacon left over from a run that was not cleaned up, so a new one can be
        ' written.
        If IO.File.Exists(_file_beacon) Then IO.File.Delete(_file_beacon)
        ' Uses file number 1 from the legacy VB file I/O; the beacon stays on disk for the whole
        ' load and is deleted straight after Read_Game_Data returns.
        FileOpen(1, _file_beacon, OpenMode.Binary, OpenAccess.Write, OpenShare.LockWrite)
        FilePut(1, "loadind")
        FileClose(1)

        IsLoading = True
        Dim returnValue As Boolean = Read_Game_Data()
        ' The beacon is deleted before the result is checked, so a failed load does not leave it
        ' behind to block later copies.
        IO.File.Delete(_file_beacon)
        ' End stops the whole application at once when any reading step reported failure.
        If returnValue = False Then End
        IsLoading = False
    End Sub

    '---------------Reading-----------------
    Private Function Get_FilesLocation() As String
        ' Returns Nothing when the user cancels; Read_Game_Data treats Nothing as a reason to
        ' stop.
        Dim fbd As New FolderBrowserDialog
        fbd.ShowNewFolderButton = False
        fbd.Description = "Укажите папку X Rebirth (Select X Rebith folder):"
        If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return fbd.SelectedPath
        Else
            Return Nothing
        End If
    End Function

    Public Function Get_TempPath() As String
        Dim tmp As String = My.Computer.FileSystem.GetTempFileName()
        My.Computer.FileSystem.DeleteFile(tmp)
        ' Get_TempPath makes a temp file only to learn its folder, deletes it, and keeps
        ' everything before the last path separator. For example, "C:\Temp\tmp12.tmp" gives "C:\Temp"
        ' with no trailing separator, so callers add "\name" themselves.
        Dim pos As Integer = InStrRev(tmp, IO.Path.DirectorySeparatorChar)
        ' With no separator in the temp file name, Nothing is returned, and Read_Game_Data then
        ' reports a failure and stops.
        If pos > 0 Then
            Return Mid(tmp, 1, pos - 1)
        Else
            Return Nothing
        End If
    End Function

    Private Function Read_Game_Data() As Boolean
        ' These strings are used both as the names passed to Get_IndexedFiles and as the keys for
        ' looking up its results, so one name must not be added twice to the same list, because
        ' Collection.Add rejects a duplicate key.
        Dim WaresList As String = "wares"
        Dim MacrosList As String = "macros"
        Dim FilesLocation As String = ""
        Dim FilesDestination As String = ""
        'data
        Dim ShipsList As String = "ships"
        Dim Macro As String = "macro"
        Dim Factions As String = "factions"
        Dim Galaxy As String = "galaxy"
        Dim Cluster As String = "clusters"
        Dim Sector As String = "sectors"
        Dim Zone As String = "zones"
        Dim SectorHighWays As String = "sechighways"
        Dim ZoneHighWays As String = "zonehighways"
        Dim RegionDefenitions As String = "region_definitions"
        '-------
        Dim BuildersList As Collection = Nothing
        Dim data As Collection = Nothing
        Dim ListOfIndexedFiles As Collection = Nothing
        Dim indexedFiles As Collection = Nothing
        'проверяем наличие сохранённой папки с игрой
        FilesLocation = GetSetting(Application.ProductName, "Folders", "GamePath", "")
        If My.Computer.FileSystem.DirectoryExists(FilesLocation) = False Then
            FilesLocation = Get_FilesLocation()
            If IsNothing(FilesLocation) Then
                MsgBox("Не указана папка X Rebirth. Работа программы будет прервана." & vbCr & "X Rebith folder not selected. The program will be stopped.", vbExclamation, Application.ProductName)
                Return False
            Else
                SaveSetting(Application.ProductName, "Folders", "GamePath", FilesLocation)
            End If
        End If
        xr.FilesLocation = FilesLocation
        ' A folder is accepted only if it holds XRebirth.exe; otherwise the saved path is reset to
        ' empty so the next start asks again, and the program ends.
        If IO.File.Exists(FilesLocation & "\XRebirth.exe") = False Then
            MsgBox("Указана неверная папка X Rebirth. Работа программы будет остановлена, уазанная папка будет сброшена." & vbCr & "Select incorrect X Rebirth folder. The program will be stopped, the specified folder will be canceled.", MsgBoxStyle.Critical, Application.ProductName)
            SaveSetting(Application.ProductName, "Folders", "GamePath", "")
            End
        End If

        FilesDestination = Get_TempPath()
        If IsNothing(FilesDestination) Then
            MsgBox(Localize.Text("Не удалось получить временную папку." & vbCr & "Failed to get temporary folder."), vbExclamation, Application.ProductName)
            Return False
        End If
        xr.FilesDestination = FilesDestination

        ' Helpers called later add the paths of the files they extract here, either as xr_file_XML
        ' objects or as plain strings; the cleanup at the end of this function deletes both kinds.
        TempFiles = New Collection
        ' Set_AddInfo must write addinfo.xml into the temp folder before Read_AddInfo reads it,
        ' and the file is deleted straight after it has been read.
        If Set_AddInfo(FilesDestination) = False Then Return False
        If Read_AddInfo(FilesDestination) = False Then Return False
        ' удаляем файл
        IO.File.Delete(FilesDestination & "\addinfo.xml")

        If Read_Skills(FilesDestination) = False Then Return False
        ' Reads the game's file index from the game folder; every later Get_IndexedFiles call
        ' depends on it to find files by name.
        If Read_IndexedFiles(FilesLocation) = False Then Return False

        ' Program text is prepared and loaded before game text, and before any Localize.Text
        ' lookup of the "[section,id]" status keys shown below.
        Get_Localization_Soft(FilesLocation, FilesDestination)
        Load_Localization_Soft()
        If Load_Localization_Game(FilesLocation, FilesDestination) = False Then
            MsgBox(Localize.Text("Не удалось загрузить локализацию X Rebirth." & vbCr & "Failed to load localization of X Rebirth."), vbExclamation, Application.ProductName)
            Return False
        End If

        ' The progress window is shown only during the initial load; Refresh repaints it because
        ' the reading steps that follow block the message loop.
        If xr.IsLoading = True Then
            Form_Load.Show()
            Form_Load.SetLoadingStatus(Localize.Text("[1,11]"))
            Form_Load.Refresh()
        End If

        'Оружие и пр.
        ListOfIndexedFiles = New Collection
        ListOfIndexedFiles.Add(WaresList, WaresList)

        ' Get_IndexedFiles returns a collection whose entries are looked up by the same keys that
        ' were passed in, for example indexedFiles("wares").
        indexedFiles = Get_IndexedFiles(ListOfIndexedFiles, FilesDestination)

        If xr.IsLoading = True Then
            Form_Load.SetLoadingStatus(Localize.Text("[1,12]"))
        End If

        If Read_Wares(indexedFiles(WaresList)) = False Then Return False
        ' Trade stations are read right after the wares.
        If Read_Tradestation(FilesDestination) = False Then Return False

        ListOfIndexedFiles = New Collection
        ListOfIndexedFiles.Add(ShipsList, ShipsList)
        indexedFiles = Get_IndexedFiles(ListOfIndexedFiles, FilesDestination)
        If xr.IsLoading = True Then
            Form_Load.SetLoadingStatus(Localize.Text("[1,13]"))
        End If
        If Read_Ships(indexedFiles(ShipsList)) = False Then Return False

        ListOfIndexedFiles = New Collection
        ListOfIndexedFiles.Add(MacrosList, MacrosList)
        indexedFiles = Get_IndexedFiles(ListOfIndexedFiles, FilesDestination)
        If xr.IsLoading = True Then
            Form_Load.SetLoadingStatus(Localize.Text("[1,14]"))
        End If
        ' Read_Macros returns the names of the macros that match the builder prefix, or Nothing on
        ' failure; those names then become the next list of files to look up.
        BuildersList = Read_Macros(indexedFiles(MacrosList), "units_size_xl_builder_ship_")
        If IsNothing(BuildersList) Then Return False

        ListOfIndexedFiles = New Collection
        For Each fName As String In BuildersList
            ListOfIndexedFiles.Add(fName, fName)
        Next
        indexedFiles = Get_IndexedFiles(ListOfIndexedFiles, FilesDestination)

        ' A missing result here stops the load, which the earlier wares and ships lookups do not
        ' check for.
        If IsNothing(indexedFiles) Then Return False
        If Read_Builders(indexedFiles) = False Then Return False

        ' Keys the builders by the name of their build module; two builders sharing one build
        ' module name would make Collection.Add raise an error.
        Dim builderIndexed As New Collection
        For Each builder As xr_builder In Builders
            builderIndexed.Add(builder.Buildmodule.Name, builder.Buildmodule.Name)
        Next

        If xr.IsLoading = True Then
            Form_Load.SetLoadingStatus(Localize.Text("[1,15]"))
            Form_Load.Refresh()
        End If

        indexedFiles = Get_IndexedFiles(builderIndexed, FilesDestination)
        If IsNothing(indexedFiles) Then Return False
        ListOfIndexedFiles = Nothing
        ' Each build module file gives a list of station files; a module whose list resolves to
        ' Nothing is skipped, and Read_Station runs for each file that is found.
        For Each Name In indexedFiles
            ListOfIndexedFiles = Read_Buildmodule(Name)
            data = Get_IndexedFiles(ListOfIndexedFiles, FilesDestination)
            If IsNothing(data) = False Then
                For Each k In data
                    Read_Station(k)
                    ' DoEvents keeps the progress window responsive during this long nested loop.
                    Application.DoEvents()
                Next
            End If
        Next

        If xr.IsLoading = True Then
            Form_Load.SetLoadingStatus(Localize.Text("[1,16]"))
            Form_Load.Refresh()
        End If

        ' The universe files are fetched in one lookup and read in the fixed order below.
        ListOfIndexedFiles = New Collection
        ListOfIndexedFiles.Add(Macro, Macro)
        ListOfIndexedFiles.Add(Factions, Factions)
        ListOfIndexedFiles.Add(Galaxy, Galaxy)
        ListOfIndexedFiles.Add(Cluster, Cluster)
        ListOfIndexedFiles.Add(Sector, Sector)
        ListOfIndexedFiles.Add(Zone, Zone)
        ListOfIndexedFiles.Add(SectorHighWays, SectorHighWays)
        ListOfIndexedFiles.Add(ZoneHighWays, ZoneHighWays)
        '------------------- Regions --------------
        ListOfIndexedFiles.Add(RegionDefenitions, RegionDefenitions)


        indexedFiles = Get_IndexedFiles(ListOfIndexedFiles, FilesDestination)
        If Read_Macro(indexedFiles(Macro)) = False Then Return False
        Application.DoEvents()
        ' Makes sure a default galaxy object exists before factions, galaxy, clusters, sectors and
        ' zones are read, whether or not Read_Macro has already created one.
        If xr.StandartGalaxy Is Nothing Then
            xr.StandartGalaxy = New xr_universe_galaxy With {.IsStandartGalaxy = True}
        End If
        If Read_Factions(indexedFiles(Factions)) = False Then Return False
        Application.DoEvents()
        If Read_Galaxy(indexedFiles(Galaxy)) = False Then Return False
        Application.DoEvents()
        If Read_Clusters(indexedFiles(Cluster)) = False Then Return False
        Application.DoEvents()
        If Read_Sectors(indexedFiles(Sector)) = False Then Return False
        Application.DoEvents()
        If Read_Zones(indexedFiles(Zone)) = False Then Return False
        Application.DoEvents()
        '----------------------------------Секторные магистрали----------------------------------
        If Read_SecHighWays(indexedFiles(SectorHighWays)) = False Then Return False
        Application.DoEvents()
        '--------------------- Зональные магистрали ---------------------------------
        If Read_ZoneHighWays(indexedFiles(ZoneHighWays)) = False Then Return False
        Application.DoEvents()

        '------------------- Regions --------------
        If Read_Region_Defenitions(indexedFiles(RegionDefenitions)) = False Then Return False
        Application.DoEvents()
        '--------------------------- Reading DLC data ---------------
        If Read_DLC1_Data(FilesLocation, FilesDestination) = False Then DLC1Enabled = False
        If Read_DLC2_Data(FilesLocation, FilesDestination) = False Then DLC2Enabled = False
        '------------------------------------------------------------
        Set_Regions()
        If Not StandartGalaxy Is Nothing Then
            StandartGalaxy.InitializeJumpways()
        End If
        Set_SecHighWay_Gate()

        If xr.IsLoading = True Then
            Form_Load.SetLoadingStatus(Localize.Text("[1,18]"))
            Form_Load.Refresh()
        End If

        '-------------Удаляем временные файлы-------------
        For Each temp In TempFiles
            If TypeOf temp Is xr_file_XML Then
                IO.File.Delete(temp.Path)
            End If
            If TypeOf temp Is String Then
                IO.File.Delete(temp)
            End If
        Next
        TempFiles = New Collection

        If xr.IsLoading = True Then xr.IsLoading = False
        Return True
    End Function

    ''' <summary>
    ''' Returns False when the file is missing or is not valid XML; in that second case Localize is
    ''' set to Nothing, so callers must not use it after a False result.
    ''' </summary>
    Private Function Read_Localization(ByVal filePath As String) As Boolean
        Dim myXr As XmlTextReader
        Dim tempStr As String
        Dim tempStr2 As String
        Dim tempBool As Boolean

        If Not IO.File.Exists(filePath) Then
            Select Case GameLocalization
                Case "007"
                    MsgBox("Файл языкового пакета не найден!" & vbLf & filePath, MsgBoxStyle.Exclamation, Application.ProductName)
                Case Else
                    MsgBox("Language Pack file not found!" & vbLf & filePath, MsgBoxStyle.Exclamation, Application.ProductName)
            End Select
            Return False
        End If
        myXr = New XmlTextReader(filePath)
        myXr.XmlResolver = Nothing
        myXr.WhitespaceHandling = WhitespaceHandling.None
        ' Starts a new table, so text from any earlier language file is discarded.
        Localize = New localization
        Do While Not myXr.EOF
            Try
                With myXr
                    .MoveToContent()
                    If .IsStartElement() Then
                        ' Only the "language" element is walked into; any other top-level element
                        ' is skipped whole, together with its content.
                        Select Case .Name
                            Case "language"
                                Localize.Id = .GetAttribute("id")
                                Localize.Name = .GetAttribute("localization")
                                Localize.Author = .GetAttribute("author")
                                If Not .IsEmptyElement Then
                                    Do
                                        .Read()
                                        If .IsStartElement() Then
                                            Select Case .Name
                                                Case "section"
                                                    tempStr = .GetAttribute("id")
                                                    tempStr2 = .GetAttribute("descr")
                                                    ' Only sections whose numeric id is at least 1 are
                                                    ' loaded, and entries in lower sections are skipped,
                                                    ' for example section "0".
                                                    If CLng(tempStr) >= 1 Then
                                                        tempBool = True
                                                    Else
                                                        tempBool = False
                                                    End If
                                                    If Not .IsEmptyElement Then
                                                        .Read()
                                                        Do
                                                            If .IsStartElement Then
                                                                Select Case .Name
                                                                    Case "t"
                                                                        ' Each "t" entry is stored under its section id and
                                                                        ' its own id, for example section "1001" with entry
                                                                        ' "301" is stored as ("1001", "301", text), which is
                                                                        ' what Localize.Text("[1001,301]") later finds;
                                                                        ' ReadElementString moves past the element, so no
                                                                        ' extra Read is needed.
                                                                        If tempBool Then
                                                                            tempStr2 = .GetAttribute("id")
                                                                            Dim tempStr3 As String = .ReadElementString()
                                                                            Localize.Add(tempStr, tempStr2, tempStr3)
                                                                        Else
                                                                            .Skip()
                                                                        End If
                                                                    Case Else
                                                                        If Not .IsEmptyElement Then
                                                                            .Skip()
                                                                        Else
                                                                            .Read()
                                                                        End If
                                                                End Select
                                                            Else
                                                                .Read()
                                                            End If
                                                        Loop While .Name <> "section"
                                                    End If
                                                Case Else
                                                    If Not .IsEmptyElement Then
                                                        .Skip()
                                                    End If
                                            End Select
                                        End If
                                    Loop While myXr.Name <> "language"
                                End If
                            Case Else
                                If Not .IsEmptyElement Then
                                    .Skip()
                                End If
                        End Select
                    End If
                    ' Every pass ends with one Read, so MoveToContent on the next pass starts from
                    ' a fresh node.
                    .Read()
                End With
            Catch xEr As XmlException
                ' Any malformed XML closes the reader and stops parsing at once, so no partial
                ' table is kept.
                If GameLocalization = "007" Then
                    MsgBox(Localize.Text("[1001,301]: ") & vbLf & xEr.Message, MsgBoxStyle.Critical, Nothing)
                Else
                    MsgBox(Localize.Text("[1001,301]: ") & vbLf & xEr.Message, MsgBoxStyle.Critical, Nothing)
                End If
                Localize = Nothing
                myXr.Close()
                Return False
            End Try
        Loop
        If Not IsNothing(myXr) Then myXr.Close()
        Return True
    End Function

    ''' <summary>
    ''' Merges several lists from addinfo.xml into one collection keyed by ref, so later lookups by
    ''' ref find one id and name whatever list the entry came from.
    ''' </summary>
    Private Function Read_AddInfo(ByVal Location) As Boolean
        Dim Path As String = Location & "\" & "addinfo.xml"
        Dim myXr As XmlTextReader = Nothing
        Dim addinf As xr_addinfo = Nothing
        Dim isAvailable As Boolean = False
        myXr = New XmlTextReader(Path)
        myXr.XmlResolver = Nothing
        myXr.WhitespaceHandling = WhitespaceHandling.None
        ' AddInfo is rebuilt on each call; a read error leaves it Nothing and returns False.
        AddInfo = New Collection
        Do While Not myXr.EOF
            Try
                myXr.Read()
            Catch xEr As XmlException
                MsgBox(Localize.Text("[1001,301]: ") & vbLf & xEr.Message, MsgBoxStyle.Critical, Nothing)
                AddInfo = Nothing
                Return False
            End Try
            If myXr.IsStartElement() Then
                Select Case myXr.Name
                    Case "builders"
                        Dim tempRef As String = Nothing
                        Dim tempName As String = Nothing
                        ' Moves to the first child and then keeps reading while the current node
                        ' is a "builder", so the list is read only while those elements follow one
                        ' another.
                        myXr.Read()
                        Do
                            If myXr.Name = "builder" Then
                                isAvailable = False
                                tempRef = myXr.GetAttribute("ref")
                                tempName = myXr.GetAttribute("name")
                                ' Before adding, AddInfo is scanned by id, because Collection.Add
                                ' raises an error on a key that already exists; when a ref
                                ' repeats, the last name read replaces the earlier one.
                                For Each temp As xr_addinfo In AddInfo
                                    If temp.Id = tempRef Then
                                        isAvailable = True
                                        Exit For
                                    End If
                                Next
                                If isAvailable = False Then
                                    AddInfo.Add(New xr_addinfo, tempRef)
                                End If

                                addinf = AddInfo(tempRef)
                                addinf.Id = tempRef
                                addinf.Name = tempName
                            End If
                            myXr.Read()
                        Loop While myXr.Name = "builder"
                    ' This list, the "effects" list with "specialist" entries and the "transports"
                    ' list with "cargo" entries below are handled the same way as "builders", and
                    ' all four write into the one AddInfo collection keyed by ref.
                    Case "builders_short"
                        Dim tempRef As String = Nothing
                        Dim tempName As String = Nothing
                        myXr.Read()
                        Do
                            If myXr.Name = "builder" Then
                                isAvailable = False
                                tempRef = myXr.GetAttribute("ref")
                                tempName = myXr.GetAttribute("name")
                                For Each temp As xr_addinfo In AddInfo
                                    If temp.Id = tempRef Then
                                        isAvailable = True
                                        Exit For
                                    End If
                                Next
                                If isAvailable = False Then
                                    AddInfo.Add(New xr_addinfo, tempRef)
                                End If

                                addinf = AddInfo(tempRef)
                                addinf.Id = tempRef
                                addinf.Name = tempName
                            End If
                            myXr.Read()
                        Loop While myXr.Name = "builder"
                    Case "effects"
                        Dim tempRef As String = Nothing
                        Dim tempName As String = Nothing
                        myXr.Read()
                        Do
                            If myXr.Name = "specialist" Then
                                isAvailable = False
                                tempRef = myXr.GetAttribute("ref")
                                tempName = myXr.GetAttribute("name")
                                For Each temp As xr_addinfo In AddInfo
                                    If temp.Id = tempRef Then
                                        isAvailable = True
                                        Exit For
                                    End If
                                Next
                                If isAvailable = False Then
                                    AddInfo.Add(New xr_addinfo, tempRef)
                                End If

                                addinf = AddInfo(tempRef)
                                addinf.Id = tempRef
                                addinf.Name = tempName
                            End If
                            myXr.Read()
                        Loop While myXr.Name = "specialist"
                    Case "transports"
                        Dim tempRef As String = Nothing
                        Dim tempName As String = Nothing
                        myXr.Read()
                        Do
                            If myXr.Name = "cargo" Then
                                isAvailable = False
                                tempRef = myXr.GetAttribute("ref")
                                tempName = myXr.GetAttribute("name")
                                For Each temp As xr_addinfo In AddInfo
                                    If temp.Id = tempRef Then
                                        isAvailable = True
                                        Exit For
                                    End If
                                Next
                                If isAvailable = False Then
                                    AddInfo.Add(New xr_addinfo, tempRef)
                                End If

                                addinf = AddInfo(tempRef)
                                addinf.Id = tempRef
                                addinf.Name = tempName
                            End If
                            myXr.Read()
                        Loop While myXr.Name = "cargo"
                    Case "skills"
                        Dim tempRef As String = ""
                        Dim tempName As String = ""
                        With myXr
                            ' An empty "skills" element has no children and no closing tag, so the
                            ' loop moves straight on to the next node.
                            If .IsEmptyElement Then
                                Continue Do
                            End If
                            Do
                                .Read()
                                If .IsStartElement Then
                                    Select Case .Name
                                        ' Skill entries are merged by ref like the other lists,
                                        ' while any other child element is skipped with its
                                        ' content.
                                        Case "skill"
                                            isAvailable = False
                                            tempRef = myXr.GetAttribute("ref")
                                            tempName = myXr.GetAttribute("name")
                                            For Each temp As xr_addinfo In AddInfo
                                                If temp.Id = tempRef Then
                                                    isAvailable = True
                                                    Exit For
                                                End If
                                            Next
                                            If isAvailable = False Then
                                                AddInfo.Add(New xr_addinfo, tempRef)
                                            End If

                                            addinf = AddInfo(tempRef)
                                            addinf.Id = tempRef
                                            addinf.Name = tempName
                                        Case Else
                                            If Not .IsEmptyElement Then
                                                .Skip()
                                            End If
                                    End Select
                                End If
                            Loop While .Name <> "skills"
                        End With
                End Select
            End If
        Loop
        If Not IsNothing(myXr) Then myXr.Close()
        Return True
    End Function

End Module
