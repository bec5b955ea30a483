''' <summary>
''' One end of a highway, identified by id, reference and path. Setting Path also derives Key, and
''' Zone falls back to a value taken from the same path when no zone was set.
''' </summary>
Public Class xr_universe_highway_point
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

    Private mAbsPosition As xr_universe_position
    Public Property AbsPosition As xr_universe_position
        Get
            Return mAbsPosition
        End Get
        Set(value As xr_universe_position)
            mAbsPosition = value
        End Set
    End Property

    Public Property Path As String
        Get
            Return mPath
        End Get

        Set(value As String)
            ' Key becomes the text after the last slash, so "ab/cd/ef" gives "ef"; with no slash
            ' InStrRev returns 0 and the whole path becomes the key.
            mPath = value
            Dim i As Integer = 0
            Dim j As Integer = 0
            j = Len(mPath)
            i = InStrRev(mPath, "/")
            mKey = Strings.Mid(mPath, i + 1, j - i)
        End Set
    End Property

    Private mZone As String
    Public Property Zone As String
        Get
            ' Len treats Nothing as 0, so both an unset zone and an empty zone fall back to the
            ' path.
            If Len(mZone) = 0 Then
                Return GetZoneByPath()
            Else
                Return mZone
            End If
        End Get

        Set(value As String)
            mZone = value
        End Set
    End Property

    Public Function GetZoneByPath() As String
        Dim z As String = ""
        ' Uses the same last-segment rule as the Path setter, so it equals Key once Path is set;
        ' an empty path gives an empty string.
        If Len(mPath) Then
            z = Strings.Mid(mPath, InStrRev(mPath, "/") + 1, Len(mPath))
        End If
        Return z
    End Function

End Class
