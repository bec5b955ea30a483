' Models one sequence of a station as a collection of user_stage objects and totals what those
' stages need and produce. Each query walks the stage collection and merges the per-stage lists
' into one entry per ware or component Id, summing the amounts, and can sort the result by
' localized name. Production figures are cached. Initialize runs InitializeProduction once with
' OnlyProducingFabrics True and once with False. Each pass finds a common cycle time as the least
' common multiple of the stage times, then rescales every stage's products and primary and
' secondary resources to that cycle. ProductionTime, Products, Primary and Secondary only return
' these caches, and the *_ForExistsStages and *_ForNewStages properties read the cached cycle
' time, so Initialize must run again after stages change.
Imports System.Math

Public Class user_sequence


    ' *** PROPERTIES ***
    ' ************************************************************************************************
    Private mId As String                       ' Id
    ''' <summary>
    ''' Name uses Id as the index into the station lookup result, and HasUsedStages compares it
    ''' case-insensitively with "A".
    ''' </summary>
    Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property


    ' ************************************************************************************************
    ' Name
    Public ReadOnly Property Name() As String
        Get
            ' Name is not stored. Each read calls user.Station_GetById with the parent station's
            ' Id and indexes the result by this sequence's Id, so Station must be set first or
            ' mStation.Id throws NullReferenceException.
            Return user.Station_GetById(mStation.Id)(mId).Name
        End Get

    End Property


    ' ************************************************************************************************
    Private mStages As New Collection           ' Collection of stages
    ''' <summary>
    ''' Holds user_stage objects, and Clone keys them by stage Index. The query methods check for
    ''' Nothing and then report False or return Nothing, but Clone iterates the collection without a
    ''' check and expects it to be non-null.
    ''' </summary>
    Public Property Stages() As Collection
        Get
            Return mStages
        End Get
        Set(ByVal value As Collection)
            mStages = value
        End Set
    End Property
    ''' <summary>
    ''' Finds a stage by its own Index property, not by its position or key in the Collection, using
    ''' a linear scan. Returns Nothing when no stage matches or the collection is Nothing; for
    ''' example, with stages of Index 1, 2 and 5, Stages(3) gives Nothing.
    ''' </summary>
    Public ReadOnly Property Stages(ByVal Index As Integer) As user_stage
        Get
            Dim st As user_stage = Nothing

            If Not mStages Is Nothing Then
                For Each s As user_stage In mStages
                    If s.Index = Index Then st = s : Exit For
                Next
            End If

            ' Assigning to the property name sets the getter's return value. st is still Nothing
            ' when the loop found no match.
            Stages = st
        End Get
    End Property

    ''' <summary>
    ''' As the default property, seq(2) is the same as seq.Stages(2): it matches on stage Index, not
    ''' on a 1-based Collection position.
    ''' </summary>
    Default Public ReadOnly Property Stage(ByVal Index As Integer) As user_stage
        Get
            Return Stages(Index)
        End Get
    End Property


    ' ************************************************************************************************
    Private mStation As user_station = Nothing        ' Link to Parent Station
    ''' <summary>
    ''' Parent link. Name reads it, and Initialize uses it to pass recalculation on to the station.
    ''' </summary>
    Public Property Station() As user_station
        Get
            Return mStation
        End Get
        Set(ByVal value As user_station)
            mStation = value
        End Set
    End Property



    ' *** FUNCTIONS ***
    ' ************************************************************************************************
    ' Clones object
    Public Function Clone() As user_sequence

        ' MemberwiseClone copies fields shallowly, so at first the copy shares mStages, mStation
        ' and the cached production collections with the original. The stage collection is
        ' replaced next, but the station link and the cached lists stay shared until the copy runs
        ' Initialize.
        Clone = CType(MemberwiseClone(), user_sequence)

        ' Create new collection
        Clone.Stages = New Collection

        ' Each stage is cloned and re-pointed at the copy through its Sequence property, then
        ' added with its Index as the key. Two stages with the same Index would make
        ' Collection.Add throw ArgumentException.
        For Each st As user_stage In Stages
            Dim new_st As user_stage = st.Clone()
            new_st.Sequence = Clone
            Clone.Stages.Add(new_st, new_st.Index)
        Next


    End Function


    ' ************************************************************************************************
    ' Determine, if the Sequence has any NEW stage (new builded)
    Public Function HasNewStages() As Boolean

        ' Returns True only when some stage is Used but not Builded. And does not short-circuit,
        ' so both flags are read for every stage.
        If Not mStages Is Nothing Then
            For Each st As user_stage In mStages
                If st.Used And Not st.Builded Then Return True
            Next
        End If

        Return False
    End Function


    ' ************************************************************************************************
    ' Determines, whether the Sequence contains any used stage
    Public Function HasUsedStages() As Boolean

        ' A sequence whose Id is "A" in any case counts as used even when it has no stages or none
        ' of them is marked Used.
        If UCase(Id) = "A" Then Return True

        If Not mStages Is Nothing Then
            For Each st As user_stage In Stages
                If st.Used Then Return True
            Next
        End If

        Return False
    End Function


    ' ************************************************************************************************
    ' Determines, whether the Sequence contains any existing stage
    Public Function HasExistsStages() As Boolean
        ' Unlike HasUsedStages and HasRadar, this does not check Used, so an existing but unused
        ' stage still returns True.
        If Not mStages Is Nothing Then
            For Each st As user_stage In Stages
                If st.Exists Then Return True
            Next
        End If

        Return False
    End Function


    ' ************************************************************************************************
    ' Collection of Build resources
    Public Function BuildResources(Optional ByVal Sorted As Boolean = True, Optional ByVal NewStagesOnly As Boolean = False) As Collection

        ' Merges the build resources of every Used stage into one list with one entry per Ware.Id
        ' and the amounts summed. With NewStagesOnly True, stages that are already Builded are
        ' skipped; with False, Builded is ignored. Returns Nothing when there are no stages or no
        ' stage contributes a resource.
        If mStages Is Nothing Then Return Nothing

        Dim buidres As Collection = Nothing
        Dim resource As user_resource = Nothing
        Dim Found As Boolean = False

        For Each st As user_stage In mStages
            If st.Used AndAlso Not (NewStagesOnly And st.Builded) Then
                ' Each stage returns its list unsorted (False), and the merged list is sorted once
                ' at the end.
                Dim todelete As Collection = st.BuildResources(False)

                If Not todelete Is Nothing Then
                    ' del is untyped, so del.Ware and del.Amount are resolved late-bound at run
                    ' time.
                    For Each del In todelete
                        Found = False

                        If Not buidres Is Nothing Then
                            ' Linear search by Ware.Id. On a match, resource is left pointing at
                            ' that entry, and the Else branch below adds to it.
                            For Each resource In buidres
                                If del.Ware.Id = resource.Ware.Id Then Found = True : Exit For
                            Next
                        End If

                        If Not Found Then
                            ' A new user_resource is created instead of storing del, so the later
                            ' additions change only this merged entry and not the stage's own
                            ' list. For example, if stage 1 gives 5 of ware W and stage 2 gives 3,
                            ' the result has one entry W with Amount 8.
                            resource = New user_resource
                            resource.Amount = del.Amount
                            resource.Ware = del.Ware

                            If buidres Is Nothing Then buidres = New Collection
                            buidres.Add(resource, resource.Ware.Id)

                        Else
                            resource.Amount += del.Amount
                        End If

                    Next
                End If
            End If
        Next


        ' Sort
        If Sorted And Not buidres Is Nothing Then
            ' The sort key is the localized ware name from xr.Get_Lang, a tab, and the Ware.Id.
            ' Two wares with the same display name therefore still get distinct keys, and
            ' SortedList.Add does not throw.
            Dim sorted_tmp As New SortedList(Of String, user_resource)

            For Each resource In buidres
                sorted_tmp.Add(xr.Get_Lang(resource.Ware.Name) & vbTab & resource.Ware.Id, resource)
            Next

            ' The Collection is rebuilt in key order. Entries keep their Ware.Id keys, so callers
            ' can still look them up by Id.
            buidres = New Collection
            For Each kvp As KeyValuePair(Of String, user_resource) In sorted_tmp
                buidres.Add(kvp.Value, kvp.Value.Ware.Id)
            Next
        End If

        Return buidres

    End Function

    ' ************************************************************************************************
    ' Collection of Upgrades
    Public Function Upgrades(Optional ByVal Sorted As Boolean = True, Optional ByVal NewStagesOnly As Boolean = False) As Collection

        ' Uses the same merge as BuildResources over each stage's Upgrades list: only Used stages,
        ' Builded ones skipped when NewStagesOnly is True, amounts summed per Ware.Id, and Nothing
        ' when nothing is found.
        If mStages Is Nothing Then Return Nothing

        Dim ups As Collection = Nothing
        Dim resource As user_resource = Nothing
        Dim Found As Boolean = False

        For Each st As user_stage In mStages
            If st.Used AndAlso Not (NewStagesOnly And st.Builded) Then
                Dim todelete As Collection = st.Upgrades(False)

                If Not todelete Is Nothing Then
                    For Each del In todelete
                        Found = False

                        If Not ups Is Nothing Then
                            For Each resource In ups
                                If del.Ware.Id = resource.Ware.Id Then Found = True : Exit For
                            Next
                        End If

                        If Not Found Then
                            resource = New user_resource
                            resource.Amount = del.Amount
                            resource.Ware = del.Ware

                            If ups Is Nothing Then ups = New Collection
                            ups.Add(resource, resource.Ware.Id)

                        Else
                            resource.Amount += del.Amount
                        End If

                    Next
                End If
            End If
        Next


        ' Sort
        If Sorted And Not ups Is Nothing Then
            Dim sorted_tmp As New SortedList(Of String, user_resource)

            For Each resource In ups
                ' Uses the same name, tab and Id key as BuildResources, so wares with equal
                ' localized names do not collide.
                sorted_tmp.Add(xr.Get_Lang(resource.Ware.Name) & vbTab & resource.Ware.Id, resource)
            Next

            ups = New Collection
            For Each kvp As KeyValuePair(Of String, user_resource) In sorted_tmp
                ups.Add(kvp.Value, kvp.Value.Ware.Id)
            Next

        End If

        Return ups

    End Function


    ' ************************************************************************************************
    ' Collection of Components
    Public Function Components(Optional ByVal Sorted As Boolean = True, Optional ByVal NewStagesOnly As Boolean = False) As Collection

        ' Merges stage components keyed by Component.Id instead of Ware.Id, with the same Used and
        ' NewStagesOnly filter as BuildResources.
        If mStages Is Nothing Then Return Nothing

        Dim buidres As Collection = Nothing
        Dim resource As user_component = Nothing
        Dim Found As Boolean = False

        For Each st As user_stage In mStages
            If st.Used AndAlso Not (NewStagesOnly And st.Builded) Then
                Dim todelete As Collection = st.Components(False)

                If Not todelete Is Nothing Then
                    For Each del As user_component In todelete
                        Found = False

                        If Not buidres Is Nothing Then
                            For Each resource In buidres
                                If del.Component.Id = resource.Component.Id Then Found = True : Exit For
                            Next
                        End If

                        If Not Found Then
                            resource = New user_component
                            resource.Amount = del.Amount
                            resource.Component = del.Component

                            If buidres Is Nothing Then buidres = New Collection
                            buidres.Add(resource, resource.Component.Id)

                        Else
                            resource.Amount += del.Amount
                        End If

                    Next
                End If
            End If
        Next


        ' Sort
        If Sorted And Not buidres Is Nothing Then
            Dim sorted_tmp As New SortedList(Of String, user_component)
            ' The counter i makes every sort key unique whatever the names are. Entries with equal
            ' names are ordered by the text of the counter, so with more than ten entries
            ' "Name_10" sorts before "Name_2".
            Dim i As Integer = 0

            For Each resource In buidres
                sorted_tmp.Add(xr.Get_Lang(resource.Component.Name) & "_" & i, resource)
                i += 1
            Next

            buidres = New Collection
            For Each kvp As KeyValuePair(Of String, user_component) In sorted_tmp
                ' The sorted Collection is keyed by Component.Id again, so lookups by Id still
                ' work after sorting.
                buidres.Add(kvp.Value, kvp.Value.Component.Id)
            Next
        End If

        Return buidres

    End Function

    ' ************************************************************************************************
    ' Determine, if any Stage in this Sequence contains Radar
    Public Function HasRadar() As Boolean

        ' Only Used stages count here. HasFabric below checks every stage regardless of Used.
        If Not mStages Is Nothing Then
            For Each st As user_stage In Stages
                If st.Used And st.HasRadar Then Return True
            Next
        End If

        Return False
    End Function


    ' ************************************************************************************************
    ' Determine, if any Stage in this Sequence contains Fabric
    Public Function HasFabric() As Boolean

        If Not IsNothing(mStages) Then
            For Each st As user_stage In Stages
                If st.HasFabric Then Return True
            Next
        End If

        Return False
    End Function


    ' *** PRODUCTION ***
    Private mProductionTime As Integer
    ''' <summary>
    ''' Caches filled by InitializeProduction(True): the common cycle time and the merged product,
    ''' primary and secondary lists. They stay 0 or Nothing until Initialize runs.
    ''' </summary>
    Private mProducts As Collection
    Private mPrimary As Collection
    Private mSecondary As Collection

    ''' <summary>
    ''' The same caches for InitializeProduction(False). The public properties choose between the
    ''' two sets through their OnlyProducingFabrics argument.
    ''' </summary>
    Private mProductionTimeALL As Integer
    Private mProductsALL As Collection
    Private mPrimaryALL As Collection
    Private mSecondaryALL As Collection

    ' ************************************************************************************************
    ' Initialize Prodution params
    Public Sub Initialize(Optional ByVal InitializeParent As Boolean = True)
        ' Both variants are rebuilt on every call. Each pass computes and stores its own cycle
        ' time before it scales any amounts.
        InitializeProduction(True)
        InitializeProduction(False)

        ' Initialize Parent
        If Not mStation Is Nothing And InitializeParent = True Then
            ' The parent station is then told to recalculate. Passing False recalculates only this
            ' sequence and skips Station.Initialize.
            Station.Initialize()
        End If
    End Sub


    ' ************************************************************************************************
    ' Production acceleration from Equipment
    Public ReadOnly Property ProductionTime(Optional ByVal OnlyProducingFabrics As Boolean = True) As Integer
        Get
            ' Returns the cached cycle time. It is 0 before Initialize has run, or when no Used
            ' stage reported a positive time.
            If OnlyProducingFabrics Then
                Return mProductionTime
            Else
                Return mProductionTimeALL
            End If
        End Get
    End Property


    ' ************************************************************************************************
    ' Returns, collection of Outputed products
    Public ReadOnly Property Products(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            ' Returns the cached list from the last Initialize. It does not reflect later stage
            ' changes until Initialize runs again, and it is Nothing when no Used stage produced
            ' anything.
            If OnlyProducingFabrics Then
                Return mProducts
            Else
                Return mProductsALL
            End If
        End Get
    End Property


    ' ************************************************************************************************
    ' Returns collection of primary resources
    Public ReadOnly Property Primary(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            ' Cached like Products and filled by Calculate_Resources with ResourceType.Primary.
            If OnlyProducingFabrics Then
                Return mPrimary
            Else
                Return mPrimaryALL
            End If
        End Get
    End Property


    ' ************************************************************************************************
    ' Returns collection of secondary resources
    Public ReadOnly Property Secondary(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            ' Cached like Products and filled by Calculate_Resources with ResourceType.Secondary.
            If OnlyProducingFabrics Then
                Return mSecondary
            Else
                Return mSecondaryALL
            End If
        End Get
    End Property


    ' ************************************************************************************************
    ' Returns collection of products for EXISTS stage
    Public ReadOnly Property Products_ForExistsStages(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            ' Recomputed on every read from stages that are both Used and Exists, and returned
            ' unsorted. It relies on the cached ProductionTime, so Initialize must have run first.
            Dim result As Collection = Nothing
            Dim _prod As user_product = Nothing
            Dim _st As user_stage = Nothing
            Dim _amount_this_stage As Integer = 0
            ' Each stage product's Amount is rescaled from its own Time to this common cycle as
            ' Amount * (time / Time). For example, 10 units per 60 with a cycle of 180 gives 30.
            ' Assigning the Double to the Integer rounds to the nearest value, with halves going
            ' to the even number.
            Dim time As Integer = ProductionTime(OnlyProducingFabrics)


            If IsNothing(mStages) Then Return Nothing

            ' Per stage
            For Each _st In mStages
                If _st.Used AndAlso _st.Exists Then
                    If Not IsNothing(_st.Products(OnlyProducingFabrics)) Then
                        ' Per product
                        For Each prod_this_stage As user_product In _st.Products(OnlyProducingFabrics)
                            Dim _found As Boolean = False

                            ' Search existing
                            If Not IsNothing(result) Then
                                For Each _prod In result
                                    If prod_this_stage.Ware.Id = _prod.Ware.Id Then
                                        _found = True
                                        Exit For
                                    End If
                                Next
                            End If


                            ' Calculate amount and time
                            _amount_this_stage = prod_this_stage.Amount * (time / prod_this_stage.Time)


                            ' Add to list
                            If Not _found Then
                                ' New entries get Effect 1 and the common cycle time, so every
                                ' entry in the result shares one Time, and later amounts for the
                                ' same ware are simply added.
                                _prod = New user_product
                                _prod.Amount = _amount_this_stage
                                _prod.Effect = 1
                                _prod.Time = time
                                _prod.Ware = prod_this_stage.Ware

                                If IsNothing(result) Then result = New Collection
                                result.Add(_prod, _prod.Ware.Id)

                            Else
                                _prod.Amount += _amount_this_stage
                            End If

                        Next
                    End If
                End If
            Next

            Return result

        End Get
    End Property


    ' ************************************************************************************************
    ' Returns collection of products for NEW stage
    Public ReadOnly Property Products_ForNewStages(Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            ' Mirrors Products_ForExistsStages, filtered to Used stages that do not Exist yet. It
            ' also reads the cached cycle time and returns an unsorted list, or Nothing.
            Dim result As Collection = Nothing
            Dim _prod As user_product = Nothing
            Dim _st As user_stage = Nothing
            Dim _amount_this_stage As Integer = 0
            Dim time As Integer = ProductionTime(OnlyProducingFabrics)

            If IsNothing(mStages) Then Return Nothing

            ' Per stage
            For Each _st In mStages
                If _st.Used AndAlso Not _st.Exists Then

                    If Not IsNothing(_st.Products(OnlyProducingFabrics)) Then
                        ' Per product
                        For Each prod_this_stage As user_product In _st.Products(OnlyProducingFabrics)
                            Dim _found As Boolean = False

                            ' Search existing
                            If Not IsNothing(result) Then
                                For Each _prod In result
                                    If prod_this_stage.Ware.Id = _prod.Ware.Id Then
                                        _found = True
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Calculate amount and time
                            _amount_this_stage = prod_this_stage.Amount * (time / prod_this_stage.Time)


                            ' Add to list
                            If Not _found Then
                                _prod = New user_product
                                _prod.Amount = _amount_this_stage
                                _prod.Effect = 1
                                _prod.Time = time
                                _prod.Ware = prod_this_stage.Ware

                                If IsNothing(result) Then result = New Collection
                                result.Add(_prod, _prod.Ware.Id)

                            Else
                                _prod.Amount += _amount_this_stage
                            End If

                        Next
                    End If

                End If
            Next

            Return result

        End Get
    End Property


    ' ************************************************************************************************
    ' Initialize Production - per module
    Private Sub InitializeProduction(Optional ByVal OnlyProducingFabrics As Boolean = True)
        ' The order matters. Calculate_ProductionTime must store its value first, because
        ' Calculate_Products and Calculate_Resources read it back through the ProductionTime
        ' property to scale their amounts.
        Calculate_ProductionTime(OnlyProducingFabrics)
        Calculate_Products(OnlyProducingFabrics)
        Calculate_Resources(ResourceType.Primary, OnlyProducingFabrics)
        Calculate_Resources(ResourceType.Secondary, OnlyProducingFabrics)
    End Sub


    ' ************************************************************************************************
    ' Select the best ProductionTime from Stages
    Private Sub Calculate_ProductionTime(Optional ByVal OnlyProducingFabrics As Boolean = True)

        ' Combines the stage cycle times into their least common multiple, so each stage completes
        ' a whole number of its own cycles in one common cycle. Unused stages and times of 0 or
        ' less are ignored, and the first positive time is the starting value.
        Dim best_time As Integer = 0
        Dim fixed As Boolean = False
        If Not mStages Is Nothing Then
            Dim prod_time As Integer

            For Each st As user_stage In mStages

                If st.Used Then
                    prod_time = st.ProductionTime(OnlyProducingFabrics)

                    If prod_time > 0 Then
                        If fixed = False Then
                            best_time = prod_time
                            fixed = True

                        Else

                            ' Multiple 
                            Dim mult As Integer = 0
                            Dim fl As Single = 0

                            ' Finds the smallest multiplier that makes best_time * mult divisible
                            ' by prod_time. For example, with best_time 60 and prod_time 90, mult
                            ' 1 gives 0.67, mult 2 gives 1.33 and mult 3 gives 2, so best_time
                            ' becomes 180.
                            Do
                                mult += 1
                                fl = (best_time * mult) / prod_time
                            Loop While CInt(fl) <> fl

                            best_time = best_time * mult
                        End If
                    End If
                End If
            Next

            ' The value is stored only when the stage collection exists. When mStages is Nothing,
            ' the previous cached time is kept.
            If OnlyProducingFabrics Then
                mProductionTime = best_time
            Else
                mProductionTimeALL = best_time
            End If
        End If
    End Sub

    ' ************************************************************************************************
    ' Summary products
    Private Sub Calculate_Products(Optional ByVal OnlyProducingFabrics As Boolean = True)

        ' Pointers - declaration
        Dim prod As user_product = Nothing
        ' Builds the merged and sorted product cache from all Used stages. It uses the same
        ' per-ware summing and rescaling as Products_ForExistsStages, with an explicit CInt.
        Dim st As user_stage = Nothing
        Dim result As Collection = Nothing
        Dim amount As Integer = 0
        ' time is the value Calculate_ProductionTime has just stored. A stage product with Time 0
        ' makes the quotient infinite or NaN, and CInt then throws OverflowException.
        Dim time As Integer = ProductionTime(OnlyProducingFabrics)

        If Not mStages Is Nothing Then
            ' Per stage
            For Each st In mStages
                If st.Used Then
                    If Not IsNothing(st.Products(OnlyProducingFabrics)) Then
                        ' Per product
                        For Each prod_this_stage As user_product In st.Products(OnlyProducingFabrics)
                            Dim found As Boolean = False

                            ' Search existing
                            If Not result Is Nothing Then
                                For Each prod In result
                                    If prod_this_stage.Ware.Id = prod.Ware.Id Then
                                        found = True
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Calculate amount and time
                            amount = CInt(prod_this_stage.Amount * (time / prod_this_stage.Time))

                            ' Add to list
                            If Not found Then
                                prod = New user_product
                                prod.Amount = amount
                                prod.Effect = 1
                                prod.Time = time
                                prod.Ware = prod_this_stage.Ware

                                If result Is Nothing Then result = New Collection
                                result.Add(prod, prod.Ware.Id)

                            Else
                                prod.Amount += amount
                            End If

                        Next
                    End If
                End If
            Next

            ' Sort
            If Not result Is Nothing Then

                Dim sorted_tmp As New SortedList(Of String, user_product)

                For Each prod In result
                    ' The sort key is only the localized name. A repeated name gets the first free
                    ' suffix, so a second "X" becomes "X_1" and a third becomes "X_2".
                    Dim key As String = xr.Get_Lang(prod.Ware.Name)

                    ' Add postfix to KEY
                    If sorted_tmp.ContainsKey(key) Then
                        Dim postfix As Integer = 1
                        Dim new_key As String = key

                        Do
                            new_key = key & "_" & postfix
                            postfix += 1
                        Loop While sorted_tmp.ContainsKey(new_key)
                        key = new_key
                    End If


                    sorted_tmp.Add(key, prod)
                Next

                ' Store sorted values
                result = New Collection
                For Each kvp As KeyValuePair(Of String, user_product) In sorted_tmp
                    ' The sorted list is rebuilt keyed by Ware.Id, so callers can still index it
                    ' by ware.
                    result.Add(kvp.Value, kvp.Value.Ware.Id)
                Next

            End If


            ' As with the cycle time, nothing is stored when mStages is Nothing, so the old lists
            ' remain.
            If OnlyProducingFabrics Then
                mProducts = result
            Else
                mProductsALL = result
            End If
        End If
    End Sub


    ' ************************************************************************************************
    ' Summary of resources - per type of resource
    Private Sub Calculate_Resources(ByVal ResourcesType As ResourceType, Optional ByVal OnlyProducingFabrics As Boolean = True)

        ' Definition
        Dim result As Collection = Nothing
        ' Merges either the primary or the secondary resources of all Used stages and scales them
        ' to the cached cycle time, the same way as products. It then sorts them by localized name
        ' plus Id and stores the result in the cache chosen by both arguments.
        Dim res As user_product = Nothing
        Dim st As user_stage = Nothing
        Dim amount As Integer = 0
        ' Amounts are rescaled as Amount * (time / Time) and then rounded by CInt. For example, 4
        ' per 30 with a cycle of 90 gives 12.
        Dim time As Integer = ProductionTime(OnlyProducingFabrics)

        If Not mStages Is Nothing Then

            ' Zberie vsetkye produkty zo vsetkych modulov
            For Each st In mStages
                If st.Used Then

                    ' Pozada o primary resources od harvestingu
                    Dim primary As Collection
                    Dim prod As user_product

                    ' Any ResourcesType other than Primary reads Secondary here. The store step at
                    ' the end, however, writes only for the two enum values.
                    If ResourcesType = ResourceType.Primary Then
                        primary = st.Primary(OnlyProducingFabrics)
                    Else
                        primary = st.Secondary(OnlyProducingFabrics)
                    End If


                    If Not primary Is Nothing Then
                        ' Zozbiera vsetky produkty z modulu
                        For Each prod In primary

                            Dim bol_v_zozname As Boolean = False

                            ' Vyhladava existujuceho v zozname
                            If Not result Is Nothing Then
                                For Each res In result
                                    If res.Ware.Id = prod.Ware.Id Then
                                        bol_v_zozname = True
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Ak nie je v zozname - prepocita mnozstva a casy
                            amount = CInt((prod.Amount * (time / prod.Time)))

                            ' Ak nenajde v zozname, pridava do zoznamu
                            If Not bol_v_zozname Then
                                res = New user_product
                                With res
                                    .Amount = amount
                                    .Effect = 1
                                    .Time = time
                                    .Ware = prod.Ware
                                    If .Ware.Id = vbNullString Then
                                        .Ware.Id = prod.Ware.Id
                                        .Ware.Name = xr.Wares(prod.Ware).Name
                                    End If
                                End With

                                If result Is Nothing Then result = New Collection
                                result.Add(res, res.Ware.Id)

                            Else

                                ' Ak najde v zozname, pripocita mnozstvo
                                res.Amount += amount
                            End If
                        Next
                    End If

                End If
            Next

            ' Sort
            If Not result Is Nothing Then
                Dim sorted_tmp As New SortedList(Of String, user_product)

                For Each res In result
                    ' Uses the same name, tab and Id key as BuildResources, so equal localized
                    ' names cannot collide in SortedList.
                    sorted_tmp.Add(xr.Get_Lang(res.Ware.Name) & vbTab & res.Ware.Id, res)
                Next

                result = New Collection
                For Each kvp As KeyValuePair(Of String, user_product) In sorted_tmp
                    result.Add(kvp.Value, kvp.Value.Ware.Id)
                Next
            End If


            ' Store
            If OnlyProducingFabrics Then
                Select Case ResourcesType
                    Case ResourceType.Primary
                        mPrimary = result
                    Case ResourceType.Secondary
                        mSecondary = result
                End Select
            Else
                Select Case ResourcesType
                    Case ResourceType.Primary
                        mPrimaryALL = result
                    Case ResourceType.Secondary
                        mSecondaryALL = result
                End Select
            End If
        End If
    End Sub


    ' ************************************************************************************************
    ' Resources for EXISTS stages
    Public ReadOnly Property Resources_ForExistsStages(ByVal ResourcesType As ResourceType, Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            ' Definition
            Dim result As Collection = Nothing
            ' Recomputed on every read for stages that are both Used and Exists. Unlike
            ' Calculate_Resources, the result is neither sorted nor cached, and it depends on the
            ' cycle time cached by Initialize.
            Dim res As user_product = Nothing
            Dim st As user_stage = Nothing
            Dim amount As Integer = 0
            Dim time As Integer = ProductionTime(OnlyProducingFabrics)

            If mStages Is Nothing Then Return Nothing


            For Each st In mStages
                If st.Used AndAlso st.Exists Then

                    ' Primary
                    Dim primary As Collection = Nothing
                    Dim prod As user_product

                    ' A ResourcesType outside the two enum values leaves primary as Nothing, so
                    ' that stage contributes nothing.
                    Select Case ResourcesType
                        Case ResourceType.Primary
                            primary = st.Primary(OnlyProducingFabrics)
                        Case ResourceType.Secondary
                            primary = st.Secondary(OnlyProducingFabrics)
                    End Select


                    If Not primary Is Nothing Then

                        ' Zozbiera vsetky produkty z modulu
                        For Each prod In primary
                            Dim bol_v_zozname As Boolean = False

                            ' Vyhladava existujuceho v zozname
                            If Not result Is Nothing Then
                                For Each res In result
                                    If res.Ware.Id = prod.Ware.Id Then
                                        bol_v_zozname = True
                                        Exit For
                                    End If
                                Next
                            End If


                            ' Ak nie je v zozname - prepocita mnozstva a casy
                            amount = CInt((prod.Amount * (time / prod.Time)))

                            ' Ak nenajde v zozname, pridava do zoznamu
                            If Not bol_v_zozname Then
                                res = New user_product
                                With res
                                    .Amount = amount
                                    .Effect = 1
                                    .Time = time
                                    .Ware = prod.Ware
                                    If .Ware.Id = vbNullString Then
                                        .Ware.Id = prod.Ware.Id
                                        .Ware.Name = xr.Wares(prod.Ware).Name
                                    End If
                                End With

                                If result Is Nothing Then result = New Collection
                                result.Add(res, res.Ware.Id)

                            Else
                                ' Ak najde v zozname, pripocita mnozstvo
                                res.Amount += amount
                            End If
                        Next
                    End If

                End If
            Next

            Return result

        End Get
    End Property


    ' ************************************************************************************************
    ' Resources for NEW stages
    Public ReadOnly Property Resources_ForNewStages(ByVal ResourcesType As ResourceType, Optional ByVal OnlyProducingFabrics As Boolean = True) As Collection
        Get
            ' Definition
            Dim result As Collection = Nothing
            ' Mirrors Resources_ForExistsStages for Used stages that do not Exist yet, and is also
            ' unsorted and uncached.
            Dim res As user_product = Nothing
            Dim st As user_stage = Nothing
            Dim amount As Integer = 0
            Dim time As Integer = ProductionTime(OnlyProducingFabrics)

            If mStages Is Nothing Then Return Nothing


            For Each st In mStages
                If st.Used AndAlso Not st.Exists Then

                    ' Primary
                    Dim primary As Collection = Nothing
                    Dim prod As user_product

                    Select Case ResourcesType
                        Case ResourceType.Primary
                            primary = st.Primary(OnlyProducingFabrics)
                        Case ResourceType.Secondary
                            primary = st.Secondary(OnlyProducingFabrics)
                    End Select


                    If Not primary Is Nothing Then

                        ' Zozbiera vsetky produkty z modulu
                        For Each prod In primary
                            Dim bol_v_zozname As Boolean = False

                            ' Vyhladava existujuceho v zozname
                            If Not result Is Nothing Then
                                For Each res In result
                                    If res.Ware.Id = prod.Ware.Id Then
                                        bol_v_zozname = True
                                        Exit For
                                    End If
                                Next
                            End If


                            ' Ak nie je v zozname - prepocita mnozstva a casy
                            amount = CInt((prod.Amount * (time / prod.Time)))

                            ' Ak nenajde v zozname, pridava do zoznamu
                            If Not bol_v_zozname Then
                                res = New user_product
                                With res
                                    .Amount = amount
                                    .Effect = 1
                                    .Time = time
                                    .Ware = prod.Ware
                                    If .Ware.Id = vbNullString Then
                                        .Ware.Id = prod.Ware.Id
                                        .Ware.Name = xr.Wares(prod.Ware).Name
                                    End If
                                End With

                                If result Is Nothing Then result = New Collection
                                result.Add(res, res.Ware.Id)

                            Else
                                ' Ak najde v zozname, pripocita mnozstvo
                                res.Amount += amount
                            End If
                        Next
                    End If

                End If
            Next

            Return result

        End Get
    End Property


    ' *** RESOURCE TYPES ***
    Public Enum ResourceType
        ''' <summary>
        ''' The values start at 1, so an unset ResourceType (0) matches neither case in the Select
        ''' Case blocks above.
        ''' </summary>
        Primary = 1
        Secondary = 2
    End Enum


End Class
