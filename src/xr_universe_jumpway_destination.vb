''' <summary>
''' Describes one jumpway target by path. Setting Path splits the last four slash-separated segments
''' into Id, Zone, Sector and Cluster; the last three are read-only and can be filled no other way.
''' </summary>
Public Class xr_universe_jumpway_destination
    Private mPath As String
    Private mId As String
    Private mCluster As String
    Private mSector As String
    Private mZone As String

    Public Property Id As String
        Get
            Return mId
        End Get
        Set(value As String)
            mId = value
        End Set
    End Property

    Public Property Path As String
        Get
            Return mPath
        End Get
        Set(value As String)
            mPath = value
            Dim i As Integer = 0
            Dim j As Integer = 0
            j = Len(mPath)
            i = InStrRev(mPath, "/")
            ' Each following step moves j to just before the slash found last and searches the
            ' text before it for the previous slash. For example, "ab/cd/ef/gh" gives Id "gh",
            ' Zone "ef", Sector "cd" and Cluster "ab".
            mId = Strings.Mid(mPath, i + 1, j - i)
            j = i - 1
            i = InStrRev(Left(mPath, j - 1), "/")
            mZone = Strings.Mid(mPath, i + 1, j - i)
            j = i - 1
            i = InStrRev(Left(mPath, j - 1), "/")
            mSector = Strings.Mid(mPath, i + 1, j - i)
            j = i - 1
            i = InStrRev(Left(mPath, j - 1), "/")
            mCluster = Strings.Mid(mPath, i + 1, j - i)
        End Set
    End Property

    Public ReadOnly Property Cluster As String
        Get
            Return mCluster
        End Get
    End Property

    Public ReadOnly Property Sector As String
        Get
            Return mSector
        End Get
    End Property

    Public ReadOnly Property Zone As String
        Get
            Return mZone
        End Get
    End Property
End Class
