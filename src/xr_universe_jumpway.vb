''' <summary>
''' Holds one jumpway with its id, key, owning galaxy and a collection of destinations. Destinations
''' can be read as the whole collection, by position, or by destination id. The collection is
''' created in the constructor and never replaced, so all three views see the same entries.
''' </summary>
Public Class xr_universe_jumpway
    Private mId As String
    Private mKey As Object
    Private mDestinations As Collection

    Public Property Id As String
        Get
            Return mId
        End Get

        Set(value As String)
            mId = value
        End Set
    End Property

    Public Property Key As String
        Get
            Return mKey
        End Get

        Set(value As String)
            mKey = value
        End Set
    End Property

    Private mGalaxy As xr_universe_galaxy = Nothing
    Public Property Galaxy As xr_universe_galaxy
        Get
            Return mGalaxy
        End Get
        Set(value As xr_universe_galaxy)
            mGalaxy = value
        End Set
    End Property

    Public ReadOnly Property Destinations As Collection
        Get
            Return mDestinations
        End Get
    End Property

    Public ReadOnly Property Destinations(ByVal Index As Integer) As xr_universe_jumpway_destination
        Get
            ' Positions are 1-based, as in Collection; any index outside 1 to Count returns
            ' Nothing instead of throwing.
            If Index >= 1 And Index <= mDestinations.Count Then
                Return mDestinations(Index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Destinations(ByVal DestinationId As String) As xr_universe_jumpway_destination
        Get
            ' Linear search that returns the first destination with a matching Id, or Nothing when
            ' none matches.
            For Each d As xr_universe_jumpway_destination In mDestinations
                If d.Id = DestinationId Then
                    Return d
                End If
            Next d
            Return Nothing
        End Get
    End Property

    Public Sub New()
        mDestinations = New Collection
    End Sub

End Class
