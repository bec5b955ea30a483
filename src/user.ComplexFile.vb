' Writes a station out as nested XML and loads a complex back from an exported XML file.
' Complex_Load finds the file path, showing an open dialog when the complex has none, and opens a
' non-resolving XmlTextReader. It passes the reader to ReadComplexFile, which walks the root
' element's children and hands each station element to ReadStation. Loaded stations are added to
' the new complex by key and linked back to it. The last used folder is kept in application
' settings and is saved again only after a successful load. WriteStation writes each section only
' when its data exists, and Used and Exists flags filter what goes out.
Imports System.Drawing
Imports System.IO
Imports System.Xml

Partial Module user

#Region "Write"

#Region "Station"

    ''' <summary>
    ''' Writes one &lt;station&gt; element with its location, prices, offers, specialists and
    ''' sequences. An npcStation writes no "used" or "exists" attributes, here or on its stages.
    ''' OnlyExists drops sequences that have no existing stages and stages that do not exist. It
    ''' returns HasError for a null writer or station, or if any write throws.
    ''' </summary>
    Private Function WriteStation(writer As XmlTextWriter, station As user_station, npcStation As Boolean, Optional OnlyExists As Boolean = False) As OperationStatus
        If writer Is Nothing Or station Is Nothing Then Return OperationStatus.HasError
        Try

            With writer

                .WriteStartElement("station")

                ' stations attributes
                .WriteAttributeString("name", station.Name)
                .WriteAttributeString("id", station.Id)

                Dim rstationExists As Boolean = station.Exists
                ' NPC stations get neither the "used" nor the "exists" attribute. The exists flag
                ' kept here later decides whether stages write their own exists attribute.
                If npcStation Then
                    rstationExists = "true"
                Else
                    .WriteAttributeString("used", station.Used)
                    rstationExists = station.Exists
                    .WriteAttributeString("exists", rstationExists)
                End If

                'locaiton settings
                If Not station.Buildcon Is Nothing Then
                    .WriteStartElement("location")

                    Dim zone As xr_universe_zone = station.Buildcon.Zone

                    ' A temporary zone is written in full so it can be rebuilt: sector key, zone
                    ' id and position. Its name is written only when it differs from xr.TempZone's
                    ' name. Every other zone is written by its key alone.
                    If zone.Id = "tempzone" Then
                        .WriteAttributeString("sector", zone.Sector.Key)
                        .WriteAttributeString("zone", zone.Id)
                        If zone.Name <> xr.TempZone.Name Then .WriteAttributeString("name", zone.Name)
                        .WriteAttributeString("x", zone.Position.X)
                        .WriteAttributeString("y", zone.Position.Y)
                        .WriteAttributeString("z", zone.Position.Z)
                    Else
                        .WriteAttributeString("zone", zone.Key)
                    End If

                    .WriteAttributeString("buildcon", station.Buildcon.Key)
                    ' The "default" attribute holds the NotDefault value. Buildcon coordinates
                    ' follow only when that value equals 1.
                    .WriteAttributeString("default", station.Buildcon.NotDefault)

                    If station.Buildcon.NotDefault = 1 Then
                        .WriteAttributeString("buildcon_x", station.Buildcon.Position.X)
                        .WriteAttributeString("buildcon_y", station.Buildcon.Position.Y)
                        .WriteAttributeString("buildcon_z", station.Buildcon.Position.Z)
                    End If

                    .WriteEndElement()
                End If

                'prices
                If Not station.Prices Is Nothing Then
                    .WriteStartElement("prices")

                    For Each price As user_station_price In station.Prices
                        .WriteStartElement("ware")
                        .WriteAttributeString("ware", price.WareId)
                        .WriteAttributeString("buy", price.Buy)
                        .WriteAttributeString("sell", price.Sell)
                        .WriteEndElement()
                    Next

                    .WriteEndElement()
                End If

                'offers
                Dim buyoff As Collection = station.Offers.Buy
                Dim selloff As Collection = station.Offers.Sell
                ' Buy and sell offers both go into one <offers> element as <offer> children. Only
                ' buy offers carry "desired". The wrapper is written when either collection is
                ' non-null, even if both are empty.
                If Not buyoff Is Nothing Or Not selloff Is Nothing Then
                    .WriteStartElement("offers")
                    If Not buyoff Is Nothing Then
                        For Each offer As user_offers_item In buyoff
                            .WriteStartElement("offer")
                            .WriteAttributeString("ware", offer.WareId)
                            ' Prices are written as whole hundredths, so 12.34 becomes 1234. CLng
                            ' rounds halves to even, so 0.125 gives 12.5 and is written as 12.
                            .WriteAttributeString("price", CLng(offer.Price * 100))
                            .WriteAttributeString("amount", offer.Amount)
                            .WriteAttributeString("desired", offer.Desired)
                            .WriteEndElement()
                        Next
                    End If
                    If Not selloff Is Nothing Then
                        For Each offer As user_offers_item In selloff
                            .WriteStartElement("offer")
                            .WriteAttributeString("ware", offer.WareId)
                            .WriteAttributeString("price", CLng(offer.Price * 100))
                            .WriteAttributeString("amount", offer.Amount)
                            .WriteEndElement()
                        Next
                    End If
                    .WriteEndElement()
                End If

                'specialist
                If station.HasUsedSpecialists Then
                    .WriteStartElement("specialists")
                    For Each specialist As user_specialist In station.Specialists
                        If specialist.Used Then
                            .WriteStartElement("specialist")
                            .WriteAttributeString("id", specialist.Id)
                            ' Len returns a count, and any non-zero count counts as True, so an
                            ' empty NPC name writes no "name" attribute.
                            If Len(specialist.NPC_Name) Then .WriteAttributeString("name", specialist.NPC_Name)

                            ' specialist skills
                            If Not specialist.Skills Is Nothing Then

                                For Each skill As user_specialist_skill In specialist.Skills
                                    .WriteStartElement("skill")
                                    .WriteAttributeString("type", skill.Skill)
                                    .WriteAttributeString("value", skill.Value)
                                    .WriteEndElement()
                                Next
                            End If

                            ' secondary resources
                            If specialist.Id = "secondaryresource" Then
                                If Not station.SecondaryResourcesFlags Is Nothing Then
                                    For Each ware As user_secondaryresource_flag In station.SecondaryResourcesFlags
                                        If ware.Initialized And ware.Used Then
                                            .WriteStartElement("ware")
                                            .WriteAttributeString("ware", ware.Id)
                                            .WriteEndElement()
                                        End If
                                    Next
                                End If
                            End If

                            .WriteEndElement()
                        End If
                    Next
                    .WriteEndElement()
                End If

                'sequences
                If Not IsNothing(station.Sequences) Then
                    .WriteStartElement("sequences")

                    For i = 1 To station.Sequences.Count
                        ' Sequences are fetched through the station's default member by letter, so
                        ' index 1 looks up "A" and index 3 looks up "C". Choose supplies letters A
                        ' through T, 20 in all.
                        Dim sequenceid As String = Choose(i, "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T")
                        Dim sequence As user_sequence = station(sequenceid)
                        If OnlyExists And Not sequence.HasExistsStages Then Continue For
                        ' With or without OnlyExists, a sequence with no used stages is left out
                        ' entirely.
                        If Not sequence.HasUsedStages Then Continue For

                        .WriteStartElement("sequence")
                        .WriteAttributeString("id", sequence.Id)

                        If Not sequence.Stages Is Nothing Then
                            For ii = 1 To sequence.Stages.Count
                                ' Stages are read by 1-based index through the sequence's default
                                ' member. Unused stages, and non-existing ones under OnlyExists,
                                ' are skipped.
                                Dim stage As user_stage = sequence(ii)
                                If OnlyExists And Not stage.Exists Then Continue For
                                If stage.Used = False Then Continue For

                                .WriteStartElement("stage")
                                .WriteAttributeString("index", stage.Index)
                                If Not npcStation Then
                                    ' The stage exists attribute is written only for player
                                    ' stations whose own exists flag was set above.
                                    If rstationExists Then .WriteAttributeString("exists", stage.Exists)
                                End If

                                ' fabrics
                                If Not stage.Fabrics Is Nothing Then
                                    For Each fabric As user_fabric In stage.Fabrics
                                        ' A fabric is written only when it is not in the Producing
                                        ' state or it is wrecked. An intact, producing fabric is
                                        ' left out.
                                        If fabric.State <> user_fabric.ProductionState.Producing Or fabric.Wrecked Then
                                            .WriteStartElement("fabric")
                                            .WriteAttributeString("connection", fabric.Connection)
                                            ' Only wrecked fabrics carry a "hull" value.
                                            If fabric.Wrecked Then .WriteAttributeString("hull", fabric.Hull)
                                            .WriteAttributeString("state", fabric.State)
                                            .WriteEndElement()
                                        End If
                                    Next
                                End If

                                'storages
                                If Not stage.Storages Is Nothing Then
                                    For Each storage As user_storage In stage.Storages
                                        ' A storage with no ware collection writes no element at
                                        ' all. Each ware that is written records its ware id and
                                        ' amount.
                                        If Not storage.Wares Is Nothing Then
                                            .WriteStartElement("storage")
                                            .WriteAttributeString("connection", storage.Connection)
                                            ' storage ware
                                            If Not storage.Wares Is Nothing Then
                                                For Each storageware As user_storage_ware In storage.Wares
                                                    .WriteStartElement("ware")
                                                    .WriteAttributeString("id", storageware.Ware.Id)
                                                    .WriteAttributeString("amount", storageware.Amount)
                                                    .WriteEndElement()
                                                Next
                                            End If
                                            .WriteEndElement()
                                        End If
                                    Next
                                End If

                                'modules
                                If Not stage.Modules Is Nothing Then
                                    For Each module_ As user_module In stage.Modules
                                        ' Only wrecked modules are written, as <component>
                                        ' elements under the stage.
                                        If module_.Wrecked Then
                                            .WriteStartElement("component")
                                            .WriteAttributeString("connection", module_.Connection)
                                            If module_.Wrecked Then .WriteAttributeString("wrecked", module_.Wrecked)
                                            .WriteEndElement()
                                        End If
                                    Next
                                End If
                                .WriteEndElement()
                            Next
                        End If
                        .WriteEndElement()
                    Next
                    .WriteEndElement()
                End If

                ' This closes <station>. Each nested element above is closed before its parent,
                ' which keeps the XML well-formed.
                .WriteEndElement()
            End With

        Catch ex As Exception
            Return OperationStatus.HasError
        End Try

        Return OperationStatus.Succesful
    End Function

