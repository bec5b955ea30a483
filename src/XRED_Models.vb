' Builds an index of selected XML files packed in the DLC2 catalog and data archive pairs,
' extracts indexed entries to disk on request, and defines data classes for builders, build
' modules, components and ship parts. Read_DLC2_IndexedFiles must run first. It fills the shared
' DLC2IndexedFiles collection with the data file, start position and size of each wanted entry.
' Get_DLC2_IndexedFiles then looks entries up by Id, copies each range out of its data file into a
' destination folder, and records the extraction in the shared TempFiles collection so that later
' requests reuse the copy. The model classes mostly hold values and turn ids into display text
' through AddInfo and Get_Lang.
Partial Module xr

#Region "DLC2"

    ''' <summary>
    ''' Scans every .cat file below Location &amp; DLC2Path and rebuilds DLC2IndexedFiles from
    ''' scratch. It returns True once all catalogs are read. Any error while reading a catalog,
    ''' including a size field that does not convert to Long, leaves DLC2IndexedFiles as Nothing and
    ''' returns False without reading the remaining catalogs. Entries are keyed by base name without
    ''' extension, so a later line with the same base name updates the earlier entry.
    ''' </summary>
    Private Function Read_DLC2_IndexedFiles(ByVal Location As String) As Boolean
        '$0=folder path ($6\filename.xml) (ends with)
        '$1=file name ($6)
        '$2=file id ($11)
        '$3=file offset in archive
        '$4=file size in bytes
        '$5=archive path ending with ?relative to xr game path?

        Dim catfile As String
        Dim line As String
        Dim pos As Integer
        Dim pos1 As Integer

        Dim file_path As String
        Dim file_name As String
        Dim file_id As String
        Dim cat_size As Long
        Dim cat_offset As Long
        Dim cat_content As String
        Dim tmpfile As xr_file_XML = Nothing

        '*** Index files
        Dim XMLFileNames As Collection
        ' NewNode ends up True when an entry with the same Id already exists, so that entry is
        ' updated instead of a second one being added.
        Dim NewNode As Boolean = False
        ' A name from this list matches only when it is preceded by "/" and followed by a space,
        ' so a file with no folder part in the catalog path is not indexed.
        XMLFileNames = New Collection
        XMLFileNames.Add("wares.xml")
        XMLFileNames.Add("macros.xml")
        XMLFileNames.Add("factions.xml")
        XMLFileNames.Add("galaxy.xml")
        XMLFileNames.Add("dlc_2_clusters.xml")
        XMLFileNames.Add("dlc_2_sectors.xml")
        XMLFileNames.Add("dlc_2_zones.xml")
        XMLFileNames.Add("dlc_2_sechighways.xml")
        XMLFileNames.Add("dlc_2_zonehighways.xml")
        XMLFileNames.Add("region_definitions.xml")
        XMLFileNames.Add("ships.xml")

        ' Replaced on each call, so entries from an earlier scan are dropped.
        DLC2IndexedFiles = New Collection

        Dim CatFiles As IEnumerable(Of String) = From chkFile In IO.Directory.EnumerateFiles(Location & DLC2Path, "*.cat", IO.SearchOption.AllDirectories)

        For Each catfile In CatFiles
            Try
                '*** Open catalog
                FileOpen(1, catfile, OpenMode.Input, OpenAccess.Read, OpenShare.LockWrite)

                ' The data file is the catalog path with everything after its last dot replaced,
                ' so ext_01.cat pairs with ext_01.dat in the same folder.
                pos = InStrRev(catfile, ".")
                cat_content = Mid(catfile, 1, pos) & "dat"

                '*** Read lines
                cat_offset = 1
                Do Until EOF(1)
                    line = LineInput(1)
                    ' The line is parsed from the right. The last three space-separated fields
                    ' follow the path, and the first of them is the size. For "a/b/ships.xml 600 x
                    ' y", cat_size is 600 and file_path is "a/b/ships.xml". Because only the last
                    ' three spaces are used, a path containing spaces stays whole.
                    pos = InStrRev(line, " ")
                    pos1 = InStrRev(Mid(line, 1, pos - 1), " ")
                    pos1 = InStrRev(Mid(line, 1, pos - 1), " ")
                    pos = InStrRev(Mid(line, 1, pos1 - 1), " ")
                    cat_size = Mid(line, pos + 1, pos1 - pos - 1)
                    file_path = Mid(line, 1, pos - 1) 'file path (string inside cat file)
                    ' file_id is the text after the last "/", or the whole path when there is
                    ' none. file_name drops the extension, so "a/b/ships.xml" gives "ships.xml"
                    ' and "ships". A name without a dot gives Mid a negative length, which raises
                    ' an error that the Catch turns into a False result.
                    pos = InStrRev(file_path, "/")
                    file_id = Mid(file_path, pos + 1)
                    pos1 = InStrRev(file_id, ".")
                    file_name = Mid(file_id, 1, pos1 - 1)

                    ' Every macro file is indexed whatever its name; the trailing space requires
                    ' the path to end there.
                    If InStr(line, "_macro.xml ") Then
                        NewNode = False
                        If DLC2IndexedFiles.Count > 0 Then
                            For Each tmpfile In DLC2IndexedFiles
                                If tmpfile.Id = file_name Then
                                    NewNode = True
                                    Exit For
                                End If
                            Next
                        End If
                        If NewNode = False Then
                            DLC2IndexedFiles.Add(New xr_file_XML, file_name)
                            tmpfile = DLC2IndexedFiles(file_name)
                        End If
                        ' Fields are overwritten even for an existing entry, so the last catalog
                        ' line seen wins. Path is cleared because nothing has been extracted yet.
                        tmpfile.Id = file_name
                        tmpfile.Name = file_id
                        tmpfile.Path = ""
                        tmpfile.Storage = cat_content
                        tmpfile.Size = cat_size
                        tmpfile.Offset = cat_offset
                    End If

                    For Each xmlName As String In XMLFileNames
                        If InStr(line, "/" & xmlName & " ") Then
                            NewNode = False
                            If DLC2IndexedFiles.Count > 0 Then
                                For Each tmpfile In DLC2IndexedFiles
                                    If tmpfile.Id = file_name Then
                                        NewNode = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If NewNode = False Then
                                DLC2IndexedFiles.Add(New xr_file_XML, file_name)
                                tmpfile = DLC2IndexedFiles(file_name)
                            End If
                            tmpfile.Id = file_name
                            tmpfile.Name = file_id
                            tmpfile.Path = ""
                            tmpfile.Storage = cat_content
                            tmpfile.Size = cat_size
                            tmpfile.Offset = cat_offset
                        End If
                    Next

                    ' Advanced for every line, indexed or not, because entries lie back to back in
                    ' the data file in catalog order. For example, sizes 100 and 250 give start
                    ' positions 1, 101 and 351.
                    cat_offset = cat_offset + cat_size 'Next file
                Loop
                FileClose(1)

            Catch ex As Exception
                FileClose(1)
                DLC2IndexedFiles = Nothing

                Return False
            End Try
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns extracted file paths keyed by Id for each requested Id found in DLC2IndexedFiles.
    ''' Ids not in the index are skipped silently. Nothing is returned when FilesId is Nothing or
    ''' when no Id was found. Extraction errors are rethrown to the caller.
    ''' </summary>
    Public Function Get_DLC2_IndexedFiles(ByVal FilesId As Collection, ByVal Destination As String) As Collection
        'Mehrere Objekte dürfen nicht aus der gleichen Datei sein!!
        Dim id As String
        Dim node As xr_file_XML = Nothing
        Dim nodes As Collection
        Dim obj As Object

        Dim NewNode As Boolean = False

        Dim FileOffset As Long
        Dim FileContent As String

        If IsNothing(FilesId) Then Return Nothing
        nodes = New Collection

        '*** Search nodes ***
        For Each id In FilesId
            NewNode = False
            ' Exit For leaves node pointing at the match; without a match NewNode stays False and
            ' node is not used.
            For Each node In DLC2IndexedFiles
                If node.Id = id Then
                    NewNode = True
                    Exit For
                End If
            Next

            If NewNode Then 'File found
                NewNode = False
                '*** Find in already extracted files ***
                For Each obj In TempFiles
                    If TypeOf obj Is xr_file_XML Then
                        If obj.Path = node.Path Then
                            NewNode = True
                            Exit For
                        End If
                    End If
                Next
                If NewNode Then 'File found
                    nodes.Add(node.Path, node.Id)
                Else
                    '*** Add new extracted node ***
                    TempFiles.Add(node, "dlc2_" & node.Id)
                    node.Path = Destination & "\" & node.Name
                    ' Binary mode writes over an existing file without shortening it, so deleting
                    ' first keeps no old content past the new data.
                    If IO.File.Exists(node.Path) Then IO.File.Delete(node.Path)

                    Try
                    FileOpen(1, node.Storage, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite)
                    FileOpen(2, node.Path, OpenMode.Binary, OpenAccess.Write, OpenShare.LockReadWrite)

                    ' Copies in 255-character chunks from Offset up to Offset + Size and trims the
                    ' last chunk to the remainder. With Offset 1 and Size 600, reads start at 1,
                    ' 256 and 511, and the third read is cut to 255 - (766 - 601) = 90 characters,
                    ' 600 in all. A Size of 0 writes nothing and leaves an empty file.
                    FileOffset = node.Offset
                    FileContent = New String(" ", 255)
                    Do Until FileOffset >= node.Offset + node.Size
                        ' Passing True reads exactly Len(FileContent) characters as a fixed-length
                        ' string.
                        FileGet(1, FileContent, FileOffset, True)
                        FileOffset = FileOffset + Len(FileContent)
                        If FileOffset > node.Offset + node.Size Then
                            FileContent = Mid(FileContent, 1, Len(FileContent) - (FileOffset - (node.Offset + node.Size)))
                        End If
                        FilePut(2, FileContent)
                    Loop

                    FileClose(2)
                    FileClose(1)
                    Catch
                        FileClose(2)
                        FileClose(1)
                        TempFiles.Remove("dlc2_" & node.Id)
                        node.Path = ""
                        Throw
                    End Try

                    nodes.Add(node.Path, node.Id)
                End If
            End If
        Next

        If nodes.Count = 0 Then Return Nothing

        Return nodes
    End Function

