' Computes the secondary-resource effect of a station's production, builds trade-ship records from
' ship ids, deep-copies a galaxy tree and saves a complex as XML. Copy_Galaxy calls Copy_Cluster,
' which calls Copy_Sector, then Copy_Zone, then Copy_Buildcon and Copy_NPCStation. Each level
' builds new Position objects, assigns its other members directly and sets every copied child's
' parent link to the new parent. Complex_Save and Complex_SaveAs settle on a path, copy any
' existing file to a backup name in the same folder, and then call WriteComplexFile. They record
' the path and folder only when that call returns a nonzero status.
Imports System.Xml

Partial Module user


    '----------------------------------------------------------------------------------------------
    ' Secondary_GetEffect
    '----------------------------------------------------------------------------------------------
    Public Function Secondary_GetEffect(ByVal xrComponent As xr_component, ByVal Station As user_station, ByVal ProductId As String) As Single

        Dim xrProduction As xr_ware_production ' ref
        Dim xrEffect As xr_ware_effect ' ref
        Dim xrResource As xr_ware_resource ' ref
        Dim Effect As Single
        Dim WaresTotal As Long
        Dim WaresUsed As Long
        Dim Amount As Long

        ' Null inputs, a component whose class is not "production", and a component without
        ' productions all give 0.
        If xrComponent Is Nothing Or Station Is Nothing Then Return 0
        If xrComponent.ComponentClass <> "production" Then Return 0
        If xrComponent.Productions Is Nothing Then Return 0

        '
        ' Loop through productions to find the specified id.
        '
        For Each xrProduction In xrComponent.Productions
            ' Productions with a different id, or without secondary resources, are skipped.
            If xrProduction.Id <> ProductId Then GoTo NextProduction
            If xrProduction.Secondary Is Nothing Then GoTo NextProduction

            '
            ' Get secondary effect amount.
            '
            If Not xrProduction.Effects Is Nothing Then
                ' Only the first effect of type "secondaryresource" counts, and its Product is the
                ' full effect before scaling.
                For Each xrEffect In xrProduction.Effects
                    If xrEffect.Type = "secondaryresource" Then
                        Effect = xrEffect.Product
                        Exit For
                    End If
                Next xrEffect
            End If
            ' If no such effect was found, Effect is still 0 here, so the jump returns 0.
            If Effect = 0 Then GoTo Return1

            '
            ' Set the total number of wares according to the secondary commodity.
            '
            WaresTotal = 0
            WaresUsed = 0
            ' Each resource's amount adds to WaresTotal, and also to WaresUsed when the station
            ' uses that ware. The effect is then scaled by WaresUsed/WaresTotal and rounded to 5
            ' decimals. Example: effect 0.5 with amounts 10 and 30, where only the 30 is used,
            ' gives 0.5 / (40 / 30) = 0.375.
            For Each xrResource In xrProduction.Secondary
                Amount = xrResource.Amount
                WaresTotal = WaresTotal + Amount
                If Station.SecondaryUsed(xrResource.Ware) Then WaresUsed = WaresUsed + Amount
            Next xrResource

            '
            ' Can't work with 0 values: with none of the secondary wares used there is no
            ' secondary effect.
            '
            If WaresTotal = 0 Or WaresUsed = 0 Then Return 0

            '
            ' Set the effect off the rate of the commodities available.
            '
            Effect = Math.Round(Effect / (WaresTotal / WaresUsed), 5)

' The loop goes on after a match, so a later production with the same id is evaluated too.
NextProduction:
        Next xrProduction

