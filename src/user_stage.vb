''' <summary>
''' Models one stage of a station's build sequence: it holds the fabrics, storages and modules made
''' from its components, tracks whether the stage is used, built or existing, and caches production
''' figures. AddComponent sorts each component into one of three collections keyed by connection,
''' and it subscribes fabrics so that any state change reruns Initialize. Initialize computes the
''' cycle time, products and primary and secondary resources twice, once for producing fabrics only
''' and once for all fabrics, and then asks the parent sequence to recompute. BuildResources,
''' Upgrades and Components find the matching stage in the station data by sequence id and stage
''' index, merge entries by id, and can sort them by localized name. The cycle time must be computed
''' before products and resources, because both read the stored time.
''' </summary>
Public Class user_stage

#Region "Private Members"

    ''' <summary>
    ''' Stage number within the sequence. Name shows it, and the station data is indexed with
    ''' xrStation(Sequence.Id)(Index).
    ''' </summary>
    Private mIndex As Integer
    ''' <summary>
    ''' Setting Used to False through the property also clears mBuilded.
    ''' </summary>
    Private mUsed As Boolean
    ''' <summary>
    ''' Parent sequence. Storage creation, Initialize and the station lookups read it, so it must be
    ''' set before those run.
    ''' </summary>
    Private mSequence As user_sequence
    ''' <summary>
    ''' Set by CheckShipyard so that shipyard detection runs once per stage instance.
    ''' MemberwiseClone copies it into clones.
    ''' </summary>
    Private mShipInitialized As Boolean

    ''' <summary>
    ''' Cycle length over producing fabrics only. mProductionTimeAll below holds the same figure
    ''' computed over every fabric, whatever its state.
    ''' </summary>
    Private mProductionTime As Integer
    ''' <summary>
    ''' Results of Calculate_Products and Calculate_Resources, keyed by ware id. They stay Nothing
    ''' when no fabric contributes an entry, and they are Nothing until the first Initialize.
    ''' </summary>
    Private mProducts As Collection
    Private mPrimary As Collection
    Private mSecondary As Collection

    Private mProductionTimeAll As Integer
    Private mProductsAll As Collection
    Private mPrimaryAll As Collection
    Private mSecondaryAll As Collection

    ''' <summary>
    ''' Setting Exists to True also forces mBuilded to True. Setting it to False leaves mBuilded as
    ''' it was.
    ''' </summary>
    Private mExists As Boolean
    Private mBuilded As Boolean

    ''' <summary>
    ''' These collections are keyed by connection and stay Nothing until the first component of that
    ''' kind is added. HasFabric and HasStorage test only for Nothing.
    ''' </summary>
    Private mFabrics As Collection
    Private mStorages As Collection
    Private mModules As Collection

#End Region

