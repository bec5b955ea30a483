''' <summary>
''' Describes one secondary highway: key and id, position, owning cluster, radius, entry and exit
''' points, and a collection of spline tube entries. It mirrors xr_universe_highway but uses
''' xr_universe_sechighway_point ends and a cluster instead of a sector.
''' </summary>
Public Class xr_universe_sechighway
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

    Private mEntryPoint As xr_universe_sechighway_point
    Public Property EntryPoint As xr_universe_sechighway_point
        Get
            Return mEntryPoint
        End Get
        Set(value As xr_universe_sechighway_point)
            mEntryPoint = value
        End Set
    End Property

    Private mExitPoint As xr_universe_sechighway_point
    Public Property ExitPoint As xr_universe_sechighway_point
        Get
            Return mExitPoint
        End Get
        Set(value As xr_universe_sechighway_point)
            mExitPoint = value
        End Set
    End Property

    ''' <summary>
    ''' Created in the constructor but settable, unlike the highway's, so a caller can swap in
    ''' another collection or Nothing; readers should not assume it is still the one created here.
    ''' </summary>
    Private mSplinetube As Collection
    Public Property Splinetube As Collection
        Get
            Return mSplinetube
        End Get
        Set(value As Collection)
            mSplinetube = value
        End Set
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
    ''' Stays Nothing until the owning cluster is assigned.
    ''' </summary>
    Private mCluster As xr_universe_cluster = Nothing
    Public Property Cluster As xr_universe_cluster
        Get
            Return mCluster
        End Get
        Set(value As xr_universe_cluster)
            mCluster = value
        End Set
    End Property

    Private mRadius As Integer
    ''' <summary>
    ''' Plain stored integer; nothing in this class reads or checks it.
    ''' </summary>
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