#End Region

End Module

Public Class xr_addinfo
    Public Property Id As String
    Public Property Name As String
End Class

'*** A module x has many builder y
'*** A station x has many builder y 
Public Class xr_builder
    Public Property Id As String
    ''' <summary>
    ''' Reading Name does not return the stored value. It returns the localized stored name followed
    ''' by the localized AddInfo name for Id in parentheses.
    ''' </summary>
    Public Property Name As String
        Get
            Return xr.Get_Lang(mName) & " (" & xr.Get_Lang(xr.AddInfo(Id).Name) & ")"
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property

    Public ReadOnly Property ShortName As String
        Get
            ' Len of an empty or Nothing Id is 0, which counts as False, so no lookup is made.
            ' Otherwise the AddInfo entry Id & "_short" is read and its Name goes through
            ' Localize.Text and then Get_Lang.
            If Len(Me.Id) Then
                Return xr.Get_Lang(xr.Localize.Text(xr.AddInfo(Me.Id & "_short").Name))
            Else
                Return ""
            End If
        End Get
    End Property

    Public Property Description As String

    ''' <summary>
    ''' Each builder gets its own build module instance.
    ''' </summary>
    Public Property Buildmodule As New xr_buildmodule

    Private mName As String
End Class

Public Class xr_buildmodule
    Public Property Name As String
    Public ReadOnly Property Stations As Collection
        Get
            Return mStations
        End Get
    End Property
    ''' <summary>
    ''' Linear scan that returns the first station whose Id matches, or Nothing. The overload
    ''' without a parameter returns the live collection, which is how stations are added.
    ''' </summary>
    Public ReadOnly Property Stations(ByVal StationId As String) As xr_station
        Get
            For Each item As xr_station In mStations
                If item.Id = StationId Then
                    Return item
                End If
            Next
            Return Nothing
        End Get
    End Property

    Private mStations As New Collection
End Class


Public Class xr_component
    Public Property Id As String
    Public Property Name As String
        Get
            Return mName
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property
    Public Property Description As String
    Public Property Hull As Long 'Ressource lvl-hull/diff
    Public Property ComponentClass As String
    Public Property Capacity As Integer
    Public Property RadarRange As Long
    Public Property Resource As xr_ware = New xr_ware
    Public Property Efficiency As Single
    Public Property Secrecy As Integer
    Public Property Primary As Boolean = False

    Public Connection As String = ""

    Public ReadOnly Property Upgrades As Collection
        Get
            Return mUpgrades
        End Get
    End Property
    ''' <summary>
    ''' Returns the first upgrade whose Ware equals WareId, or Nothing.
    ''' </summary>
    Public ReadOnly Property Upgrades(ByVal WareId As String) As xr_ware_resource
        Get
            For Each item As xr_ware_resource In mUpgrades
                If item.Ware = WareId Then
                    Return item
                End If
            Next
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Index is 1-based like Collection; an index out of range returns Nothing instead of raising
    ''' an error.
    ''' </summary>
    Public ReadOnly Property Upgrades(ByVal Index As Integer) As xr_ware_resource
        Get
            If Index > 0 And Index <= mUpgrades.Count Then
                Return mUpgrades(Index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Parts As Collection
        Get
            Return mParts
        End Get
    End Property
    ''' <summary>
    ''' No type is declared, so items are late-bound Objects matched on their Id.
    ''' </summary>
    Public ReadOnly Property Parts(ByVal PartId As String)
        Get
            For Each item In mParts
                If item.Id = PartId Then
                    Return item
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Parts(ByVal Index As Integer)
        Get
            If Index > 0 And Index <= mParts.Count Then
                Return mParts(Index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Productions As Collection
        Get
            Return mProductions
        End Get
    End Property
    ''' <summary>
    ''' Returns the first production whose Id equals WareId, or Nothing.
    ''' </summary>
    Public ReadOnly Property Productions(ByVal WareId As String) As xr_ware_production
        Get
            For Each item As xr_ware_production In mProductions
                If item.Id = WareId Then
                    Return item
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Productions(ByVal Index As Integer) As xr_ware_production
        Get
            If Index > 0 And Index <= mProductions.Count Then
                Return mProductions(Index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Property Stage As xr_stage = Nothing

    ''' <summary>
    ''' Groups parts by Name into new xr_component_part entries and adds 1 to Amount for each part
    ''' of that name. Id, PartClass and Part come from the first part with that name. The groups are
    ''' then ordered by localized name and returned in a collection keyed by Id. With no parts the
    ''' result is Nothing. Two groups with the same localized name or the same Id raise an error
    ''' when added.
    ''' </summary>
    Public ReadOnly Property GetPartsList As Collection
        Get
            Dim tmpItem As xr_component_part = Nothing
            Dim found As Boolean = False
            Dim tmpPartsList As New Collection

            For Each item In mParts
                found = False
                For Each readItem In tmpPartsList
                    '*** Existiert?
                    If readItem.Name = item.name Then
                        tmpItem = readItem
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    tmpItem = New xr_component_part
                    tmpItem.Id = item.Id
                    tmpItem.Name = item.name
                    tmpItem.PartClass = item.PartClass
                    tmpItem.Part = item
                    tmpPartsList.Add(tmpItem, item.name)
                    tmpItem = tmpPartsList(item.name)
                End If
                tmpItem.Amount += 1
            Next

            If tmpPartsList.Count > 0 Then
                '*** Sorted list
                Dim sortedList As New SortedList(Of String, xr_component_part)
                For Each item In tmpPartsList
                    sortedList.Add(xr.Get_Lang(item.Name), item)
                Next
                tmpPartsList = New Collection
                For Each item As KeyValuePair(Of String, xr_component_part) In sortedList
                    tmpPartsList.Add(item.Value, item.Value.Id)
                Next
                Return tmpPartsList
            End If
            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' The three collections are created here, so lookups on a new component return Nothing instead
    ''' of failing.
    ''' </summary>
    Public Sub New()
        mProductions = New Collection
        mUpgrades = New Collection
        mParts = New Collection
    End Sub

#Region "*** Members ***"
    Private mName As String
    Private mParts As Collection
    Private mUpgrades As Collection
    Private mProductions As Collection
#End Region
End Class

Public Class xr_part_cargobay
    Public Property Id As String
    Public Property Name As String
        Get
            ' Nothing compares equal to "" in VB, so an unset name falls back to a text reference
            ' chosen by mType. A combined type such as "bulk container" matches no case and gets
            ' the Case Else reference.
            If mName = "" Then
                Select Case mType
                    Case Is = "bulk"
                        Return "{20109,301}"
                    Case Is = "container"
                        Return "{20109,401}"
                    Case Is = "energy"
                        Return "{20109,501}"
                    Case Is = "liquid"
                        Return "{20109,601}"
                    Case Is = "fuel"
                        Return "{20109,701}"
                    Case Else
                        Return "{20109,801}"
                End Select
            End If
            Return mName
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property
    Public Property Description As String
        Get
            ' The same empty-or-Nothing fallback applies to the description.
            If mDescription = "" Then
                Return "{20107,6102}"
            End If
            Return mDescription
        End Get
        Set(value As String)
            mDescription = value
        End Set
    End Property
    Public Property PartClass As String
    Public Property Cargo As Long
        Get
            Return mCargo
        End Get
        Set(value As Long)
            mCargo = value
        End Set
    End Property
    Public Property Type As String
        Get
            Return mType
        End Get
        Set(value As String)
            mType = value
        End Set
    End Property
    ''' <summary>
    ''' Splits mType on single spaces and joins the localized AddInfo name of each type with "/".
    ''' For example, "bulk container" gives the bulk name, then "/", then the container name. A type
    ''' without a space is looked up whole.
    ''' </summary>
    Public ReadOnly Property GetTypeName As String
        Get
            Dim tmpTypes As String = mType
            Dim tmpSingleType As String = ""
            Dim tmpPos As Integer = 0
            Dim tmpValue As String = ""
            If (InStr(tmpTypes, " ")) Then
                Do Until Len(tmpTypes) = 0
                    tmpPos = InStr(tmpTypes, " ")
                    If tmpPos > 0 Then
                        tmpSingleType = Mid(tmpTypes, 1, tmpPos - 1)
                        tmpTypes = Mid(tmpTypes, tmpPos + 1)
                    Else
                        tmpSingleType = tmpTypes
                        tmpTypes = ""
                    End If
                    If Len(tmpValue) > 0 Then tmpValue &= "/"
                    tmpValue &= xr.Get_Lang(xr.AddInfo(tmpSingleType).Name)
                Loop
            Else
                tmpValue = xr.Get_Lang(xr.AddInfo(mType).Name)
            End If
            Return tmpValue
        End Get
    End Property

    ''' <summary>
    ''' Public field defaulting to 1.
    ''' </summary>
    Public Amount As Integer = 1
    Public Hull As Long = 0

    Public ReadOnly Property ComboItem As String
        Get
            ' Uses mType whole, so a combined type is looked up as one string in AddInfo; the
            ' cargo capacity follows in cubic metres.
            Return xr.Get_Lang(xr.AddInfo(mType).name) & " (" & CStr(mCargo) & " м³)"
        End Get
    End Property

#Region "*** Members ***"
    Private mName As String
    Private mDescription As String
    Private mCargo As Long
    Private mType As String
#End Region
End Class

Public Class xr_part_dockingbay
    Public Property Id As String
    Public Property Name As String
        Get
            ' Name and Description fall back to the same text reference when unset or empty.
            If mName = "" Then Return "{20109,201}"
            Return mName
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property
    Public Property Description As String
        Get
            If mDescription = "" Then Return "{20109,201}"
            Return mDescription
        End Get
        Set(value As String)
            mDescription = value
        End Set
    End Property
    Public Property PartClass As String
    Public Amount As Integer = 1

#Region "*** Members ***"
    Private mName As String
    Private mDescription As String
#End Region
End Class

Public Class xr_part_dronelaunchpad
    Public Property Id As String
    Public Property Name As String
    Public Property Description As String
    Public Property PartClass As String
    Public Property Hull As Long
    Public Property Capacity As Integer
    Public Amount As Integer = 1
End Class