Return1:
        ' Effect starts at 0, so the result is 0 when no production matched.
        Return Effect

    End Function

    ''' <summary>
    ''' Searches the transport ships first, then the builders, and returns a new record for the
    ''' first id that matches. It returns Nothing when neither list matches.
    ''' </summary>
    Public Function Get_TradeShip(ByVal ShipId As String) As user_trade_ship

        Dim TradeShip As user_trade_ship = Nothing

        If Not xr.TransportShips Is Nothing Then

            For Each xrShip As xr_ship In xr.TransportShips
                If xrShip.Id = ShipId Then
                    TradeShip = New user_trade_ship()
                    With TradeShip
                        .Id = xrShip.Id
                        .Name = xrShip.BaseName
                        ' InStr gives a nonzero position when the text is found. A transport ship
                        ' whose id contains "xl_builder_ship" therefore gets the same class as an
                        ' entry from the builders list.
                        If InStr(TradeShip.Id, "xl_builder_ship") Then
                            .ShipClass = "ship_xl_builder"
                        Else
                            .ShipClass = xrShip.ShipClass
                        End If
                    End With
                    Return TradeShip
                End If
            Next xrShip

        End If

        ' Reached only when no transport ship matched.
        If Not xr.Builders Is Nothing Then

            For Each xrBuilder As xr_builder In xr.Builders
                If xrBuilder.Id = ShipId Then
                    TradeShip = New user_trade_ship
                    TradeShip.Id = xrBuilder.Id
                    TradeShip.Name = xrBuilder.Name
                    TradeShip.ShipClass = "ship_xl_builder"
                    Return TradeShip
                End If
            Next xrBuilder

        End If

        ' Still Nothing at this point.
        Return TradeShip
    End Function

    Public Function Copy_Galaxy(ByVal Galaxy As xr_universe_galaxy) As xr_universe_galaxy

        ' A Nothing galaxy gives Nothing, and each Copy_ function below does the same for its own
        ' input.
        If IsNothing(Galaxy) Then Return Nothing

        Dim GalaxyClone = New xr_universe_galaxy()

        With GalaxyClone
            .Id = Galaxy.Id
            .Name = Galaxy.Name
            .Ref = Galaxy.Ref
            .JumpWays = Galaxy.JumpWays

            If Not Galaxy.Factions Is Nothing Then

                For Each Faction As xr_universe_faction In Galaxy.Factions
                    ' The collection is created only when the first faction arrives, so the copy
                    ' keeps Factions as Nothing when the source has none.
                    If .Factions Is Nothing Then .Factions = New Collection()
                    ' Factions are keyed by Id. A duplicate Id makes Collection.Add raise an
                    ' error.
                    .Factions.Add(Faction.Clone(), Faction.Id, Nothing, Nothing)
                Next Faction

            End If

            ' Galaxy.Clusters is enumerated without a null check, and the new galaxy's Clusters
            ' collection must already exist for the Add below.
            For Each Cluster As xr_universe_cluster In Galaxy.Clusters

                Dim ClusterClone As xr_universe_cluster = Copy_Cluster(Cluster)
                If IsNothing(ClusterClone) Then Continue For
                ' The copy's parent link points to the new galaxy, not the source, so walking
                ' upward stays inside the copied tree.
                ClusterClone.Galaxy = GalaxyClone
                .Clusters.Add(ClusterClone, ClusterClone.Key)

            Next Cluster

        End With

        Return GalaxyClone

    End Function

    Private Function Copy_Cluster(ByVal Cluster As xr_universe_cluster) As xr_universe_cluster

        If IsNothing(Cluster) Then Return Nothing

        Dim ClusterClone = New xr_universe_cluster

        With ClusterClone

            .Description = Cluster.Description
            .Id = Cluster.Id
            .Key = Cluster.Key
            .Name = Cluster.Name
            .ShortName = Cluster.ShortName
            ' The position is rebuilt field by field. Cluster.Position must not be Nothing.
            .Position = New xr_universe_position With
                {
                    .X = Cluster.Position.X,
                    .Y = Cluster.Position.Y,
                    .Z = Cluster.Position.Z
                }
            .Ref = Cluster.Ref
            .Sunlight = Cluster.Sunlight
            .SecHighWays = Cluster.SecHighWays
            .Regions = Cluster.Regions

            For Each Sector As xr_universe_sector In Cluster.Sectors

                Dim SectorClone As xr_universe_sector = Copy_Sector(Sector)
                If IsNothing(SectorClone) Then Continue For
                ' Links the copied sector to the copied cluster, as at each level.
                SectorClone.Cluster = ClusterClone
                .Sectors.Add(SectorClone, SectorClone.Key)

            Next Sector

        End With

        Return ClusterClone

    End Function

    Private Function Copy_Sector(ByVal Sector As xr_universe_sector) As xr_universe_sector

        If IsNothing(Sector) Then Return Nothing

        Dim SectorClone = New xr_universe_sector

        With SectorClone

            .Description = Sector.Description
            .HighWays = Sector.HighWays
            .Id = Sector.Id
            .Key = Sector.Key
            .Name = Sector.Name
            .ShortName = Sector.ShortName
            .Position = New xr_universe_position() With
                {
                    .X = Sector.Position.X,
                    .Y = Sector.Position.Y,
                    .Z = Sector.Position.Z
                }
            .Ref = Sector.Ref
            .Regions = Sector.Regions
            .Sunlight = Sector.Sunlight
            .Owner = Sector.Owner

            If Not Sector.Traders Is Nothing Then
                For Each Trader As user_trade_ship In Sector.Traders
                    ' Created lazily, as with the galaxy's factions. Traders are added without a
                    ' key.
                    If .Traders Is Nothing Then .Traders = New Collection
                    .Traders.Add(Trader)
                Next Trader
            End If

            For Each Zone As xr_universe_zone In Sector.Zones

                Dim ZoneClone As xr_universe_zone = Copy_Zone(Zone)
                If IsNothing(ZoneClone) Then Continue For
                ZoneClone.Sector = SectorClone
                .Zones.Add(ZoneClone, ZoneClone.Key)

            Next Zone

        End With

        Return SectorClone

    End Function

    Private Function Copy_Zone(ByVal Zone As xr_universe_zone) As xr_universe_zone

        If IsNothing(Zone) Then Return Nothing

        Dim ZoneClone = New xr_universe_zone()

        With ZoneClone
            .Connections = Zone.Connections
            .Description = Zone.Description
            .Gates = Zone.Gates
            .Id = Zone.Id
            .Key = Zone.Key
            .Name = Zone.Name
            .Ref = Zone.Ref
            .Position = New xr_universe_position() With
                    {
                        .X = Zone.Position.X,
                        .Y = Zone.Position.Y,
                        .Z = Zone.Position.Z
                    }
            .Sunlight = Zone.Sunlight
            .Owner = Zone.Owner

            ' NPC stations are keyed by their Connection value.
            For Each NPCStation As xr_universe_npc_station In Zone.NPC_Stations
                Dim NPCStationClone = Copy_NPCStation(NPCStation)
                If IsNothing(NPCStationClone) Then Continue For
                .NPC_Stations.Add(NPCStationClone, NPCStationClone.Connection)
            Next NPCStation

            ' Player and NPC build connections go into separate collections, each keyed by Key,
            ' and both kinds get the new zone as parent.
            For Each Buildcon As xr_universe_buildcon In Zone.Buildcons

                Dim BuildconClone As xr_universe_buildcon = Copy_Buildcon(Buildcon)
                If IsNothing(BuildconClone) Then Continue For
                BuildconClone.Zone = ZoneClone
                .Buildcons.Add(BuildconClone, BuildconClone.Key)

            Next Buildcon

            For Each Buildcon As xr_universe_buildcon In Zone.BuildconsNPC

                Dim BuildconClone As xr_universe_buildcon = Copy_Buildcon(Buildcon)
                If IsNothing(BuildconClone) Then Continue For
                BuildconClone.Zone = ZoneClone
                .BuildconsNPC.Add(BuildconClone, BuildconClone.Key)

            Next Buildcon

        End With

        Return ZoneClone

    End Function

    Private Function GetTempZoneKey() As String
        ' Builds a key from the current date-time text plus the millisecond. The text follows the
        ' current culture's date format. Calls within the same millisecond give the same key.
        Return "zone_" & DateTime.Now & "." & DateTime.Now.Millisecond
    End Function

    Private Function Copy_Buildcon(ByVal Buildcon As xr_universe_buildcon) As xr_universe_buildcon

        If IsNothing(Buildcon) Then Return Nothing

        ' Station is copied through Clone_Station and NPC_Station through Copy_NPCStation. Either
        ' one is Nothing when the source has none.
        Return New xr_universe_buildcon With
            {
                .Key = Buildcon.Key,
                .NotDefault = Buildcon.NotDefault,
                .Position = New xr_universe_position With
                {
                    .X = Buildcon.Position.X,
                    .Y = Buildcon.Position.Y,
                    .Z = Buildcon.Position.Z
                },
                .Station = Clone_Station(Buildcon.Station),
                .NPC_Station = Copy_NPCStation(Buildcon.NPC_Station)
            }

    End Function

    Private Function Copy_NPCStation(ByVal NPCStation As xr_universe_npc_station) As xr_universe_npc_station

        If IsNothing(NPCStation) Then Return Nothing
        ' The copy's Name comes from the source's ClearName, not from its Name.
        Return New xr_universe_npc_station With
            {
                .Buildmodule_Ships = NPCStation.Buildmodule_Ships,
                .Connection = NPCStation.Connection,
                .Description = NPCStation.Description,
                .Id = NPCStation.Id,
                .Name = NPCStation.ClearName,
                .NameIndex = NPCStation.NameIndex,
                .Owner = NPCStation.Owner,
                .Position = New xr_universe_position With
                {
                  .X = NPCStation.Position.X,
                  .Y = NPCStation.Position.Y,
                  .Z = NPCStation.Position.Z
                },
                .Station = Clone_Station(NPCStation.Station)
            }

    End Function

    Private Function Clone_Station(ByVal Station As user_station) As user_station
        If IsNothing(Station) Then Return Nothing
        ' The clone gets HasChanged = False, so a copied station starts out unmodified.
        Dim StationClone = Station.Clone()
        StationClone.HasChanged = False
        Return StationClone
    End Function

    '-----------------------------------------------------------------------------------------------
    ' Complex_Save
    '-----------------------------------------------------------------------------------------------
    Public Sub Complex_Save(ByVal Complex As user_complex)

        Dim FilePath As String = Complex.FilePath
        ' An empty path means the complex has no file yet, so the user picks one. The dialog opens
        ' in the last folder saved to, which is read from the application settings.
        If Len(FilePath) = 0 Then

            Dim SaveFileDialog = New SaveFileDialog()
            With SaveFileDialog
                .Title = xr.Localize.Text("[3,13]")
                ' The localized filter text holds placeholders %%1 and %%2. They are replaced with
                ' the XML and all-files patterns.
                .Filter = Replace(Replace(xr.Localize.Text("[1001,2]"), "%%1", "(*.xml)|*.xml|"), "%%2", "(*.*)|*.*")
                .FilterIndex = 1
                .DefaultExt = "xml"
                .RestoreDirectory = True
                .InitialDirectory = GetSetting(Application.ProductName, "Folders", "LastSavedPath", "")
                .FileName = Complex.Name
                ' Cancelling the dialog returns without writing or changing anything.
                If .ShowDialog() <> DialogResult.OK Then Return
                FilePath = .FileName
            End With

        End If

        ' Splits the path at the last path separator. Example: "C:\a\b.xml" gives P = 5, L = 10,
        ' FileName "b.xml", FilePath2 "C:\a\".
        Dim P = InStrRev(FilePath, IO.Path.DirectorySeparatorChar)
        Dim L = Len(FilePath)
        Dim FileName = Right(FilePath, L - P)
        Dim FilePath2 = Left(FilePath, P)
        ' The backup name is the localized prefix plus the file name, in the same folder.
        Dim CopyFileName = FilePath2 & xr.Localize.Text("[1001,10]") & FileName

        ' Any older backup is deleted first, because File.Copy fails when the target exists. The
        ' current file is then kept before it is overwritten.
        If System.IO.File.Exists(FilePath) Then
            If System.IO.File.Exists(CopyFileName) Then System.IO.File.Delete(CopyFileName)
            System.IO.File.Copy(FilePath, CopyFileName)
        End If

        ' The path and last folder are stored only when the write returns a nonzero status.
        If WriteComplexFile(FilePath, Complex) = 0 Then Exit Sub
        SaveSetting(Application.ProductName, "Folders", "LastSavedPath", FilePath2)
        Complex.FilePath = FilePath

    End Sub

    '-----------------------------------------------------------------------------------------------
    ' Complex_SaveAs
    '-----------------------------------------------------------------------------------------------
    Public Sub Complex_SaveAs(ByVal Complex As user_complex)

        ' Unlike Complex_Save, the dialog always appears, opening in the complex's current folder
        ' with its current name. An empty path gives P = 0, so FileName and FilePath2 are both
        ' empty.
        Dim FilePath As String = Complex.FilePath
        ' The path is split before the dialog, for the folder and name it opens with.
        Dim P = InStrRev(FilePath, IO.Path.DirectorySeparatorChar)
        Dim L = Len(FilePath)
        Dim FileName = Right(FilePath, L - P)
        Dim FilePath2 = Left(FilePath, P)
        Dim CopyFileName = FilePath2 & xr.Localize.Text("[1001,10]") & FileName

        Dim SaveFileDialog = New SaveFileDialog()
        With SaveFileDialog
            .Title = xr.Localize.Text("[3,14]")
            .Filter = Replace(Replace(xr.Localize.Text("[1001,2]"), "%%1", "(*.xml)|*.xml|"), "%%2", "(*.*)|*.*")
            .FilterIndex = 1
            .DefaultExt = "xml"
            .RestoreDirectory = True
            .InitialDirectory = FilePath2
            .FileName = FileName
            If .ShowDialog() <> DialogResult.OK Then Return
            FilePath = .FileName
        End With

        ' The backup name and folder follow the file chosen in the dialog.
        P = InStrRev(FilePath, IO.Path.DirectorySeparatorChar)
        L = Len(FilePath)
        FileName = Right(FilePath, L - P)
        FilePath2 = Left(FilePath, P)
        CopyFileName = FilePath2 & xr.Localize.Text("[1001,10]") & FileName

        ' Same backup step as in Complex_Save, applied to the newly chosen file.
        If System.IO.File.Exists(FilePath) Then
            If System.IO.File.Exists(CopyFileName) Then System.IO.File.Delete(CopyFileName)
            System.IO.File.Copy(FilePath, CopyFileName)
        End If

        If WriteComplexFile(FilePath, Complex) = 0 Then Exit Sub
        SaveSetting(Application.ProductName, "Folders", "LastSavedPath", FilePath2)
        ' The complex now points at the new file, so later Complex_Save calls write there.
        Complex.FilePath = FilePath

    End Sub

    '-----------------------------------------------------------------------------------------------
    ' WriteComplexFile
    '-----------------------------------------------------------------------------------------------
    Public Function WriteComplexFile(ByVal FileName As String, ByVal Complex As user_complex) As OperationStatus

        ' UTF8Encoding built without arguments writes no byte-order mark.
        Dim UTF8 = New System.Text.UTF8Encoding()
        ' The file is created here, before the Try. An error while creating it goes to the caller
        ' instead of the message box below.
        Dim writer As XmlTextWriter = New XmlTextWriter(FileName, UTF8)

        Try

            With writer

                .Formatting = Formatting.Indented
                .WriteStartDocument()
                .WriteComment("X Rebirth build 2.0 Complex Save File")
                .WriteStartElement("complex")
                .WriteAttributeString("name", Complex.Name)
                ' The stations attribute is written only when there is at least one station.
                If Not Complex.Stations Is Nothing AndAlso Complex.Stations.Count > 0 Then .WriteAttributeString("stations", Complex.Stations.Count)
                ' The import settings become attributes of an "import" element. Values that are
                ' not strings are converted to text when passed.
                .WriteStartElement("import")
                .WriteAttributeString("save", Complex.ImportSettings.SaveGameFile)
                .WriteAttributeString("autoimport", Complex.ImportSettings.AutoImport)
                .WriteAttributeString("upd_universe", Complex.ImportSettings.UpdatingUniverse)
                .WriteAttributeString("imp_user_station", Complex.ImportSettings.ImportingUserStations)
                .WriteAttributeString("upd_user_station", Complex.ImportSettings.UpdatingUserStations)
                .WriteAttributeString("ex_handling", Complex.ImportSettings.ExceptionsHandlings)
                .WriteEndElement()

                If Not Complex.Stations Is Nothing Then
                    For Each Station As user_station In Complex.Stations

                        ' Operation stopped
                        Application.DoEvents()
                        ' DoEvents lets the interface run, so that CancelOperation can be set
                        ' during a long save. On cancel the writer is closed and Canceled is
                        ' returned.
                        If CancelOperation Then writer.Close() : Return OperationStatus.Canceled

                        ' Any status other than Succesful from WriteStation closes the writer and
                        ' is passed back to the caller.
                        Dim Status As OperationStatus = WriteStation(writer, Station, False, False)
                        If Status <> OperationStatus.Succesful Then writer.Close() : Return Status

                    Next Station
                End If

                ' Closes the "complex" element that was opened before the import element.
                .WriteEndElement()
                .WriteEndDocument()
                .Close()

            End With

        Catch e As Exception
            ' Any exception shows a localized error message with the file name, closes the writer
            ' and returns HasError.
            MsgBox(xr.Localize.Text("[1001,306]: ") & vbCrLf & FileName, MsgBoxStyle.Critical)
            If Not writer Is Nothing Then writer.Close()
            Return OperationStatus.HasError
        End Try

        ' Reached only after every station was written and the document was closed.
        Return OperationStatus.Succesful

    End Function

End Module
