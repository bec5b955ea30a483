''' <summary>
''' Pairs a faction identifier string with a single-precision relation value.
''' </summary>
Public Class xr_universe_faction_relation
    Public Faction As String = Nothing
    Public Relation As Single = 0
End Class
