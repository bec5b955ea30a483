''' <summary>
''' Holds one build location: a string key, a position and zone, and optional links to a player
''' station and to an NPC station, both of which start as Nothing until assigned. The key is kept in
''' an Object field but only enters and leaves through the String property. NotDefault is a public
''' integer that starts at zero and that this class never reads itself.
''' </summary>
Public Class xr_universe_buildcon
    Private mKey As Object
    Public Property Key As String
        Get
            Return mKey
        End Get

        Set(value As String)
            mKey = value
        End Set
    End Property

    Private mPosition As xr_universe_position
    Public Property Position As xr_universe_position
        Get
            Return mPosition
        End Get
        Set(value As xr_universe_position)
            mPosition = value
        End Set
    End Property

    Private mZone As xr_universe_zone
    Public Property Zone As xr_universe_zone
        Get
            Return mZone
        End Get
        Set(value As xr_universe_zone)
            mZone = value
        End Set
    End Property

    Public NotDefault As Integer = 0

    Private mStation As user_station = Nothing
    Public Property Station As user_station
        Get
            Return mStation
        End Get

        Set(value As user_station)
            mStation = value
        End Set
    End Property

    Private mNPC_Station As xr_universe_npc_station = Nothing
    Public Property NPC_Station As xr_universe_npc_station
        Get
            Return mNPC_Station
        End Get
        Set(value As xr_universe_npc_station)
            mNPC_Station = value
        End Set
    End Property
End Class
