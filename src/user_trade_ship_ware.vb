''' <summary>
''' Грузы торгового корабля
''' </summary>
Public Class user_trade_ship_ware
    ''' <summary>
    ''' ID
    ''' </summary>
    Public Id As String = ""

    ''' <summary>
    ''' Кол-во
    ''' </summary>
    Public Amount As Long = 0
End Class