#Region "Declarations"

    ''' <summary>
    ''' The setter replaces the collection as it stands. In this class only AddComponent attaches
    ''' the StateChanged handler, so fabrics placed here that way are not wired to Initialize.
    ''' </summary>
    Public Property Fabrics() As Collection
        Set(ByVal Value As Collection)
            mFabrics = Value
        End Set
        Get
            Return mFabrics
        End Get
    End Property

    Public Property Storages() As Collection
        Set(ByVal Value As Collection)
            mStorages = Value
        End Set
        Get
            Return mStorages
        End Get
    End Property

    Public Property Modules() As Collection
        Set(ByVal Value As Collection)
            mModules = Value
        End Set
        Get
            Return mModules
        End Get
    End Property


    ''' <summary>
    ''' Linear, case-insensitive match: both sides go through LCase, so "Con_A" finds "con_a".
    ''' Returns Nothing when there are no modules or no match. Fabric and Storage below work the
    ''' same way.
    ''' </summary>
    Function GetModule(ByVal connection As String) As user_module
        If mModules IsNot Nothing Then
            For Each [module] As user_module In mModules
                If LCase([module].Connection) = LCase(connection) Then
                    Return [module]
                End If
            Next
        End If
        Return Nothing
    End Function

    Function Fabric(ByVal Connection As String) As user_fabric
        If HasFabric() Then
            For Each xrFabric As user_fabric In mFabrics
                If LCase(xrFabric.Connection) = LCase(Connection) Then
                    Return xrFabric
                End If
            Next
        End If

        Return Nothing
    End Function

    Function Storage(ByVal Connection As String) As user_storage
        If HasStorage() Then
            For Each xrStorage As user_storage In mStorages
                If LCase(xrStorage.Connection) = LCase(Connection) Then
                    Return xrStorage
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Dispatches on ComponentClass. "production" and "buildmodule" become fabrics, "storage"
    ''' becomes a storage, and "destructible" with positive Efficiency becomes a module. Every other
    ''' component is ignored and returns Nothing. A second component with an already used connection
    ''' key makes Collection.Add throw.
    ''' </summary>
    Public Function AddComponent(ByVal xrComponent As xr_component) As Object
        Select Case xrComponent.ComponentClass
            Case "production", "buildmodule"
                Dim xrFabric As New user_fabric
                With xrFabric
                    .Component = xrComponent
                    ' New fabrics always start in the Producing state, so they count toward the
                    ' producing-only figures at once.
                    .State = user_fabric.ProductionState.Producing
                    .Hull = xrComponent.Hull
                End With
                If mFabrics Is Nothing Then mFabrics = New Collection
                mFabrics.Add(xrFabric, xrFabric.Connection)
                ' The handler is attached only after State has been assigned above, so that
                ' initial assignment cannot reach Fabric_StateChanged.
                AddHandler xrFabric.StateChanged, AddressOf Fabric_StateChanged
                Return xrFabric
            Case "storage"
                Dim xrStorage As New user_storage
                With xrStorage
                    .Component = xrComponent
                    ' The storage reads mSequence.Id here, so a stage without a sequence cannot
                    ' accept storage components.
                    .SequenceId = mSequence.Id
                    .StageIndex = mIndex
                    .Wrecked = False
                    If mStorages Is Nothing Then mStorages = New Collection
                    mStorages.Add(xrStorage, xrStorage.Connection)
                End With
                Return xrStorage
            Case Else
                ' Destructibles with an Efficiency of 0 or less create nothing and fall through to
                ' return Nothing.
                If (xrComponent.ComponentClass = "destructible") And (xrComponent.Efficiency > 0) Then
                    Dim xrModule As New user_module
                    With xrModule
                        .Component = xrComponent
                        .Wrecked = False
                    End With
                    If mModules Is Nothing Then mModules = New Collection
                    mModules.Add(xrModule, xrModule.Connection)
                    Return xrModule
                End If
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Any fabric state change reruns Initialize with its default, so the parent sequence is
    ''' recomputed as well.
    ''' </summary>
    Private Sub Fabric_StateChanged()
        Initialize()
    End Sub

    ''' <summary>
    ''' MemberwiseClone is a shallow copy. The clone shares the sequence and the cached product and
    ''' resource collections with this stage, and only the three component collections are rebuilt.
    ''' </summary>
    Function Clone() As user_stage
        Dim xrStage As user_stage = Me.MemberwiseClone
        Dim xrFabric As user_fabric
        Dim xrStorage As user_storage
        Dim xrModule As user_module

        ' Clearing is required: the shallow copy still points at this stage's collections, so
        ' without it the clone would add fabrics into the original's collection.
        xrStage.Fabrics = Nothing
        If mFabrics IsNot Nothing Then
            For Each xrFabric In mFabrics
                If IsNothing(xrStage.Fabrics) Then xrStage.Fabrics = New Collection
                ' Re-adding through the clone's own AddComponent subscribes the new fabric to the
                ' clone, not to this stage. The state and hull are then copied over the defaults
                ' AddComponent set.
                Dim buffer As user_fabric = xrStage.AddComponent(xrFabric.Component)

                If Not IsNothing(buffer) Then
                    buffer.State = xrFabric.State
                    buffer.Hull = xrFabric.Hull
                End If
            Next
        End If

        xrStage.Storages = Nothing
        If mStorages IsNot Nothing Then
            For Each xrStorage In mStorages
                If IsNothing(xrStage.Storages) Then xrStage.Storages = New Collection
                ' Storages and modules are copied with their own Clone and added directly, so
                ' their SequenceId and StageIndex are not reassigned here.
                Dim buffer As user_storage = xrStorage.Clone

                If Not IsNothing(buffer) Then
                    xrStage.Storages.Add(buffer, buffer.Connection)
                End If
            Next
        End If

        xrStage.Modules = Nothing
        If mModules IsNot Nothing Then
            For Each xrModule In mModules
                If xrStage.mModules Is Nothing Then xrStage.mModules = New Collection
                Dim buffer As user_module = xrModule.Clone

                xrStage.Modules.Add(buffer, buffer.Connection)
            Next
        End If



        Return xrStage
    End Function
#End Region

#Region "Production Methods"

    ''' <summary>
    ''' Producing-only figures are computed first and all-fabric figures second. Passing False
    ''' recomputes only this stage and skips Sequence.Initialize.
    ''' </summary>
    Public Sub Initialize(Optional ByVal InitializeParent As Boolean = True)
        InitializeProduction(True)
        InitializeProduction(False)

        If mSequence IsNot Nothing And InitializeParent = True Then
            Sequence.Initialize(True)
        End If
    End Sub

#End Region

#Region "Infobox Methods"

    ''' <summary>
    ''' Every collection starts as Nothing, so the Has* checks return False until components are
    ''' added. mIndex keeps its default of 0.
    ''' </summary>
    Public Sub New()
        mShipInitialized = False
        mExists = False
        mBuilded = False

        mUsed = False
        mSequence = Nothing

        mFabrics = Nothing
        mStorages = Nothing
        mModules = Nothing
    End Sub

    Property Index() As Integer
        Set(ByVal Value As Integer)
            mIndex = Value
        End Set
        Get
            Return mIndex
        End Get
    End Property

    ''' <summary>
    ''' The localized text looked up by the key must contain "%%1", which is replaced by the index.
    ''' Without localization the bare number is returned, so index 3 gives "3".
    ''' </summary>
    ReadOnly Property Name() As String
        Get
            If xr.Localize IsNot Nothing Then
                Return Replace(xr.Localize.Text("[5,17]"), "%%1", mIndex)
            Else
                Return CStr(mIndex)
            End If
        End Get
    End Property

    Public Property Used() As Boolean
        Set(ByVal Value As Boolean)
            ' Only a real change acts. Clearing Used writes mBuilded directly, which bypasses the
            ' Builded setter, so the sequence is initialized once here rather than twice. The
            ' station is then marked as changed.
            If mUsed <> Value Then
                mUsed = Value

                If mUsed = False Then mBuilded = False
                If mSequence IsNot Nothing Then
                    mSequence.Initialize()
                    If mSequence.Station IsNot Nothing Then mSequence.Station.HasChanged = True
                End If
            End If
        End Set
        Get
            Return mUsed
        End Get
    End Property

    Public Property Sequence() As user_sequence
        Set(ByVal Value As user_sequence)
            mSequence = Value
        End Set
        Get
            Return mSequence
        End Get
    End Property


    Public Property Exists() As Boolean
        Set(ByVal Value As Boolean)
            mExists = Value
            If mExists = True Then mBuilded = True
        End Set
        Get
            Return mExists
        End Get
    End Property

    ''' <summary>
    ''' Unlike Used, this setter always reinitializes the sequence, even when the value does not
    ''' change.
    ''' </summary>
    Public Property Builded() As Boolean
        Set(ByVal Value As Boolean)
            mBuilded = Value
            If mSequence IsNot Nothing Then
                mSequence.Initialize()
            End If
        End Set
        Get
            Return mBuilded
        End Get
    End Property

    ''' <summary>
    ''' Sequence and Sequence.Station must be set, because both are read without a check. Returns
    ''' Nothing when the station is not found or every amount is 0. Amounts for the same ware id are
    ''' summed into new user_resource objects, so the source buffers are not modified. For example,
    ''' two components that each need 5 of ware A and 3 of ware B give A = 10 and B = 3.
    ''' </summary>
    Public Function BuildResources(Optional ByVal Sorted As Boolean = True) As Collection
        Dim xrList As Collection = Nothing
        Dim xrResource As user_resource = Nothing

        Dim xrStation As xr_station = user.Station_GetById(Sequence.Station.Id)
        If xrStation Is Nothing Then Return Nothing

        Dim xrStage As xr_stage = xrStation(Sequence.Id)(Index)
        Dim bolAdded As Boolean = False

        For Each xrComponent As xr_component In xrStage.Components
            Dim buffer As Collection = user.Component_BuildResources(Sequence.Station, xrComponent)

            If buffer IsNot Nothing Then
                For Each xrResourceSingle As user_resource In buffer
                    If xrResourceSingle.Amount <> 0 Then
                        ' When a match is found, the search loop leaves xrResource on the matching
                        ' entry, and the Else branch below adds to that entry.
                        bolAdded = False
                        If xrList IsNot Nothing Then
                            For Each xrResource In xrList
                                If xrResourceSingle.Ware.Id = xrResource.Ware.Id Then
                                    bolAdded = True
                                    Exit For
                                End If
                            Next
                        End If

                        If bolAdded = False Then
                            xrResource = New user_resource
                            xrResource.Amount = xrResourceSingle.Amount
                            xrResource.Ware = xrResourceSingle.Ware
                            If xrList Is Nothing Then xrList = New Collection
                            xrList.Add(xrResource, xrResource.Ware.Id)
                        Else
                            xrResource.Amount += xrResourceSingle.Amount
                        End If
                    End If
                Next
            End If
        Next

        ' The list is rebuilt in SortedList key order, so it comes out in display order. It is
        ' still keyed by ware id, so lookups by id keep working. Equal names fall back to
        ' comparing the suffix as text, so "_10" comes before "_2".
        If (Sorted = True) And (xrList IsNot Nothing) Then
            Dim iIndex As Integer = 0
            Dim xrSorted As New SortedList(Of String, user_resource)
            For Each xrResource In xrList
                ' The sort key is the localized ware name with an index suffix, so two wares
                ' with the same displayed name can both be sorted.
                xrSorted.Add(xr.Get_Lang(xrResource.Ware.Name) & "_" & iIndex, xrResource)
                iIndex += 1
            Next

            xrList = New Collection
            For Each xrEntry As KeyValuePair(Of String, user_resource) In xrSorted
                xrList.Add(xrEntry.Value, xrEntry.Value.Ware.Id)
            Next
        End If

        Return xrList
    End Function

    ''' <summary>
    ''' Works the same way as BuildResources, but takes per-component amounts from
    ''' user.Component_Upgrades: zero amounts are skipped, amounts are summed per ware id, and the
    ''' list is optionally sorted.
    ''' </summary>
    Public Function Upgrades(Optional ByVal Sorted As Boolean = True) As Collection
        Dim xrList As Collection = Nothing
        Dim xrResource As user_resource = Nothing

        Dim xrStation As xr_station = user.Station_GetById(Sequence.Station.Id)
        If xrStation Is Nothing Then Return Nothing

        Dim xrStage As xr_stage = xrStation(Sequence.Id)(Index)
        Dim bolAdded As Boolean = False

        For Each xrComponent As xr_component In xrStage.Components
            Dim buffer As Collection = user.Component_Upgrades(Sequence.Station, xrComponent)

            If buffer IsNot Nothing Then
                For Each xrResourceSingle As user_resource In buffer
                    If xrResourceSingle.Amount <> 0 Then
                        bolAdded = False
                        If xrList IsNot Nothing Then
                            For Each xrResource In xrList
                                If xrResourceSingle.Ware.Id = xrResource.Ware.Id Then
                                    bolAdded = True
                                    Exit For
                                End If
                            Next
                        End If

                        If bolAdded = False Then
                            xrResource = New user_resource
                            xrResource.Amount = xrResourceSingle.Amount
                            xrResource.Ware = xrResourceSingle.Ware
                            If xrList Is Nothing Then xrList = New Collection
                            xrList.Add(xrResource, xrResource.Ware.Id)
                        Else
                            xrResource.Amount += xrResourceSingle.Amount
                        End If
                    End If
                Next
            End If
        Next

        If (Sorted = True) And (xrList IsNot Nothing) Then
            Dim iIndex As Integer = 0
            Dim xrSorted As New SortedList(Of String, user_resource)
            For Each xrResource In xrList
                xrSorted.Add(xr.Get_Lang(xrResource.Ware.Name) & "_" & iIndex, xrResource)
                iIndex += 1
            Next

            xrList = New Collection
            For Each xrEntry As KeyValuePair(Of String, user_resource) In xrSorted
                xrList.Add(xrEntry.Value, xrEntry.Value.Ware.Id)
            Next
        End If

        Return xrList
    End Function

    ''' <summary>
    ''' Only components whose Name contains "{" are listed. They are grouped by component id, and
    ''' Amount counts how many times each occurs. For example, three such components, two of them
    ''' with id X, give X = 2 and one other entry with 1. Returns Nothing when none qualify or the
    ''' station is not found.
    ''' </summary>
    Public Function Components(Optional ByVal Sorted As Boolean = True) As Collection
        Dim xrList As Collection = Nothing
        Dim xrSingle As user_component = Nothing

        Dim xrStation As xr_station = user.Station_GetById(Sequence.Station.Id)
        If xrStation Is Nothing Then Return Nothing

        Dim xrStage As xr_stage = xrStation(Sequence.Id)(mIndex)
        ' Despite its prefix, this is a Boolean flag meaning "already in the list".
        Dim iAdded As Boolean = False

        For Each xrComponent As xr_component In xrStage.Components
            If InStr(xrComponent.Name, "{") <> 0 Then
                iAdded = False
                If xrList IsNot Nothing Then
                    For Each xrSingle In xrList
                        If xrComponent.Id = xrSingle.Component.Id Then
                            iAdded = True
                            Exit For
                        End If
                    Next
                End If

                If iAdded = False Then
                    xrSingle = New user_component
                    xrSingle.Amount = 1
                    xrSingle.Component = xrComponent
                    If xrList Is Nothing Then xrList = New Collection
                    xrList.Add(xrSingle, xrSingle.Component.Id)
                Else
                    ' xrSingle still points at the entry the search loop stopped on, so this
                    ' increments that existing count.
                    xrSingle.Amount += 1
                End If
            End If
        Next

        If (Sorted = True) And (xrList IsNot Nothing) Then
            Dim iIndex As Integer = 0
            Dim xrSorted As New SortedList(Of String, user_component)
            For Each xrSingle In xrList
                ' The index suffix keeps the sort keys unique when two components share a
                ' localized name. BuildResources and Upgrades use the same suffix.
                xrSorted.Add(xr.Get_Lang(xrSingle.Component.Name) & "_" & iIndex, xrSingle)
                iIndex += 1
            Next

            xrList = New Collection
            For Each xrEntry As KeyValuePair(Of String, user_component) In xrSorted
                xrList.Add(xrEntry.Value, xrEntry.Value.Component.Id)
            Next
        End If

        Return xrList
    End Function

    ''' <summary>
    ''' Returns the first component in the stage whose Id matches. The isFound flag is needed
    ''' because xrComponent is declared outside the loop: after a full pass with no match it still
    ''' holds the last element, not Nothing.
    ''' </summary>
    Public Function GetComponents(ByVal componentId As String) As xr_component
        Dim xrComponent As xr_component = Nothing
        Dim xrStation As xr_station = user.Station_GetById(Sequence.Station.Id)

        If xrStation Is Nothing Then Return Nothing
        Dim xrStage As xr_stage = xrStation(Sequence.Id)(mIndex)

        Dim isFound As Boolean = False
        For Each xrComponent In xrStage.Components
            If xrComponent.Id = componentId Then
                isFound = True
                Exit For
            End If
        Next

        If isFound = True Then
            Return xrComponent
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Only components that Components lists are checked, meaning those whose name contains "{".
    ''' The list is rebuilt and sorted on every call.
    ''' </summary>
    Public Function HasRadar() As Boolean
        Dim xrComponents As Collection = Components()

        If xrComponents IsNot Nothing Then
            For Each xrComponent As user_component In xrComponents
                If xrComponent.Component.ComponentClass = "radar" Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Reports only that the collection exists; an empty collection set through Fabrics still
    ''' counts as True.
    ''' </summary>
    Public Function HasFabric() As Boolean
        If mFabrics IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Any state other than Producing counts as stopped. HasOffFabrics below matches only the
    ''' Stopping state.
    ''' </summary>
    Public Function HasStoppedFabrics() As Boolean
        If mFabrics IsNot Nothing Then
            For Each xrFabric As user_fabric In mFabrics
                If xrFabric.State <> user_fabric.ProductionState.Producing Then Return True
            Next
        End If
        Return False
    End Function

    Public Function HasOffFabrics() As Boolean
        If mFabrics IsNot Nothing Then
            For Each xrFabric As user_fabric In mFabrics
                If xrFabric.State = user_fabric.ProductionState.Stopping Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' An unused stage never reports working fabrics, whatever state its fabrics are in.
    ''' </summary>
    Public Function HasWorkedFabrics() As Boolean
        If mUsed = False Then Return False

        If mFabrics IsNot Nothing Then
            For Each xrFabric As user_fabric In mFabrics
                If xrFabric.State = user_fabric.ProductionState.Producing Then Return True
            Next
        End If
        Return False
    End Function

    Public Function HasStorage() As Boolean
        If mStorages IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A storage counts as filled as soon as its Wares collection exists, even if that collection
    ''' is empty.
    ''' </summary>
    Public Function HasFilledStorages() As Boolean
        If HasStorage() Then
            For Each xrStorage As user_storage In mStorages
                If xrStorage.Wares IsNot Nothing Then Return True
            Next
        End If
        Return False
    End Function

