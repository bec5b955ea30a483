''' <summary>
''' Plain record pairing an id and universe position with an optional station.
''' </summary>
Public Class user_buildanchor
    Public Position As New xr_universe_position
    Public Id As String
    Public Station As user_station = Nothing
End Class
