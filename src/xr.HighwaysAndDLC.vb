' Loads extension content into the shared universe model. Each DLC loader checks that its folder
' exists, indexes the .cat catalogues that say where each packed file sits inside the matching
' .dat storage, extracts the needed entries to the destination folder, and then passes the
' extracted paths to the readers in a fixed order. DLC1IndexedFiles is filled by the index reader
' and consumed by the extractor, which records extracted entries in TempFiles so that a path
' already present is reused instead of copied again. Read_ZoneHighWays is the last geometry stage:
' it only enriches highways that earlier stages already placed in StandartGalaxy, adding entry and
' exit positions, spline points and radius.
Imports System.Math
Imports System.IO
Imports System.Xml

Partial Module xr

    ''' <summary>
    ''' Streams the zone highway macro file and, for each macro whose name matches a highway already
    ''' in StandartGalaxy, fills in entry and exit point positions from its connections and spline
    ''' points and radius from its splinetube boundary. Macros with no matching highway are passed
    ''' over by the outer loop. Returns False when the file is missing or the top-level read hits
    ''' malformed XML, which also clears StandartGalaxy; otherwise returns True.
    ''' </summary>
    Private Function Read_ZoneHighWays(ByVal FilePath As String) As Boolean
        Dim Reader As XmlTextReader = Nothing
        Dim Galaxy As xr_universe_galaxy = StandartGalaxy
        Dim Cluster As xr_universe_cluster = Nothing
        Dim Sector As xr_universe_sector = Nothing
        ' Declared outside the loops so that the matching highway is still held after the nested
        ' For Each searches exit.
        Dim Highway As xr_universe_highway = Nothing

        'Check if File exists
        If Not System.IO.File.Exists(FilePath) Then
            'End search if can't find
            MsgBox(Localize.Text("[1001,302]: ") + vbLf + FilePath, MsgBoxStyle.Exclamation, Application.ProductName)
            Return False
        End If

        'Open Reader
        Reader = New XmlTextReader(FilePath)
        ' Dropping whitespace nodes means that whitespace-only text never sits between elements,
        ' so the end-tag name checks below land on the element and end-element nodes they expect.
        Reader.WhitespaceHandling = WhitespaceHandling.None

        'Read whole Document
        While Not Reader.EOF

            'Find next node
            Try
                ' A parse error here shows the message, clears StandartGalaxy and stops the whole
                ' load.
                Reader.Read()
            Catch Exception As XmlException
                'Invalid XML-String => Throw exception
                MsgBox(Localize.Text("[1001,301]: ") + vbLf + Exception.Message, MsgBoxStyle.Critical, Nothing)

                'Reset to stay save
                StandartGalaxy = Nothing

                ' The reader is closed before returning, so the file handle is released.
                Reader.Close()
                Return False
            End Try

            'Checkss if it is startelement
            If Not Reader.IsStartElement() Then Continue While

            'Read element
            Select Case Reader.Name
                ' The name attribute of the macro is compared against highway Ids to pick the
                ' target highway.
                Case "macro"
                    'Read information
                    Dim Id As String = Reader.GetAttribute("name")
                    Dim mclass As String = Reader.GetAttribute("class")

                    'Get Highway
                    Dim Done As Boolean = False
                    ' The Done flag stops the outer loops once the inner loop finds the Id,
                    ' because Exit For only leaves the innermost loop.
                    For Each Cluster In Galaxy.Clusters
                        If Done Then Exit For
                        For Each Sector In Cluster.Sectors
                            If Done Then Exit For
                            For Each Highway In Sector.HighWays
                                If Highway.Id = Id Then
                                    Done = True
                                    Exit For
                                End If
                            Next
                        Next
                    Next
                    ' When a For Each ends without a match, the loop variable still holds the last
                    ' highway visited, so it has to be cleared here; otherwise the data would be
                    ' written to an unrelated highway.
                    If Not Done Then Highway = Nothing

                    'Read only, if Highway found
                    If Not IsNothing(Highway) Then

                        'Get Infos
                        Do
                            'Find next node
                            Reader.Read()

                            'Checkss if it is startelement
                            If Not Reader.IsStartElement() Then Continue Do

                            'Check name
                            Select Case Reader.Name
                                ' Component children carry nothing this reader needs, so the case
                                ' just lets the loop move on to the next node.
                                Case "component"

                                ' Reads connection elements until the reader reaches the closing
                                ' connections tag.
                                Case "connections"
                                    'Read information
                                    Do
                                        'Find next node
                                        Reader.Read()

                                        'Checkss if it is startelement
                                        If Not Reader.IsStartElement() Then Continue Do

                                        'Check name
                                        Select Case Reader.Name
                                            Case "connection"
                                                'Create Highwaypoint reference
                                                Dim Point As xr_universe_highway_point = Nothing
                                                ' Only entrypoint and exitpoint refs pick a target.
                                                ' Any other ref leaves Point as Nothing, so
                                                ' positions inside that connection are read and
                                                ' discarded.
                                                Select Case Reader.GetAttribute("ref")
                                                    Case "entrypoint"
                                                        'Attach referenceline
                                                        Point = Highway.EntryPoint
                                                    Case "exitpoint"
                                                        'Attach referenceline
                                                        Point = Highway.ExitPoint
                                                End Select

                                                'Get Highway items
                                                While True
                                                    'Find next node
                                                    Reader.Read()

                                                    If Reader.IsStartElement Then
                                                        'Check object
                                                        Select Case Reader.Name
                                                            ' Walks forward until the offset end tag and takes
                                                            ' x, y and z from the position element. Val always
                                                            ' reads a period as the decimal separator, whatever
                                                            ' the culture.
                                                            Case "offset"
                                                                While True
                                                                    'Find next node
                                                                    Reader.Read()

                                                                    'Check name
                                                                    Select Case Reader.Name
                                                                        Case "position"
                                                                            'Create Position-Object
                                                                            Dim Position As New xr_universe_position
                                                                            'Read Values
                                                                            Position.X = Val(Reader.GetAttribute("x"))
                                                                            Position.Y = Val(Reader.GetAttribute("y"))
                                                                            Position.Z = Val(Reader.GetAttribute("z"))
                                                                            'Add Position
                                                                            If Point IsNot Nothing Then Point.AbsPosition = Position
                                                                    End Select

                                                                    ' An end tag carries the same Name as its start tag,
                                                                    ' so this exits once the offset element closes.
                                                                    If Reader.Name = "offset" Then Exit While
                                                                End While
                                                        End Select
                                                    End If

                                                    ' Stops at the connection end tag; the enclosing Do
                                                    ' then looks for the next connection.
                                                    If Reader.Name = "connection" Then Exit While
                                                End While
                                        End Select
                                    Loop While Reader.Name <> "connections"
                                ' Scans forward to the boundary element. Only splinetube
                                ' boundaries are parsed.
                                Case "properties"
                                    'Read information
                                    While True
                                        'Find next node
                                        Reader.Read()

                                        'Check name
                                        Select Case Reader.Name
                                            Case "boundary"
                                                'Check object class
                                                Select Case Reader.GetAttribute("class")
                                                    Case "splinetube"
                                                        'Find next node
                                                        While True
                                                            'Find next node
                                                            Reader.Read()

                                                            'Check name
                                                            Select Case Reader.Name
                                                                ' Each splineposition is appended, so Splinetube
                                                                ' holds the points in file order.
                                                                Case "splineposition"
                                                                    'Create Position
                                                                    Dim Position As New xr_universe_position
                                                                    Position.X = Val(Reader.GetAttribute("x"))
                                                                    Position.Y = Val(Reader.GetAttribute("y"))
                                                                    Position.Z = Val(Reader.GetAttribute("z"))

                                                                    'Set Position as Splineposition
                                                                    Highway.Splinetube.Add(Position)

                                                                ' CInt turns the r attribute into a whole number; a
                                                                ' non-numeric value throws here.
                                                                Case "size"
                                                                    'Set Radius
                                                                    Highway.Radius = CInt(Reader.GetAttribute("r"))
                                                            End Select

                                                            ' Leaves at the boundary end tag. The outer check
                                                            ' below sees the same node and ends the properties
                                                            ' scan as well.
                                                            If Reader.Name = "boundary" Then Exit While
                                                        End While
                                                End Select
                                        End Select

                                        If Reader.Name = "boundary" Then Exit While
                                    End While
                            End Select
                        Loop While Reader.Name <> "macro"
                    End If
            End Select
        End While

        'Close Reader
        Reader.Close()

        ' True means the file was read to the end; it does not mean that any macro matched a
        ' highway.
        Return True
    End Function
    ''' <summary>
    ''' Every period in each coordinate string becomes a comma before it is assigned, so the
    ''' conversion into X, Y and Z sees comma decimals; for example "1.5" is passed on as "1,5".
    ''' </summary>
    Public Function GetPositionAt(ByVal x As String, ByVal y As String, ByVal z As String) As xr_universe_position
        GetPositionAt = New xr_universe_position With {.X = Replace(x, ".", ","), .Y = Replace(y, ".", ","), .Z = Replace(z, ".", ",")}
    End Function
    ''' <summary>
    ''' Loads the first DLC stage by stage and returns False at the first stage that fails, leaving
    ''' whatever was already read in place. It also returns False when the DLC folder is absent,
    ''' after recording that absence in DLC1Enabled. Reading uses FilesLocation and
    ''' FilesDestination.
    ''' </summary>
    Private Function Read_DLC1_Data(ByVal location As String, ByVal destination As String) As Boolean
        'Create Component-Ids
        Dim Builder_Id As String = "wares"
        Dim Ship_Id As String = "ships"
        Dim Factions_Id As String = "factions"
        Dim Galaxy_Id As String = "galaxy"
        Dim DLC1Clusters_Id As String = "dlc1clusters"
        Dim DLC1Sectors_Id As String = "dlc1sectors"
        Dim DLC1Zones_Id As String = "dlc1zones"
        Dim DLC1SecHighways_Id As String = "dlc1sechighways"
        Dim DLC1ZoneHighways_Id As String = "dlc1zonehighways"
        Dim Region_Definitions_Id As String = "region_definitions"

        'Check existing of dlc1
        DLC1Enabled = Directory.Exists(FilesLocation & DLC1Path)

        'Check if dlc is enabled
        If Not DLC1Enabled Then Return False

        'Start progress-loading
        If IsLoading Then Form_Load.SetLoadingStatus(Localize.Text("[1,17]"))

        'Read IndexedFiles for DLC
        If Not Read_DLC1_IndexedFiles(FilesLocation) Then Return False
        ' The initializer adds each Id as both item and key. The extractor walks the items, and
        ' the collection it returns maps each found Id to its extracted path.
        Dim IndexedFiles As Collection = Get_DLC1_IndexedFiles(New Collection From {{Ship_Id, Ship_Id}, {Builder_Id, Builder_Id}, {Factions_Id, Factions_Id}, {Galaxy_Id, Galaxy_Id}, {DLC1Clusters_Id, DLC1Clusters_Id}, {DLC1Sectors_Id, DLC1Sectors_Id}, {DLC1Zones_Id, DLC1Zones_Id}, {DLC1SecHighways_Id, DLC1SecHighways_Id}, {DLC1ZoneHighways_Id, DLC1ZoneHighways_Id}, {Region_Definitions_Id, Region_Definitions_Id}}, FilesDestination)
        If IndexedFiles Is Nothing Then Return False
        ' Every Id must have been found and extracted; otherwise the readers below would index a
        ' missing key.
        For Each RequiredId As String In New String() {Ship_Id, Builder_Id, Factions_Id, Galaxy_Id, DLC1Clusters_Id, DLC1Sectors_Id, DLC1Zones_Id, DLC1SecHighways_Id, DLC1ZoneHighways_Id, Region_Definitions_Id}
            If Not IndexedFiles.Contains(RequiredId) Then Return False
        Next

        'Read Ships
        If Not Read_Ships(IndexedFiles(Ship_Id)) Then Return False
        ' DoEvents between stages keeps the loading form responsive during the long read.
        Application.DoEvents()

        'Read Wares & Builders
        If Not Read_Wares(IndexedFiles(Builder_Id)) Then Return False
        Application.DoEvents()

        'Read Factions
        If Not Read_Factions(IndexedFiles(Factions_Id)) Then Return False
        Application.DoEvents()

        'Read Galaxy
        If Not Read_Galaxy(IndexedFiles(Galaxy_Id)) Then Return False
        Application.DoEvents()

        ' Clusters, sectors, zones and sector highways come before zone highways, because
        ' Read_ZoneHighWays can only enrich highways it can find in StandartGalaxy.
        If Not Read_Clusters(IndexedFiles(DLC1Clusters_Id)) Then Return False
        Application.DoEvents()

        If Not Read_Sectors(IndexedFiles(DLC1Sectors_Id)) Then Return False
        Application.DoEvents()

        If Not Read_Zones(IndexedFiles(DLC1Zones_Id)) Then Return False
        Application.DoEvents()

        If Not Read_SecHighWays(IndexedFiles(DLC1SecHighways_Id)) Then Return False
        Application.DoEvents()

        If Not Read_ZoneHighWays(IndexedFiles(DLC1ZoneHighways_Id)) Then Return False
        Application.DoEvents()

        'Read Region Definitions
        If Not Read_Region_Defenitions(IndexedFiles(Region_Definitions_Id)) Then Return False
        Application.DoEvents()

        Return True
    End Function
    ''' <summary>
    ''' Rebuilds DLC1IndexedFiles from every .cat catalogue under the DLC folder. For each wanted
    ''' entry it records the name, the sibling .dat storage, the Size and the 1-based Offset inside
    ''' that storage. Wanted entries are *_macro.xml files and the names in Useful_Files. Any
    ''' exception closes the catalogue, sets DLC1IndexedFiles to Nothing and returns False.
    ''' </summary>
    Private Function Read_DLC1_IndexedFiles(ByVal Location As String) As Boolean
        'Declarations
        Dim fileentry As String = Nothing
        Dim EndPos As Integer, NamePos As Integer

        Dim storage As String, storagesize As Long, filename As String, filepath As String, filesize As Long, FileOffset As Long
        Dim Id As String
        Dim IndexedFile As xr_file_XML = Nothing
        Dim found As Boolean = False

        'Create Filenames
        Dim Useful_Files As New Collection
        Useful_Files.Add("wares.xml")
        Useful_Files.Add("macros.xml")
        Useful_Files.Add("factions.xml")
        Useful_Files.Add("galaxy.xml")
        Useful_Files.Add("dlc1clusters.xml")
        Useful_Files.Add("dlc1sectors.xml")
        Useful_Files.Add("dlc1zones.xml")
        Useful_Files.Add("dlc1sechighways.xml")
        Useful_Files.Add("dlc1zonehighways.xml")
        Useful_Files.Add("region_definitions.xml")
        Useful_Files.Add("ships.xml")

        'Reset Files
        DLC1IndexedFiles = New Collection

        'Enumerate Files
        For Each chkFile As String In From FoundFiles In Directory.EnumerateFiles(Location & DLC1Path, "*.cat", SearchOption.AllDirectories) Select FoundFiles

            'Read Storage file
            Try
                ' File number 1 is a global VB file handle that Get_DLC1_IndexedFiles also uses,
                ' so the two must not run interleaved.
                FileOpen(1, chkFile, OpenMode.Input, OpenAccess.Read, OpenShare.LockWrite)

                'Read Extension and transform it to "dat" => Storage
                NamePos = InStrRev(chkFile, ".")
                ' Mid keeps the path up to and including the last period, so a\01.cat becomes
                ' a\01.dat.
                storage = Mid(chkFile, 1, NamePos) & "dat"

                'Set Extension-Offset to 1
                FileOffset = 1

                ' Offsets start at 1 because positions in the VB FileGet functions are 1-based.
                While Not EOF(1)
                    'Read File-Information
                    fileentry = LineInput(1)

                    ' The size is the third field from the end. For "a/wares.xml 120 7 h" the
                    ' spaces before "h", "7" and "120" are found in turn, giving filesize 120 and
                    ' filepath "a/wares.xml", even if the path itself contains spaces.
                    NamePos = InStrRev(fileentry, " ")

                    EndPos = InStrRev(Mid(fileentry, 1, NamePos - 1), " ")
                    EndPos = InStrRev(Mid(fileentry, 1, NamePos - 1), " ")
                    NamePos = InStrRev(Mid(fileentry, 1, EndPos - 1), " ")

                    'Read Information
                    filesize = CLng(Mid(fileentry, NamePos + 1, EndPos - NamePos - 1))
                    filepath = Mid(fileentry, 1, NamePos - 1)
                    NamePos = InStrRev(filepath, "/")
                    filename = Mid(filepath, NamePos + 1)

                    EndPos = InStrRev(filename, ".")
                    ' Id is the file name without its last extension, so wares.xml gives wares. A
                    ' line with too few spaces, or a name with no period, makes Mid or CLng throw,
                    ' and the Catch then discards the whole index.
                    Id = Mid(filename, 1, EndPos - 1)

                    'Add XMLFile
                    If InStr(fileentry, "_macro.xml ") Then
                        'Search Displayname in XML-File
                        found = False
                        ' Collection.Add throws on a duplicate key, so an existing entry with the
                        ' same Id is looked up and overwritten instead; a later catalogue line
                        ' therefore replaces an earlier one.
                        If DLC1IndexedFiles.Count > 0 Then
                            For Each obj As xr_file_XML In DLC1IndexedFiles
                                If obj.Id = Id Then
                                    IndexedFile = obj
                                    found = True
                                    Exit For
                                End If
                            Next
                        End If

                        'Add IndexedFile
                        If Not found Then
                            'Add File
                            DLC1IndexedFiles.Add(New xr_file_XML, Id)
                            IndexedFile = DLC1IndexedFiles(Id)
                        End If

                        IndexedFile.Id = Id
                        IndexedFile.Name = filename
                        IndexedFile.Path = ""
                        IndexedFile.Storage = storage
                        IndexedFile.Size = filesize
                        IndexedFile.Offset = FileOffset
                    End If

                    'Filter Useful Files
                    For Each chkString As String In Useful_Files

                        'Check if File is needed
                        If InStr(fileentry, "/" & chkString & " ") Then

                            'Search Displayname in XML-File
                            found = False
                            If DLC1IndexedFiles.Count > 0 Then
                                For Each obj As xr_file_XML In DLC1IndexedFiles
                                    If obj.Id = Id Then
                                        IndexedFile = obj
                                        found = True
                                        Exit For
                                    End If
                                Next
                            End If

                            'Add IndexedFile
                            If Not found Then
                                'Add File
                                DLC1IndexedFiles.Add(New xr_file_XML, Id)
                                IndexedFile = DLC1IndexedFiles(Id)
                            End If

                            IndexedFile.Id = Id
                            IndexedFile.Name = filename
                            IndexedFile.Path = ""
                            IndexedFile.Storage = storage
                            IndexedFile.Size = filesize
                            IndexedFile.Offset = FileOffset
                        End If
                    Next

                    ' Every line advances the offset, whether or not its entry is kept, which
                    ' keeps later offsets aligned with the .dat layout; for example, sizes 120
                    ' then 80 give offsets 1, 121 and 201.
                    FileOffset += filesize
                End While

                'Close FileStream
                FileClose(1)
            Catch ex As Exception
                ' Closing handle 1 here frees it for the extractor. Clearing the index stops
                ' callers from using a partial one.
                FileClose(1)
                DLC1IndexedFiles = Nothing
                Return False
            End Try
        Next

        Return True
    End Function
    ''' <summary>
    ''' Extracts each requested Id from its .dat storage into Destination and returns the extracted
    ''' paths keyed by Id. It returns Nothing when FilesId is Nothing or when no Id resolves. Ids
    ''' absent from DLC1IndexedFiles are skipped silently, so callers must check for the keys they
    ''' need. Read_DLC1_IndexedFiles has to fill DLC1IndexedFiles first.
    ''' </summary>
    Public Function Get_DLC1_IndexedFiles(ByVal FilesId As Collection, ByVal Destination As String) As Collection
        Get_DLC1_IndexedFiles = Nothing

        'Return nothing if no FilesId is given
        If IsNothing(FilesId) Then Exit Function
        Dim Files As New Collection

        'Declarations
        Dim tmpFile As xr_file_XML = Nothing
        Dim found As Boolean = False

        'Copy Files
        For Each file_str As String In FilesId

            'Seach File
            found = False
            For Each file As xr_file_XML In DLC1IndexedFiles
                If file.Id = file_str Then
                    tmpFile = file
                    found = True
                    Exit For
                End If
            Next

            'If File was not found -> Process next item
            If Not found Then Continue For

            'Check if File is already cached
            found = False
            ' A file whose Path already matches an xr_file_XML in TempFiles is returned without
            ' being copied again.
            For Each Item As Object In TempFiles
                If TypeOf (Item) Is xr_file_XML Then
                    If Item.Path = tmpFile.Path Then
                        found = True
                        Exit For
                    End If
                End If
            Next

            'Add File
            If found Then
                Files.Add(tmpFile.Path, tmpFile.Id)
            Else
                'Copy File
                TempFiles.Add(tmpFile, "dlc1_" & tmpFile.Id)

                'Set new FilePath
                tmpFile.Path = Destination & "\" & tmpFile.Name

                'Delete old file
                If File.Exists(tmpFile.Path) Then File.Delete(tmpFile.Path)

                'Open Stream
                Try
                ' Handle 1 is the storage and handle 2 the output. Any existing output was deleted
                ' just before, so no stale bytes remain past the new end.
                FileOpen(1, tmpFile.Storage, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite)
                FileOpen(2, tmpFile.Path, OpenMode.Binary, OpenAccess.Write, OpenShare.LockReadWrite)

                Dim FileGetPos As Long = tmpFile.Offset
                ' Data moves in 255-character chunks; the fixed-length flag in FileGet makes each
                ' read fill the whole buffer.
                Dim Str As String = Space(255)

                ' With Offset 121 and Size 300, reads start at 121 and at 376. The second read
                ' pushes FileGetPos to 631, which is 210 past the end at 421, so only its first 45
                ' characters are written, for 300 in total.
                While FileGetPos < tmpFile.Offset + tmpFile.Size
                    'Read Data
                    FileGet(1, Str, FileGetPos, True)

                    'Get new Position
                    FileGetPos += Len(Str)

                    'If Position is higher than filesize => Trim Extra amount
                    If FileGetPos > tmpFile.Offset + tmpFile.Size Then Str = Mid(Str, 1, CInt(Len(Str) - (FileGetPos - (tmpFile.Offset + tmpFile.Size))))

                    'Write Data
                    FilePut(2, Str)
                End While

                'Close Stream
                Finally
                ' Finally closes both handles even when the copy throws; the exception still
                ' reaches the caller because nothing here catches it.
                FileClose(2)
                FileClose(1)
                End Try

                'Add File to Collection
                Files.Add(tmpFile.Path, tmpFile.Id)
            End If
        Next

        'Check if there are any attached Macros
        If Files.Count = 0 Then Return Nothing

        'Return found files
        Return Files
    End Function
    ''' <summary>
    ''' Loads the second DLC in the same staged way as the first. Before that, it reads the XL
    ''' builder macros, their build modules and their station files. The stage sequence ends with
    ''' zone highways. Returns False when the folder is absent or at the first required stage that
    ''' fails.
    ''' </summary>
    Private Function Read_DLC2_Data(ByVal location As String, ByVal destination As String) As Boolean
        'Create Component-Ids
        Dim Builder_Id As String = "wares"
        Dim Macro_Id As String = "macros"
        Dim Ship_Id As String = "ships"
        Dim Factions_Id As String = "factions"
        Dim Galaxy_Id As String = "galaxy"
        Dim DLC2Clusters_Id As String = "dlc_2_clusters"
        Dim DLC2Sectors_Id As String = "dlc_2_sectors"
        Dim DLC2Zones_Id As String = "dlc_2_zones"
        Dim DLC2SecHighways_Id As String = "dlc_2_sechighways"
        Dim DLC2ZoneHighways_Id As String = "dlc_2_zonehighways"
        Dim Region_Definitions_Id As String = "region_definitions"

        'Check existing of dlc2
        DLC2Enabled = Directory.Exists(FilesLocation & DLC2Path)

        'Check if dlc is enabled
        If Not DLC2Enabled Then Return False

        'Start progress-loading
        If IsLoading Then Form_Load.SetLoadingStatus(Localize.Text("[1,21]"))

        'Read IndexedFiles for DLC
        If Not Read_DLC2_IndexedFiles(FilesLocation) Then Return False
        ' The macros Id is included so that the builder pass below can look up the macro file.
        Dim IndexedFiles As Collection = Get_DLC2_IndexedFiles(New Collection From {{Ship_Id, Ship_Id}, {Macro_Id, Macro_Id}, {Builder_Id, Builder_Id}, {Factions_Id, Factions_Id}, {Galaxy_Id, Galaxy_Id}, {DLC2Clusters_Id, DLC2Clusters_Id}, {DLC2Sectors_Id, DLC2Sectors_Id}, {DLC2Zones_Id, DLC2Zones_Id}, {DLC2SecHighways_Id, DLC2SecHighways_Id}, {DLC2ZoneHighways_Id, DLC2ZoneHighways_Id}, {Region_Definitions_Id, Region_Definitions_Id}}, FilesDestination)

        'Read XL Buildmodules
        Dim MacroFiles As Collection = Read_Macros(IndexedFiles(Macro_Id), "units_size_xl_builder_ship_")
        ' The names that Read_Macros returns for the XL builder prefix are keyed by themselves and
        ' resolved through Get_IndexedFiles.
        If MacroFiles IsNot Nothing Then
            Dim MacroIndexFiles As New Collection
            For Each MacroFile As String In MacroFiles
                MacroIndexFiles.Add(MacroFile, MacroFile)
            Next
            Dim IndexedBuilderFiles As Collection = Get_IndexedFiles(MacroIndexFiles, FilesDestination)
            If IsNothing(IndexedBuilderFiles) Then Return False

            'Read Builders
            If Not Read_Builders(IndexedBuilderFiles) Then Return False
            Dim Builderfiles As New Collection
            ' Build module names are gathered from Builders after Read_Builders and resolved in
            ' the DLC2 index.
            For Each Builder As xr_builder In Builders
                Builderfiles.Add(Builder.Buildmodule.Name, Builder.Buildmodule.Name)
            Next
            IndexedBuilderFiles = Get_DLC2_IndexedFiles(Builderfiles, FilesDestination)
            If IsNothing(IndexedBuilderFiles) Then Return False

            'Read Stations
            MacroIndexFiles = Nothing
            For Each BuilderFile As String In IndexedBuilderFiles
                'Read Buildmodule
                MacroIndexFiles = Read_Buildmodule(BuilderFile)

                'Get Indexed Files
                Dim IndexedStationFiles As Collection = Get_DLC2_IndexedFiles(MacroIndexFiles, FilesDestination)
                ' Station macros are looked up in the DLC2 index first and fall back to
                ' Get_IndexedFiles when none resolve. A build module that resolves in neither is
                ' skipped.
                If IndexedStationFiles Is Nothing Then IndexedStationFiles = Get_IndexedFiles(MacroIndexFiles, FilesDestination)
                If IsNothing(IndexedStationFiles) Then Continue For

                'Read Stations
                For Each StationFile As String In IndexedStationFiles
                    'Read Station
                    Read_Station(StationFile)
                    ' The result of Read_Station is not checked, so a station that fails to read
                    ' does not stop the load.
                    Application.DoEvents()
                Next
            Next
        End If

        'Read Ships
        If Not Read_Ships(IndexedFiles(Ship_Id)) Then Return False
        Application.DoEvents()

        'Read Wares & Builders
        If Not Read_Wares(IndexedFiles(Builder_Id)) Then Return False
        Application.DoEvents()

        'Read Factions
        If Not Read_Factions(IndexedFiles(Factions_Id)) Then Return False
        Application.DoEvents()

        'Read Galaxy
        If Not Read_Galaxy(IndexedFiles(Galaxy_Id)) Then Return False
        Application.DoEvents()

        ' As for the first DLC, the geometry stages run before Read_ZoneHighWays so that the
        ' highways it enriches already exist.
        If Not Read_Clusters(IndexedFiles(DLC2Clusters_Id)) Then Return False
        Application.DoEvents()

        If Not Read_Sectors(IndexedFiles(DLC2Sectors_Id)) Then Return False
        Application.DoEvents()

        If Not Read_Zones(IndexedFiles(DLC2Zones_Id)) Then Return False
        Application.DoEvents()

        If Not Read_SecHighWays(IndexedFiles(DLC2SecHighways_Id)) Then Return False
        Application.DoEvents()

        If Not Read_ZoneHighWays(IndexedFiles(DLC2ZoneHighways_Id)) Then Return False
        Application.DoEvents()

        Return True
    End Function
End Module