#End Region

#Region "Resource Methods"
    ''' <summary>
    ''' Returns the value cached by the last Initialize: 0 before the first run or when no fabric
    ''' was counted. Products, Primary and Secondary below return their cached collections in the
    ''' same way.
    ''' </summary>
    Public ReadOnly Property ProductionTime(Optional ByVal OnlyProducingFabrics As Boolean = True) As Integer
        Get
            If OnlyProducingFabrics = True Then
                Return mProductionTime
            Else
                Return mProductionTimeAll
            End If
        End Get
    End Property

    Public ReadOnly Property Products(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            If OnlyProducingFabrics = True Then
                Return mProducts
            Else
                Return mProductsAll
            End If
        End Get
    End Property

    Public ReadOnly Property Primary(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            If OnlyProducingFabrics = True Then
                Return mPrimary
            Else
                Return mPrimaryAll
            End If
        End Get
    End Property

    Public ReadOnly Property Secondary(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            If OnlyProducingFabrics = True Then
                Return mSecondary
            Else
                Return mSecondaryAll
            End If
        End Get
    End Property

    ''' <summary>
    ''' The order matters: the cycle time is stored first because Calculate_Products and
    ''' Calculate_Resources read it through ProductionTime. With no fabrics, nothing is recomputed
    ''' and the earlier cached values remain.
    ''' </summary>
    Private Sub InitializeProduction(Optional ByVal OnlyProducingFabrics As Boolean = True)
        If mFabrics IsNot Nothing Then
            Calculate_ProductionTime(OnlyProducingFabrics)
            Calculate_Products(OnlyProducingFabrics)
            Calculate_Resources(user.ResourceType.Primary, OnlyProducingFabrics)
            Calculate_Resources(user.ResourceType.Secondary, OnlyProducingFabrics)

            If Not mShipInitialized Then CheckShipyard()
        End If
    End Sub

    ''' <summary>
    ''' A fabric's time is its single production's time, or the sum over all its productions.
    ''' Buildmodule fabrics are skipped. The loop grows the running time to the least common
    ''' multiple. For example, 60 then 90: m = 1 gives 60/90, m = 2 gives 120/90, m = 3 gives 180/90
    ''' = 2, so the time becomes 180. Adding 40 then gives 360.
    ''' </summary>
    Private Sub Calculate_ProductionTime(Optional ByVal OnlyProducingFabrics As Boolean = True)
        Dim iTime As Integer = 0
        Dim bolFirst As Boolean = False

        For Each xrFabric As user_fabric In mFabrics
            Dim temp As Integer
            If (OnlyProducingFabrics And (Not (xrFabric.State = user_fabric.ProductionState.Producing))) Then Continue For
            If xrFabric.Type = "buildmodule" Then Continue For

            ' Collection indexes start at 1, so this is the only production.
            If xrFabric.Component.Productions.Count = 1 Then
                temp = xrFabric.Component.Productions(1).Time()
            Else
                temp = 0
                For Each xrProduction As xr_ware_production In xrFabric.Component.Productions
                    temp += xrProduction.Time
                Next
            End If

            If bolFirst = False Then
                iTime = temp
                bolFirst = True
            Else
                Dim iMultiply As Integer = 0
                Dim sngTest As Single = 0

                Do
                    iMultiply += 1
                    ' The result is exact only when iTime * iMultiply divides evenly by temp. That
                    ' is the stop condition of the loop.
                    sngTest = iTime * iMultiply / temp
                Loop While CInt(sngTest) <> sngTest

                iTime *= iMultiply
            End If
        Next

        If OnlyProducingFabrics = True Then
            mProductionTime = iTime
        Else
            mProductionTimeAll = iTime
        End If
    End Sub

    ''' <summary>
    ''' Each product's amount is scaled from its own time to the stage cycle and summed per ware id.
    ''' Every entry gets Time set to the cycle and Effect set to 1. The result is Nothing when no
    ''' fabric is counted.
    ''' </summary>
    Private Sub Calculate_Products(Optional ByVal OnlyProducingFabrics As Boolean = True)
        Dim xrProduct As user_product = Nothing
        Dim iAmount As Integer = 0

        Dim xrList As Collection = Nothing
        Dim iTime As Integer = Me.ProductionTime(OnlyProducingFabrics)

        For Each xrFabric As user_fabric In mFabrics
            If (OnlyProducingFabrics And (Not (xrFabric.State = user_fabric.ProductionState.Producing))) Then Continue For
            If xrFabric.Type = "buildmodule" Then Continue For

            Dim xrProducts As Collection = user.Component_Products(Me.Sequence.Station, xrFabric.Component)

            For Each xrProductSingle As user_product In xrProducts
                Dim bolAdded As Boolean = False

                If xrList IsNot Nothing Then
                    For Each xrProduct In xrList
                        If xrProductSingle.Ware.Id = xrProduct.Ware.Id Then
                            bolAdded = True
                            Exit For
                        End If
                    Next
                End If

                ' Scaling example: 10 units per 60 s over a 180 s cycle gives 10 * 3 = 30. CInt
                ' rounds halves to even, so 2.5 becomes 2.
                iAmount = CInt(xrProductSingle.Amount * (iTime / xrProductSingle.Time))

                If bolAdded = False Then
                    xrProduct = New user_product
                    xrProduct.Effect = 1
                    xrProduct.Time = iTime
                    xrProduct.Amount = iAmount
                    xrProduct.Ware = xrProductSingle.Ware
                    If xrList Is Nothing Then xrList = New Collection
                    xrList.Add(xrProduct, xrProduct.Ware.Id)
                Else
                    xrProduct.Amount += iAmount
                End If
            Next
        Next

        If OnlyProducingFabrics = True Then
            mProducts = xrList
        Else
            mProductsAll = xrList
        End If
    End Sub

    ''' <summary>
    ''' For every product of every counted fabric, the ware's Primary or Secondary inputs are scaled
    ''' to the cycle the same way as products. They are then negated, so consumption is negative,
    ''' and summed per input ware id. For example, an input of 20 for a 60 s product over a 180 s
    ''' cycle gives -60.
    ''' </summary>
    Private Sub Calculate_Resources(ByVal ResourcesType As user.ResourceType, Optional ByVal OnlyProducingFabrics As Boolean = True)
        Dim xrList As Collection = Nothing
        Dim xrProduct As user_product = Nothing
        Dim iAmount As Integer = 0

        Dim iTime As Integer = Me.ProductionTime(OnlyProducingFabrics)

        For Each xrFabric As user_fabric In mFabrics
            If (OnlyProducingFabrics And (Not (xrFabric.State = user_fabric.ProductionState.Producing))) Then Continue For
            If xrFabric.Type = "buildmodule" Then Continue For

            Dim xrComponentProducts As Collection = user.Component_Products(Me.Sequence.Station, xrFabric.Component)
            For Each xrComponentProduct As user_product In xrComponentProducts
                Dim xrResources As Collection = Nothing

                If ResourcesType = user.ResourceType.Primary Then
                    xrResources = xrComponentProduct.Ware.Primary
                ElseIf ResourcesType = user.ResourceType.Secondary Then
                    xrResources = xrComponentProduct.Ware.Secondary
                End If

                For Each xrResourceWare As xr_ware_resource In xrResources
                    Dim xrStation As xr_station = Nothing
                    If Me.Sequence IsNot Nothing Then xrStation = user.Station_GetById(Me.Sequence.Station.Id)

                    Dim bolAdded As Boolean = False

                    If xrList IsNot Nothing Then
                        For Each xrProduct In xrList
                            ' xrResourceWare.Ware holds the input's ware id, which is compared
                            ' against the id of each entry already in the list.
                            If xrProduct.Ware.Id = xrResourceWare.Ware Then
                                bolAdded = True
                                Exit For
                            End If
                        Next
                    End If

                    iAmount = CInt(xrResourceWare.Amount * (iTime / xrComponentProduct.Time))

                    iAmount = iAmount * -1

                    If bolAdded = False Then
                        xrProduct = New user_product
                        With xrProduct
                            .Time = iTime
                            .Amount = iAmount
                            .Effect = 1
                            ' The entry's Ware is the input ware's production chosen by the
                            ' product's Method. When that production has no Id, the id and name
                            ' are copied from xr.Wares, so the collection key and later matches by
                            ' id still work.
                            .Ware = DirectCast(xr.Wares(xrResourceWare.Ware).Productions(xrComponentProduct.Ware.Method), xr_ware_production)
                            If xrProduct.Ware.Id = Nothing Then
                                xrProduct.Ware.Id = xrResourceWare.Ware
                                xrProduct.Ware.Name = xr.Wares(xrResourceWare.Ware).Name
                            End If
                        End With
                        If xrList Is Nothing Then xrList = New Collection
                        xrList.Add(xrProduct, xrProduct.Ware.Id)
                    Else
                        xrProduct.Amount += iAmount
                    End If
                Next
            Next
        Next

        If OnlyProducingFabrics = True Then
            Select Case ResourcesType
                Case user.ResourceType.Primary
                    mPrimary = xrList
                Case user.ResourceType.Secondary
                    mSecondary = xrList
            End Select
        Else
            Select Case ResourcesType
                Case user.ResourceType.Primary
                    mPrimaryAll = xrList
                Case user.ResourceType.Secondary
                    mSecondaryAll = xrList
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Scans every production of every fabric, whatever the fabric's state. Any ware in the Ship
    ''' group marks the station as a shipyard. A missing station type becomes "shipyard.small", and
    ''' any ship id containing "_xl_" forces "shipyard.big". An existing type other than Nothing is
    ''' otherwise kept.
    ''' </summary>
    Private Sub CheckShipyard()
        Dim bolShipyard As Boolean = False
        Dim strShipyardType As String

        strShipyardType = Me.Sequence.Station.StationType
        For Each xrFabric As user_fabric In mFabrics
            If xrFabric.Component.Productions IsNot Nothing Then
                For Each xrProduction As xr_ware_production In xrFabric.Component.Productions
                    Dim xrWare As xr_ware = xr.Wares(xrProduction.Id)

                    If xrWare.Group = xr_ware.WareTypes.Ship Then
                        If strShipyardType Is Nothing Then strShipyardType = "shipyard.small"
                        If InStr(xrWare.Id, "_xl_") <> 0 Then strShipyardType = "shipyard.big"

                        bolShipyard = True
                    End If
                Next
            End If
        Next

        ' IsShipyard is only ever raised here, never reset.
        If bolShipyard Then Me.Sequence.Station.IsShipyard = True
        ' Written back unconditionally. When no ship ware was found, this is the same value read
        ' at the start.
        Me.Sequence.Station.StationType = strShipyardType

        ' Marking the check done stops later calls to InitializeProduction from repeating it.
        mShipInitialized = True
    End Sub
#End Region

End Class
