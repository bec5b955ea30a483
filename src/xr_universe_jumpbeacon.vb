''' <summary>
''' Pairs a string identifier with an xr_universe_position, exposing both through plain read-write
''' properties with no validation or side effects.
''' </summary>
Public Class xr_universe_jumpbeacon
    Private mId As String
    Private mPosition As xr_universe_position
    Public Property Id As String
        Get
            Return Me.mId
        End Get
        Set(value As String)
            Me.mId = value
        End Set
    End Property
    Public Property Position As xr_universe_position
        Get
            Return Me.mPosition
        End Get
        Set(value As xr_universe_position)
            Me.mPosition = value
        End Set
    End Property
End Class
