''' <summary>
''' Pairs a wormhole id with its position in the universe.
''' </summary>
Public Class xr_universe_wormhole
    Public Id As String
    Public Position As xr_universe_position
End Class
