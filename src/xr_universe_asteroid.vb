''' <summary>
''' Asteroid entry. Position stays Nothing until assigned.
''' </summary>
Public Class xr_universe_asteroid
    ''' <summary>
    ''' Backing field for Id; it starts as Nothing, and the setter stores any string given, so
    ''' callers decide about empty or repeated ids.
    ''' </summary>
    Private mId As String
    Private mPosition As xr_universe_position

    Public Property Id As String
        Get
            Return mId
        End Get
        Set(value As String)
            mId = value
        End Set
    End Property

    Public Property Position() As xr_universe_position
        Get
            Return mPosition
        End Get
        Set(value As xr_universe_position)
            mPosition = value
        End Set
    End Property
End Class