#End Region

#Region "Complex"

    ''' <summary>
    ''' The complex is passed ByRef because ReadComplexFile replaces it with a new instance. The
    ''' result is Canceled when the dialog is dismissed. Any error other than a missing file also
    ''' shows a message box.
    ''' </summary>
    Public Function Complex_Load(ByRef complex As user_complex, Optional ByVal progress As System.Windows.Forms.ProgressBar = Nothing) As OperationStatus

        'Load the file
        Dim FilePath As String = complex.FilePath
        ' The stored folder only seeds the dialog's starting directory. When the complex already
        ' has a path, this same stored value is written back on success.
        Dim folder As String = GetSetting(Application.ProductName, "Folders", "LastSavedPath", "")
        If Len(FilePath) = 0 Then
            Dim dialog As New OpenFileDialog()

            dialog.Title = xr.Localize.Text("[1001,11]")
            ' The localized filter text holds %%1 and %%2 markers. Replacing them gives two
            ' filters: XML files first, then all files.
            dialog.Filter = Replace(Replace(xr.Localize.Text("[1001,2]"), "%%1", "(*.xml)|*.xml|"), "%%2", "(*.*)|*.*")
            dialog.FilterIndex = 1
            dialog.DefaultExt = "xml"
            dialog.RestoreDirectory = True
            dialog.InitialDirectory = folder

            If dialog.ShowDialog = DialogResult.OK Then
                FilePath = dialog.FileName
                ' Keeps the trailing separator, e.g. C:\saves\a.xml gives C:\saves\.
                folder = Mid(FilePath, 1, InStrRev(FilePath, IO.Path.DirectorySeparatorChar))
            Else
                Return OperationStatus.Canceled
            End If

        End If

        ' A missing file returns HasError at once, with no message box, unlike read failures
        ' further down.
        If Not IO.File.Exists(FilePath) Then Return OperationStatus.HasError

        Dim reader As New XmlTextReader(FilePath)
        With reader
            .WhitespaceHandling = WhitespaceHandling.None
            ' With no XmlResolver set, external DTDs and entities are not fetched. Dropping
            ' whitespace nodes means Read and IsStartElement land directly on elements.
            .XmlResolver = Nothing
        End With

        Dim status As OperationStatus = ReadComplexFile(reader, complex, progress)
        ' The reader is closed whatever the status, before any message box appears.
        If Not IsNothing(reader) Then reader.Close()

        ' Canceled and any other status fall through with no message. The path and folder are
        ' recorded only on success.
        Select Case status
            Case OperationStatus.Succesful
                complex.FilePath = FilePath
                SaveSetting(Application.ProductName, "Folders", "LastSavedPath", folder)
            Case OperationStatus.HasError
                MsgBox(xr.Localize.Text("[1001,307]: ") & vbNewLine & FilePath, MsgBoxStyle.Critical)
            Case OperationStatus.WrongFileFormat
                MsgBox(xr.Localize.Text("[1001,308]: ") & vbNewLine & FilePath, MsgBoxStyle.Critical)
        End Select

        Return status

    End Function

    ''' <summary>
    ''' Reads an exported user_complex xml file
    ''' </summary>
    ''' <param name="reader">Filereader</param>
    ''' <param name="complex">User complex that will be filled</param>
    ''' <param name="progress">Progress bar to monitor the proces</param>
    ''' <returns></returns>
    ''' <remarks>This a nodebased reader</remarks>
    Private Function ReadComplexFile(reader As XmlTextReader, ByRef complex As user_complex, Optional ByVal progress As System.Windows.Forms.ProgressBar = Nothing) As OperationStatus
        ' The root's "stations" attribute gives the total used for progress. When it is zero, the
        ' progress bar is left unchanged.
        Dim totalstations As Integer = 0
        Dim progressedstations As Integer = 0

        ' The loop body runs at most once. It either reads the root complex and exits, or returns
        ' WrongFileFormat or HasError. An already-empty reader skips it and goes straight to the
        ' final success steps.
        While Not reader.EOF
            Try
                With reader

                    ' MoveToContent skips the XML declaration, comments and processing
                    ' instructions, so the check below sees the root element.
                    .MoveToContent()

                    ' complex
                    If .IsStartElement And .Name = "complex" Then

                        ' A fresh complex replaces whatever the caller passed in. The caller sees
                        ' it through ByRef, even when the load later fails.
                        complex = New user_complex
                        complex.Name = .GetAttribute("name")
                        totalstations = .GetAttribute("stations")

                        ' After Skip, the reader already sits on the next node. The skipped flag
                        ' stops the next pass from calling Read, which would otherwise lose that
                        ' node.
                        Dim skipped As Boolean = False
                        Do
                            ' DoEvents keeps the form responsive between nodes and lets a cancel
                            ' request set from the UI be noticed here.
                            Application.DoEvents()
                            If CancelOperation Then Return OperationStatus.Canceled
                            If Not skipped Then .Read()
                            skipped = False
                            If .IsStartElement Then
                                Select Case .Name

                                    ' import settings
                                    Case Is = "import"
                                        complex.ImportSettings.SaveGameFile = .GetAttribute("save")
                                        complex.ImportSettings.AutoImport = .GetAttribute("autoimport")
                                        complex.ImportSettings.UpdatingUniverse = .GetAttribute("upd_universe")
                                        complex.ImportSettings.ImportingUserStations = .GetAttribute("imp_user_station")
                                        complex.ImportSettings.UpdatingUserStations = .GetAttribute("upd_user_station")
                                        complex.ImportSettings.ExceptionsHandlings = CInt(.GetAttribute("ex_handling"))


                                        ' station
                                    Case Is = "station"
                                        If progress Is Nothing = False And totalstations > 0 Then
                                            progressedstations += 1
                                            ' The percentage is stations read times 100 over the
                                            ' total. For example, 3 of 8 gives 37.5, which CInt
                                            ' rounds to even as 38.
                                            progress.Value = CInt(((progressedstations * 100) / totalstations))
                                        End If

                                        Dim station As user_station = Nothing
                                        ' Any status other than success from ReadStation aborts
                                        ' the whole load and returns that status.
                                        Dim xml_report As OperationStatus = ReadStation(reader, station, False)
                                        If xml_report <> OperationStatus.Succesful Then Return xml_report
                                        ' When no station is produced, nothing is added. The loop
                                        ' inspects the current node again instead of reading past
                                        ' it.
                                        If station Is Nothing Then skipped = True : Continue Do
                                        ' Stations are keyed by station.Key. A duplicate key makes
                                        ' Collection.Add throw, which the Catch turns into
                                        ' HasError.
                                        complex.Stations.Add(station, station.Key)
                                        station.Complex = complex

                                    Case Else
                                        ' Unknown child elements are skipped with their whole
                                        ' subtree.
                                        .Skip()
                                        skipped = True
                                End Select
                            End If
                        Loop Until .Name = "complex" Or .EOF

                        ' ready
                        Exit While

                    Else
                        Return OperationStatus.WrongFileFormat
                    End If
                End With


            Catch ex As Exception
                Return OperationStatus.HasError
            End Try

        End While

        ' A successful load leaves the complex marked unchanged. Its production data is then
        ' initialized from the loaded stations.
        complex.IsChanged = False
        complex.InitializeProduction()
        Return OperationStatus.Succesful

    End Function


#End Region

#End Region

End Module
