''' <summary>
''' One end of a secondary highway, holding id, reference, zone and absolute positions, a zone
''' object and a path. Setting Path is the only way to fill Key and Sector, which are read-only.
''' </summary>
Public Class xr_universe_sechighway_point
    Private mId As String
    Private mPath As String
    Public Property Id As String
        Get
            Return mId
        End Get

        Set(value As String)
            mId = value
        End Set
    End Property

    Private mKey As Object
    Public ReadOnly Property Key As String
        Get
            Return mKey
        End Get
    End Property

    Private mRef As Object
    Public Property Ref As String
        Get
            Return mRef
        End Get

        Set(value As String)
            mRef = value
        End Set
    End Property

    Private mZonePosition As xr_universe_position
    Public Property ZonePosition As xr_universe_position
        Get
            Return mZonePosition
        End Get
        Set(value As xr_universe_position)
            mZonePosition = value
        End Set
    End Property

    Private mAbsPosition As xr_universe_position
    Public Property AbsPosition As xr_universe_position
        Get
            Return mAbsPosition
        End Get
        Set(value As xr_universe_position)
            mAbsPosition = value
        End Set
    End Property

    Private mSector As String
    Public Property Path As String
        Get
            Return mPath
        End Get

        Set(value As String)
            ' Key is the last slash-separated segment and Sector the one before it, so
            ' "x/sec/zone" gives Key "zone" and Sector "sec"; with exactly one slash, as in
            ' "ab/cd", Sector becomes "ab".
            mPath = value
            Dim i As Integer = 0
            Dim j As Integer = 0
            j = Len(mPath)
            i = InStrRev(mPath, "/")
            mKey = Strings.Mid(mPath, i + 1, j - i)
            j = i - 1
            i = InStrRev(Left(mPath, j - 1), "/")
            mSector = Strings.Mid(mPath, i + 1, j - i)
        End Set
    End Property

    Public ReadOnly Property Sector As String
        Get
            Return mSector
        End Get
    End Property

    ''' <summary>
    ''' Unlike the highway point's, the zone here is an object reference with no fallback to the
    ''' path.
    ''' </summary>
    Private mZone As xr_universe_zone
    Public Property Zone As xr_universe_zone
        Get
            Return mZone
        End Get

        Set(value As xr_universe_zone)
            mZone = value
        End Set
    End Property
End Class
