''' <summary>
''' Holds a station's trade offers as user_offers_item objects in a Collection keyed by ware id,
''' each given the station that is current when it is added. Add updates an existing ware in place
''' rather than adding it twice. The Buy and Sell overloads pick offers by their Desired, Amount and
''' Price fields. The versions returning a collection order their picks by the name xr.Get_Lang
''' gives for each ware, and they return Nothing instead of an empty collection when no offer
''' qualifies.
''' </summary>
Public Class user_offers
    Private mOffers As Collection
    Private mStation As user_station

    Public Sub New()
        mOffers = New Collection
    End Sub

    Public Sub Clear()
        If mOffers Is Nothing Then
            mOffers = New Collection
        ElseIf mOffers.Count > 0 Then
            mOffers.Clear()
        End If
    End Sub

    Public Sub Add(ByVal wareId As String, ByVal price As Single, ByVal amount As Long, ByVal desired As Long, ByVal entity As String)
        Dim itemFound As Boolean = False
        If mOffers Is Nothing Then Me.Clear()

        For Each item As user_offers_item In mOffers
            If item.WareId = wareId Then
                itemFound = True
                Exit For
            End If
        Next

        If itemFound Then
            ' The match is fetched again by collection key, which is the ware id it was first
            ' added under.
            With mOffers.Item(wareId)
                .Price = price
                .Amount = amount
                .Desired = desired
                .Entity = entity
                ' Station is copied again on each update, so a changed Station property reaches an
                ' item only when the item is added again.
                .Station = mStation
            End With
        Else
            Me.mOffers.Add(New user_offers_item With {.WareId = wareId, .Price = price, .Amount = amount, .Desired = desired, .Entity = entity, .Station = mStation}, wareId)
        End If
    End Sub

    'Gibt die Waren formatiert als Collection zurück, 
    'die die Station kaufen will
    Public Function Buy() As Collection
        If mOffers Is Nothing Then Return Nothing

        Dim table As SortedList(Of String, user_offers_item) = Nothing

        For Each offer As user_offers_item In mOffers
            ' A buy offer needs a positive Desired and Price; Amount is not checked.
            If offer.Desired > 0 And offer.Price > 0 Then
                If table Is Nothing Then table = New SortedList(Of String, user_offers_item)
                ' SortedList.Add throws on a duplicate key, so two qualifying wares with the same
                ' looked-up name make Buy throw.
                table.Add(xr.Get_Lang(xr.Wares.Item(offer.WareId).Name), offer)
            End If
        Next

        If table Is Nothing OrElse table.Count = 0 Then Return Nothing

        Dim result As New Collection
        For Each be As KeyValuePair(Of String, user_offers_item) In table
            ' The result keeps the sorted name order but is keyed by ware id for direct lookup.
            result.Add(be.Value, be.Value.WareId)
        Next

        Return result
    End Function

    'Gibt die Ware zurück, wenn die Station die Ware kaufen will, 
    'ansonsten wird nothing zurückgegeben
    Public Function Buy(ByVal WareId As String) As user_offers_item
        If mOffers Is Nothing Then Return Nothing

        For Each offer As user_offers_item In mOffers
            ' Uses the same rule as the list version, with no name lookup.
            If offer.WareId = WareId AndAlso (offer.Desired > 0 And offer.Price > 0) Then
                Return offer
            End If
        Next

        Return Nothing
    End Function

    'Gibt die Waren formatiert als Collection zurück, 
    'die die Station verkaufen will
    Public Function Sell() As Collection
        If mOffers Is Nothing Then Return Nothing

        Dim table As SortedList(Of String, user_offers_item) = Nothing

        For Each offer As user_offers_item In mOffers
            ' A sell offer has Desired of exactly zero, stock above zero and a positive price, so
            ' no ware can appear in both Buy and Sell.
            If offer.Desired = 0 And offer.Amount > 0 And offer.Price > 0 Then
                If table Is Nothing Then table = New SortedList(Of String, user_offers_item)
                table.Add(xr.Get_Lang(xr.Wares.Item(offer.WareId).Name), offer)
            End If
        Next

        If table Is Nothing OrElse table.Count = 0 Then Return Nothing

        Dim result As New Collection
        For Each be As KeyValuePair(Of String, user_offers_item) In table
            ' Same sorted, ware-id-keyed build as in Buy.
            result.Add(be.Value, be.Value.WareId)
        Next

        Return result
    End Function

    ''' <summary>
    ''' The station is stamped onto offers as they are added, so setting it affects only later calls
    ''' to Add.
    ''' </summary>
    Public Property Station() As user_station
        Get
            Return mStation
        End Get
        Set(ByVal value As user_station)
            mStation = value
        End Set
    End Property
End Class
