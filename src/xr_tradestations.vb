''' <summary>
''' Keeps a registry of trade stations, each identified by a macro string or, failing that, a ref
''' string. AddTradeStation finds or creates an entry, and GetTradestationWares returns the
''' TradeWares Collection of the first matching entry. Both prefer the macro when one is given.
''' xr_tradestation_ware carries one ware's buy, sell and limit settings.
''' </summary>
Public Class xr_tradestations

    Private mStations As New Collection

    Public Function AddTradeStation(ByVal stationMacro As String, ByVal stationRef As String) As xr_tradestation

        ' Nothing is created or returned when neither identifier is supplied.
        If stationMacro Is Nothing And stationRef Is Nothing Then Return Nothing

        Dim station As xr_tradestation = Nothing
        Dim exists As Boolean = False

        Dim key As String = ""

        ' The key is the macro when given and the ref otherwise. For example, ("m1", Nothing) is
        ' matched on Macro "m1", and (Nothing, "r1") on Ref "r1".
        If stationMacro Is Nothing Then
            stationMacro = ""
            key = stationRef
        Else
            key = stationMacro
        End If

        For Each station In mStations
            If stationMacro = "" Then
                If station.Ref = stationRef Then

                    exists = True
                    Exit For
                End If

            Else
                If station.Macro = stationMacro Then
                    exists = True
                    Exit For
                End If

            End If
        Next

        If exists = False Then
            station = New xr_tradestation
            With station
                .Macro = stationMacro
                .Ref = stationRef
            End With

            ' A station that is found is returned unchanged, so a second call does not update its
            ' Ref or Macro.
            mStations.Add(station, key)

        End If

        Return station

    End Function

    Public Function GetTradestationWares(ByVal stationMacro As String, ByVal stationRef As String) As Collection

        If stationMacro Is Nothing And stationRef Is Nothing Then Return Nothing

        Dim station As xr_tradestation = Nothing

        For Each station In mStations
            ' This reads as (stationMacro Is Nothing) = False, so an empty-string macro still
            ' matches on Macro here.
            If stationMacro Is Nothing = False Then
                If station.Macro = stationMacro Then
                    Return station.TradeWares
                End If
            Else
                If station.Ref = stationRef Then
                    Return station.TradeWares
                End If
            End If
        Next

        Return Nothing

    End Function

End Class

Public Class xr_tradestation_ware

    Public WareId As String = ""
    Public AllowBuy As Boolean = False
    Public AllowSell As Boolean = False
    ''' <summary>
    ''' Limit starts at -1 and both Allow flags start False until they are set.
    ''' </summary>
    Public Limit As Long = -1


End Class
