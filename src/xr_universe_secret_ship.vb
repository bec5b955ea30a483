''' <summary>
''' Secret ship entry. These are plain stored values with no checks. Position is not created and
''' stays Nothing until assigned.
''' </summary>
Public Class xr_universe_secret_ship
    ''' <summary>
    ''' Each backing field below is read and written only through its matching property, so a getter
    ''' always returns the last value its setter stored.
    ''' </summary>
    Private mId As String
    Private mName As String
    Private mDescription As String
    Private mPosition As xr_universe_position
    ''' <summary>
    ''' Owner is held as a plain string rather than a reference to another entry, so any matching
    ''' against ids or names is left to callers.
    ''' </summary>
    Private mOwner As String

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
            Return mName
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return mDescription
        End Get
        Set(value As String)
            mDescription = value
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
End Class
