''' <summary>
''' Holds one trade station's macro, reference, lower and upper limits, and list of traded wares.
''' AddTradeWare ignores blank ware ids, creates the list lazily, and matches ids without regard to
''' case. A new id adds an entry with the given buy and sell flags. An existing entry's flags are
''' changed by adding the new values to them.
''' </summary>
Public Class xr_tradestation

  Public Macro As String = Nothing
  Public Ref As String = Nothing
  Public TradeWares As Collection = Nothing
  Public LowerLimit As Integer = 0
  Public UpperLimit As Integer = 0

  Public Sub AddTradeWare(ByVal wareId As String, ByVal allowbuy As Boolean, ByVal allowsell As Boolean)

    If wareId IsNot Nothing AndAlso Trim(wareId) <> "" Then
      Dim ware As xr_tradestation_ware = Nothing
      Dim found As Boolean = False

      If TradeWares IsNot Nothing Then
        For Each ware In TradeWares
          If String.Equals(ware.WareId, wareId, StringComparison.OrdinalIgnoreCase) Then
            found = True
            Exit For
          End If
        Next
      End If

      If Not found Then
        If TradeWares Is Nothing Then TradeWares = New Collection
        TradeWares.Add(New xr_tradestation_ware With {.WareId = wareId, .AllowBuy = allowbuy, .AllowSell = allowsell}, wareId)
      Else
        ware.AllowBuy += allowbuy
        ware.AllowSell += allowsell
      End If

    End If

  End Sub

End Class
