''' <summary>
''' Field-only holders: one ware's buy and sell values, and one storage type's volume, factors and
''' wares.
''' </summary>
Public Class user_station_price
    Public WareId As String = Nothing
    Public Buy As Int64 = 0
    Public Sell As Int64 = 0
End Class

Public Class user_station_storage
    Public Type As String = ""
    Public Volume As Int64 = 0
    Public ReserveFactor As Double = 0
    Public LoadingFactor As Double = 0
    Public Wares As Collection = Nothing
End Class
