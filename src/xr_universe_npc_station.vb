''' <summary>
''' Represents a non-player station with its id, name, owner, connection and position, plus an
''' optional linked player station and ship build modules. Name adds a Roman numeral taken from
''' NameIndex, ClearName returns the stored name untouched, and HasSpecialist looks into the linked
''' station.
''' </summary>
Public Class xr_universe_npc_station
    Private mId As String
    Private mName As String
    Public NameIndex As Integer
    Private mDescription As String
    Private mPosition As xr_universe_position
    Private mOwner As String
    Private mConnection As String
    Public Station As user_station = Nothing
    Public Buildmodule_Ships As Collection = Nothing

    Public Property Id As String
        Get
            Return mId
        End Get
        Set(value As String)
            mId = value
        End Set
    End Property

    Public Property Name As String
        Get
            Dim s As String
            s = xr.Get_Lang(mName)
            If NameIndex > 0 Then
                Dim Descr2 As String
                Descr2 = Choose(NameIndex, "I", "II", "III", "IV", "V", "VI", "VII", "VIII", "IX", "X")
                s = s & " " & Descr2
            End If
            Return s
        End Get

        Set(value As String)
            mName = value
        End Set
    End Property

    Public ReadOnly Property ClearName() As String
        Get
            Return mName
        End Get
    End Property

    Public Property Description As String
        Get
            Return mDescription
        End Get
        Set(value As String)
            mDescription = value
        End Set
    End Property

    Public Property Connection As String
        Get
            Return mConnection
        End Get
        Set(value As String)
            ' Stored lowercased, so a value set as "ABC" reads back as "abc".
            mConnection = LCase(value)
        End Set
    End Property

    Public Property Owner As String
        Get
            Return mOwner
        End Get
        Set(value As String)
            mOwner = value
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

    Public Sub New()
        ' Created here, so a new station has a position at the origin rather than Nothing.
        mPosition = New xr_universe_position
        NameIndex = 0
    End Sub

    Public Function HasSpecialist(ByVal SpecialistId As String) As Boolean
        Dim s As user_specialist

        ' True only when a station is linked, it has a specialist under that id, and that
        ' specialist is marked Used; any missing link yields False.
        If Station Is Nothing = False Then
            s = Station.Specialist(SpecialistId)
            If s Is Nothing = False Then
                If s.Used = True Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

End Class
