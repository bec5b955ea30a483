''' <summary>
''' Describes one highway: a key and id, a position, the sector it belongs to, a radius, entry and
''' exit points, and a collection of spline tube entries. Entry and exit points are
''' xr_universe_highway_point objects supplied by callers; the class itself links nothing.
''' </summary>
Public Class xr_universe_highway
    Private mId As String
    Private mPath As String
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

    Private mEntryPoint As xr_universe_highway_point
    Public Property EntryPoint As xr_universe_highway_point
        Get
            Return mEntryPoint
        End Get
        Set(value As xr_universe_highway_point)
            mEntryPoint = value
        End Set
    End Property

    Private mExitPoint As xr_universe_highway_point
    Public Property ExitPoint As xr_universe_highway_point
        Get
            Return mExitPoint
        End Get
        Set(value As xr_universe_highway_point)
            mExitPoint = value
        End Set
    End Property

    ''' <summary>
    ''' Created once in the constructor and exposed read-only, so callers fill this same collection
    ''' in place rather than replacing it; it is never Nothing on a constructed highway.
    ''' </summary>
    Private mSplinetube As Collection

    Public ReadOnly Property Splinetube As Collection
        Get
            Return mSplinetube
        End Get
    End Property

    Public Property Id As String
        Get
            Return mId
        End Get

        Set(value As String)
            mId = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until a caller assigns the owning sector.
    ''' </summary>
    Private mSector As xr_universe_sector = Nothing
    Public Property Sector As xr_universe_sector
        Get
            Return mSector
        End Get
        Set(value As xr_universe_sector)
            mSector = value
        End Set
    End Property

    Private mRadius As Integer
    Public Property Radius As Integer
        Get
            Return mRadius
        End Get

        Set(value As Integer)
            mRadius = value
        End Set
    End Property


    Public Sub New()
        mSplinetube = New Collection
    End Sub
End Class
