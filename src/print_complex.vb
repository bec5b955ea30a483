''' <summary>
''' Holds print options for complexes, in which Balance and Tree are kept as opposites: setting
''' either one sets the other to its negation.
''' </summary>
Public Class print_complex

    Private mBalance As Boolean = True
    Public Property Balance() As Boolean
        Get
            Return mBalance
        End Get
        Set(ByVal value As Boolean)
            mBalance = value
            mTree = Not mBalance
        End Set
    End Property

    Public Wares As Boolean = True
    Public Products As Boolean = True
    Public Resources As Boolean = True

    ''' <summary>
    ''' Defaults to False, which matches Balance's default of True, so the pair starts consistent.
    ''' </summary>
    Private mTree As Boolean = False
    Public Property Tree() As Boolean
        Get
            Return mTree
        End Get
        Set(ByVal value As Boolean)
            mTree = value
            mBalance = Not mTree
        End Set
    End Property

    Public OnlyUsedStations As Boolean = True
    Public StationTree As Boolean = False
    Public OnlyUsedStationItems As Boolean = True

End Class
