''' <summary>
''' Plain record for one drop: id, name, class and position, each kept in a private field behind a
''' property with no checks. DropClass reads and writes the field mClass, and the position stays
''' Nothing until a caller assigns one.
''' </summary>
Public Class xr_universe_drops
    Private mId As String
    Private mName As String
    Private mPosition As xr_universe_position
    Private mClass As String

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

    Public Property DropClass As String
        Get
            Return mClass
        End Get
        Set(value As String)
            mClass = value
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
