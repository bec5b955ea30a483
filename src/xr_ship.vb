''' <summary>
''' Models a ship as a collection of storage holds, each with a size, a cargo-type keyword string
''' and a Cargobay of loaded wares. Holds are matched to wares in two ways: by substring against
''' their CargoType, or, for types containing a space, by requiring every requested keyword to
''' appear. Volume and capacity figures are summed over the matching holds. WareLoad fills holds in
''' two priority passes, and the unload and delete methods remove loaded items and reset an emptied
''' Cargobay to Nothing. Every routine that adds or removes cargo, once it has run, raises
''' WareLoadChanged.
''' </summary>
Public Class xr_ship
    Public Id As String = ""
    Private mName As String = ""
    Private mKey As String = ""
    Public BaseName As String = ""
    Public Description As String = ""
    Public ShipClass As String = ""
    Public Enum shipClasses
        Other = 0
        L = 1
        XL = 2
    End Enum
    ''' <summary>
    ''' Clone does not rebuild this, so a clone refers to the same collection as its source.
    ''' </summary>
    Public Buildmodule_Stations As Collection = Nothing
    ''' <summary>
    ''' Stays Nothing until AddStorage first runs, so every reader checks it for Nothing before
    ''' looping.
    ''' </summary>
    Private mStorages As Collection
    ''' <summary>
    ''' When above zero, Name prefixes the translated name with this number.
    ''' </summary>
    Public Index As Integer = 0
    Public Sub New()
        'create default key
        Me.mKey = DateTime.Now & "." & DateTime.Now.Millisecond
    End Sub
    ''' <summary>
    ''' Starts from a shallow MemberwiseClone, then gives the copy its own key and its own newly
    ''' built storage list.
    ''' </summary>
    Public ReadOnly Property Clone As xr_ship
        Get
            Dim newShip As xr_ship
            'New instance
            newShip = Me.MemberwiseClone
            'New Key
            newShip.Key = DateTime.Now & "." & DateTime.Now.Millisecond
            ' Without this reset the clone would add its holds into the source's collection, which
            ' MemberwiseClone copied as the same reference.
            newShip.Storages = Nothing
            If Me.mStorages IsNot Nothing Then
                For Each shipstore As xr_ship_storage In Me.mStorages
                    ' Only CargoSize and CargoType carry over, so the clone's holds start with no
                    ' loaded wares.
                    newShip.AddStorage(shipstore.CargoSize, shipstore.CargoType)
                Next
            End If
            Clone = newShip
        End Get
    End Property
    Public Property Name As String
        Get
            '19-SEP-2019
            Dim temp = xr.Get_Lang(Me.mName)
            ' For example, Index 3 gives "3. " followed by the translated name, while Index 0
            ' gives the bare translated name.
            If Me.Index > 0 Then temp = Me.Index & ". " & temp
            Return temp
        End Get
        Set(value As String)
            Me.mName = value
        End Set
    End Property
    Public Property Key As String
        Get
            Return Me.mKey
        End Get
        Set(value As String)
            Me.mKey = value
        End Set
    End Property
    Public Property Storages As Collection
        Get
            Return Me.mStorages
        End Get
        Set(value As Collection)
            Me.mStorages = value
        End Set
    End Property
    ''' <summary>
    ''' Creates the storage collection on the first call, so a new ship can be given holds one at a
    ''' time.
    ''' </summary>
    Public Sub AddStorage(cargoSize As Long, cargoType As String)
        Dim newStorage As New xr_ship_storage With {
            .CargoSize = cargoSize, .CargoType = cargoType
        }
        If IsNothing(Me.mStorages) Then
            Me.mStorages = New Collection
        End If
        Me.mStorages.Add(newStorage)
    End Sub
    ''' <summary>
    ''' Case-insensitive substring test: a hold typed "container solid" matches "solid", and InStr's
    ''' nonzero position counts as True.
    ''' </summary>
    Public Function HasStorage(cargo As String) As Boolean
        HasStorage = False
        If Me.mStorages IsNot Nothing Then
            For Each shipstore As xr_ship_storage In Me.mStorages
                If InStr(LCase(shipstore.CargoType), LCase(cargo)) Then
                    Return True
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Only holds whose CargoType contains a space are considered, and one of them must contain
    ''' every keyword in cargos. With CargoType "container solid", {"container","solid"} returns
    ''' True and {"container","liquid"} returns False.
    ''' </summary>
    Public Function HasUniversalStorage(cargos As Collection) As Boolean
        HasUniversalStorage = False
        Dim cargofound As Boolean = False
        If Me.mStorages IsNot Nothing And cargos IsNot Nothing Then
            For Each shipstore As xr_ship_storage In Me.mStorages
                If InStr(shipstore.CargoType, " ") > 0 Then
                    cargofound = False
                    For Each cargo As String In cargos
                        cargofound = InStr(LCase(shipstore.CargoType), LCase(cargo)) > 0
                        ' Leaves the keyword loop on the first cargo that does not match; an
                        ' empty cargos list leaves cargofound False.
                        If cargofound = False Then Exit For
                    Next
                    If cargofound Then Return True
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Unlike HasUniversalStorage, any single keyword found in any hold is enough, whether the
    ''' hold's type has one keyword or several.
    ''' </summary>
    Public Function HasStorages(cargos As Collection) As Boolean
        HasStorages = False
        Dim cargofound As Boolean = False
        If Me.mStorages IsNot Nothing And cargos IsNot Nothing Then
            For Each shipstore As xr_ship_storage In Me.mStorages
                For Each cargo As String In cargos
                    If InStr(LCase(shipstore.CargoType), LCase(cargo)) Then
                        Return True
                    End If
                Next
            Next
        End If
    End Function
    ''' <summary>
    ''' Sums each hold's own count for the ware, so a ware spread over several holds is reported as
    ''' one total.
    ''' </summary>
    Public Function WareAmount(wareId As String) As Long
        WareAmount = 0
        If Me.mStorages IsNot Nothing Then
            For Each shipstore As xr_ship_storage In Me.mStorages
                WareAmount += shipstore.WareAmount(wareId)
            Next
        End If
    End Function
    Public Function WaresPrice() As Long
        WaresPrice = 0
        If Me.mStorages IsNot Nothing Then
            For Each shipstore As xr_ship_storage In Me.mStorages
                WaresPrice += shipstore.WaresPrice
            Next
        End If
    End Function
    ''' <summary>
    ''' Sums only loaded items whose ware, group, sequence and stage index all match, so the same
    ''' ware loaded for another stage is not counted.
    ''' </summary>
    Public Function StageWareAmount(wareId As String, wareGroup As Form_Building.WareGroups, SequenceId As String, StageIndex As Integer) As Long
        '28-DEC-2018
        StageWareAmount = 0
        If Me.mStorages Is Nothing Then Exit Function
        For Each shipstore As xr_ship_storage In Me.mStorages
            If shipstore.Cargobay Is Nothing Then Continue For
            For Each stageware As xr_ship_storage.xr_ship_storage_ware In shipstore.Cargobay
                If stageware.WareId = wareId And stageware.WareGroup = wareGroup And stageware.SequenceId = SequenceId And stageware.StageIndex = StageIndex Then
                    StageWareAmount += stageware.WareAmount
                End If
            Next
        Next
    End Function
    Public Sub StageWareDelete(wareId As String, wareGroup As Form_Building.WareGroups, SequenceId As String, StageIndex As Integer)
        '28-DEC-2018
        Dim wasRemoved As Boolean = False
        If Me.mStorages Is Nothing Then Exit Sub
        For Each shipstore As xr_ship_storage In Me.mStorages
            If shipstore.Cargobay Is Nothing Then Continue For
            For Each stageware As xr_ship_storage.xr_ship_storage_ware In shipstore.Cargobay
                If stageware.WareId = wareId And stageware.WareGroup = wareGroup And stageware.SequenceId = SequenceId And stageware.StageIndex = StageIndex Then
                    'remove it
                    shipstore.Cargobay.Remove(stageware.Key)
                    ' An emptied Cargobay is set back to Nothing, which the other cargo loops rely
                    ' on when they skip holds with no cargo.
                    If shipstore.Cargobay.Count = 0 Then shipstore.Cargobay = Nothing
                    wasRemoved = True
                End If
            Next
        Next
        ' The event fires only when at least one item was removed.
        If wasRemoved Then RaiseEvent WareLoadChanged()
    End Sub
    ''' <summary>
    ''' Uses the same substring matching as HasStorage, so multi-keyword holds containing the cargo
    ''' are included. With holds "solid" of 1000 and "container solid" of 500,
    ''' StorageVolume("solid") is 1500.
    ''' </summary>
    Public Function StorageVolume(cargo As String) As Long
        StorageVolume = 0
        If Me.mStorages IsNot Nothing Then
            For Each shipstore As xr_ship_storage In Me.mStorages
                If InStr(LCase(shipstore.CargoType), LCase(cargo)) Then
                    StorageVolume += shipstore.CargoSize
                End If
            Next
        End If
    End Function
    Public Function StorageEmptyVolume(cargo As String)
        Dim emptyVolume As Long = Me.StorageVolume(cargo)
        ' Subtracts FilledVolume from exactly the holds that StorageVolume counted. In the earlier
        ' example, with 300 filled in the first hold, the result is 1200.
        If Me.mStorages IsNot Nothing And emptyVolume > 0 Then
            For Each storage As xr_ship_storage In Me.mStorages
                If InStr(LCase(storage.CargoType), LCase(cargo)) Then
                    emptyVolume -= storage.FilledVolume
                End If
            Next
        End If
        Return emptyVolume
    End Function
    ''' <summary>
    ''' Counts only space-containing holds that contain every keyword, the same test
    ''' HasUniversalStorage uses.
    ''' </summary>
    Public Function UniversalStorageVolume(cargos As Collection) As Long
        UniversalStorageVolume = 0
        Dim cargofound As Boolean = False
        If Me.mStorages IsNot Nothing And cargos IsNot Nothing Then
            For Each shipstore As xr_ship_storage In Me.mStorages
                If InStr(shipstore.CargoType, " ") > 0 Then
                    cargofound = False
                    For Each cargo As String In cargos
                        cargofound = InStr(LCase(shipstore.CargoType), LCase(cargo)) > 0
                        If cargofound = False Then Exit For
                    Next
                    If cargofound Then UniversalStorageVolume += shipstore.CargoSize
                End If
            Next
        End If
    End Function
    Public Function UniversalStorageEmptyVolume(cargos As Collection) As Long
        UniversalStorageEmptyVolume = 0
        Dim cargofound As Boolean = False
        UniversalStorageEmptyVolume = UniversalStorageVolume(cargos)
        If Me.mStorages IsNot Nothing And cargos IsNot Nothing Then
            For Each shipstore As xr_ship_storage In Me.mStorages
                If InStr(shipstore.CargoType, " ") > 0 Then
                    cargofound = False
                    For Each cargo As String In cargos
                        cargofound = InStr(LCase(shipstore.CargoType), LCase(cargo)) > 0
                        If cargofound = False Then Exit For
                    Next
                    ' Repeats the universal match so that fill is subtracted only from holds whose
                    ' size was added on the line above.
                    If cargofound Then UniversalStorageEmptyVolume -= shipstore.FilledVolume
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Raised by WareLoad, WareUnload and WareUnloadAll on every call, and by StageWareDelete only
    ''' when it removed something.
    ''' </summary>
    Public Event WareLoadChanged()
    ''' <summary>
    ''' Computes the amount without changing any hold. It returns 0 when the ship has no storages.
    ''' </summary>
    Public Function WareCanLoad(wareId As String, wareAmount As Long) As Long
        'returns the amount of ware that can be loaded (maybe less than desired amount)
        '29-DEC-2018 - new cargo type search logic
        Dim wareSelected As xr_ware = xr.Wares(wareId)
        Dim wareVolume As Long = wareSelected.Volume
        Dim wareTransportType As String = wareSelected.Transport
        Dim wareLeft As Long = wareAmount
        Dim loadableAmount As Long = 0
        If Me.mStorages Is Nothing Then Exit Function
        'search exact cargo hold following constant priority order
        For priority As Integer = 1 To 2
            For Each storage As xr_ship_storage In Me.mStorages
                'compare
                Select Case priority
                    ' First pass: holds whose single keyword equals the ware's transport type
                    ' exactly, ignoring case.
                    Case 1 'keywords
                        If InStr(storage.CargoType, " ") <> 0 Then Continue For
                        If LCase(storage.CargoType) <> LCase(wareTransportType) Then Continue For
                    ' Second pass: multi-keyword holds that contain the transport type anywhere in
                    ' their CargoType.
                    Case 2 'multiple keywords (order not important)
                        If InStr(storage.CargoType, " ") = 0 Then Continue For
                        If InStr(LCase(storage.CargoType), LCase(wareTransportType)) <= 0 Then Continue For
                End Select
                'compute number of wares that can be loaded
                loadableAmount = Math.Truncate((storage.CargoSize - storage.FilledVolume) / wareVolume)
                ' Wanting 100 after the 75 above leaves 25 for later holds. Wanting 60 sets
                ' wareLeft to 0 and leaves the inner loop.
                If wareLeft - loadableAmount > 0 Then
                    wareLeft = wareLeft - loadableAmount
                Else
                    wareLeft = 0 'all done 
                    Exit For
                End If
            Next
            ' The inner Exit For only leaves the hold loop, so this stops the second priority pass
            ' once the full amount fits.
            If wareLeft = 0 Then Exit For 'all done
        Next
        ' For 100 wanted and 25 still left, the result is 75.
        Return wareAmount - wareLeft 'total number of wares that can be loaded
    End Function
    ''' <summary>
    ''' Sums the whole free capacity of every matching hold across both passes with no upper limit.
    ''' It is 0 when there are no storages.
    ''' </summary>
    Public Function HowWareCanLoad(wareId As String) As Long
        'returns the Amount of ware that could be loaded if desired
        '29-DEC-2018 - new cargo type search logic
        Dim wareSelected As xr_ware = xr.Wares(wareId)
        Dim wareVolume As Long = wareSelected.Volume
        Dim wareTransportType As String = wareSelected.Transport
        HowWareCanLoad = 0
        Dim wareCanLoad As Long = 0
        If Me.mStorages IsNot Nothing Then
            'search exact cargo hold following constant priority order
            For priority As Integer = 1 To 2
                For Each storage As xr_ship_storage In Me.mStorages
                    'compare
                    Select Case priority
                        Case 1 'keywords
                            If InStr(storage.CargoType, " ") <> 0 Then Continue For
                            If LCase(storage.CargoType) <> LCase(wareTransportType) Then Continue For
                        Case 2 'multiple keywords (order not important)
                            If InStr(storage.CargoType, " ") = 0 Then Continue For
                            If InStr(LCase(storage.CargoType), LCase(wareTransportType)) <= 0 Then Continue For
                    End Select
                    'compute number of wares that can be loaded
                    wareCanLoad = Math.Truncate((storage.CargoSize - storage.FilledVolume) / wareVolume)
                    HowWareCanLoad += wareCanLoad
                Next
            Next
        End If
    End Function
    ''' <summary>
    ''' Splits the stage item over matching holds in the same priority order as WareCanLoad. It
    ''' lowers stageWareItem.WareAmount in place, so the caller sees what remained unloaded.
    ''' </summary>
    Public Sub WareLoad(stageWareItem As Form_Building.StageWare)
        '29-DEC-2018 - new cargo type search logic
        Dim wareSelected As xr_ware = xr.Wares(stageWareItem.WareId)
        Dim wareVolume As Long = wareSelected.Volume
        Dim wareTransportType As String = wareSelected.Transport
        Dim wareLeft As Long = stageWareItem.WareAmount
        Dim wareCanLoad As Long = 0
        If Me.mStorages IsNot Nothing Then
            'search exact cargo hold following constant priority order
            For priority As Integer = 1 To 2
                For Each storage As xr_ship_storage In Me.mStorages
                    'compare
                    Select Case priority
                        Case 1 'keywords
                            If InStr(storage.CargoType, " ") <> 0 Then Continue For
                            If LCase(storage.CargoType) <> LCase(wareTransportType) Then Continue For
                        Case 2 'multiple keywords (order not important)
                            If InStr(storage.CargoType, " ") = 0 Then Continue For
                            If InStr(LCase(storage.CargoType), LCase(wareTransportType)) <= 0 Then Continue For
                    End Select
                    'compute number of wares that can be loaded
                    wareCanLoad = Math.Truncate((storage.CargoSize - storage.FilledVolume) / wareVolume)
                    ' Holds with no room for even one unit are skipped.
                    If wareCanLoad <> 0 Then
                        ' wareLeft is reused here as the amount placed in this hold: the smaller
                        ' of its capacity and the amount still waiting. With 100 waiting and room
                        ' for 50, it is 50.
                        If wareCanLoad >= stageWareItem.WareAmount Then
                            wareLeft = stageWareItem.WareAmount
                        Else
                            wareLeft = wareCanLoad
                        End If
                        Dim loadedItem As New xr_ship_storage.xr_ship_storage_ware With {
                            .WareId = stageWareItem.WareId, .WareGroup = stageWareItem.WareGroup, .WareAmount = wareLeft, .SequenceId = stageWareItem.SequenceId, .StageIndex = stageWareItem.StageIndex
                        }
                        If storage.Cargobay Is Nothing Then
                            storage.Cargobay = New Collection
                        End If
                        ' Each loaded item is stored under its own Key, which the delete and
                        ' unload methods later use to remove it.
                        storage.Cargobay.Add(loadedItem, loadedItem.Key)
                        ' In the example, 50 of 100 leaves 50 for the next hold. A hold with room
                        ' for 200 then takes all 50 and ends the pass.
                        If stageWareItem.WareAmount - wareLeft > 0 Then
                            stageWareItem.WareAmount -= wareLeft
                        Else
                            stageWareItem.WareAmount = 0
                            Exit For
                        End If
                    End If
                Next
                ' Stops before the second pass once the first pass has placed everything.
                If stageWareItem.WareAmount = 0 Then Exit For
            Next
        End If
        ' Raised even when nothing could be loaded.
        RaiseEvent WareLoadChanged()
    End Sub
    ''' <summary>
    ''' Matches on both WareId and WareGroup, so the same ware loaded under another group stays
    ''' aboard.
    ''' </summary>
    Public Sub WareUnload(ware As Form_Building.CaptionWare)
        'remove all the wareId cargo from the selected ship
        Dim wareId As String = ware.WareId
        Dim wareGroup As user.WaresGroup = ware.WareGroup
        If Me.mStorages IsNot Nothing Then
            For Each storage As xr_ship_storage In Me.mStorages
                If storage.Cargobay Is Nothing Then Continue For
                For Each loaded As xr_ship_storage.xr_ship_storage_ware In storage.Cargobay
                    If loaded.WareId = wareId And loaded.WareGroup = wareGroup Then
                        'unload
                        Form_Building.SelectedShip_WareUnloaded(loaded) 'update stages list
                        ' The form is told about each item before it leaves the Cargobay, while
                        ' the item still describes its stage.
                        storage.Cargobay.Remove(loaded.Key)
                        ' Sets an emptied Cargobay to Nothing and leaves the loop, because Nothing
                        ' marks a hold with no cargo.
                        If storage.Cargobay.Count = 0 Then
                            storage.Cargobay = Nothing
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
        RaiseEvent WareLoadChanged()
    End Sub

    ''' <summary>
    ''' Empties every hold's Cargobay, reporting each item to the form first, as WareUnload does for
    ''' one ware.
    ''' </summary>
    Public Sub WareUnloadAll()
        '28-DEC-2018
        If Me.mStorages IsNot Nothing Then
            For Each storage As xr_ship_storage In Me.mStorages
                If storage.Cargobay Is Nothing Then Continue For
                For Each loaded As xr_ship_storage.xr_ship_storage_ware In storage.Cargobay
                    Form_Building.SelectedShip_WareUnloaded(loaded)
                    storage.Cargobay.Remove(loaded.Key)
                    If storage.Cargobay.Count = 0 Then
                        storage.Cargobay = Nothing
                        Exit For
                    End If
                Next
            Next
        End If
        RaiseEvent WareLoadChanged()
    End Sub

End Class
