''' <summary>
''' Торговый корабль
''' </summary>
Public Class user_trade_ship
    ''' <summary>
    ''' ID
    ''' </summary>
    Public Id As String = ""

    ''' <summary>
    ''' Класс
    ''' </summary>
    Public ShipClass As String = ""

    ''' <summary>
    ''' Название
    ''' </summary>
    Public Name As String = ""

    ''' <summary>
    ''' Owner
    ''' </summary>
    Public Owner As String = ""

    ''' <summary>
    ''' Коллекция товаров (user_trade_ship_ware)
    ''' </summary>
    Private mWares As Collection = Nothing

    ''' <summary>
    ''' Здания-прорабы, приписанные к этому кораблю.
    ''' </summary>
    Public Buildanchors As Collection = Nothing

#Region "Position"
    Public Position As xr_universe_position = New xr_universe_position
#End Region

#Region "Add ware"
    ''' <summary>
    ''' Blank or whitespace-only ids and amounts of zero or less are ignored, and any id containing
    ''' "inv_" anywhere is skipped as well.
    ''' </summary>
    Public Sub AddWare(ByVal WareId As String, ByVal Amount As Long)
        If Trim(WareId) = "" Or Amount <= 0 Then Exit Sub
        If InStr(WareId, "inv_") <> 0 Then Exit Sub '! Деньги, строения

        'Проверяем, есть ли уже такой товар
        Dim tmp_WareExists As Boolean = False
        Dim tmp_Ware As user_trade_ship_ware = Nothing

        If mWares IsNot Nothing Then
            ' Only the first entry whose Id matches exactly gets the amount added to it, so
            ' AddWare("x", 5) followed by AddWare("x", 3) leaves one entry holding 8.
            For Each tmp_Ware In mWares
                If tmp_Ware.Id = WareId Then
                    tmp_WareExists = True
                    tmp_Ware.Amount += Amount
                    Exit For
                End If
            Next
        End If

        'Выдаём новый экземпляр
        If tmp_WareExists = False Then
            If mWares Is Nothing Then mWares = New Collection

            ' The entry is stored under its own id as the collection key, and the merge above runs
            ' before this add.
            mWares.Add(New user_trade_ship_ware With {.Id = WareId, .Amount = Amount}, WareId)
        End If
    End Sub

    Public Function WareAmount(ByVal WareId As String) As Long
        Dim tmpAmount As Long = 0

        If mWares IsNot Nothing Then
            ' Gives the amount of the first matching entry, or 0 when there is no collection or no
            ' match.
            For Each tmpWare In mWares
                If tmpWare.Id = WareId Then
                    Return tmpWare.Amount
                End If
            Next
        End If

        Return tmpAmount
    End Function

    Public Function HasCargo() As Boolean
        ' Within this class the collection is created only by AddWare, so this becomes true after
        ' the first accepted ware.
        If mWares IsNot Nothing Then Return True Else Return False
    End Function
#End Region
End Class
