''' <summary>
''' Holds on/off print options for stations. The Production, Tree, Building and Table modes act like
''' radio buttons: setting any one of them true clears the other three, while setting one false
''' leaves the others alone. The other flags are independent public fields, and Components is the
''' only one that starts false.
''' </summary>
Public Class print_Station

    Public Wares As Boolean = True
    Public Products As Boolean = True
    Public Resources As Boolean = True
    Public Storages As Boolean = True
    Public OnlyUsed As Boolean = True
    Public Components As Boolean = False
    Public FabricComponents As Boolean = True
    Public StorageComponents As Boolean = True
    Public OtherComponents As Boolean = True
    Public ForNewOnly As Boolean = True
    Public BuildResources As Boolean = True
    Public Upgrades As Boolean = True
    Public Cargo As Boolean = True

    ''' <summary>
    ''' The backing fields start with Production selected; assigning them inside the class skips the
    ''' clearing done by the property setters.
    ''' </summary>
    Private mProduction As Boolean = True
    Private mTree As Boolean = False
    Private mBuilding As Boolean = False
    Private mTable As Boolean = False

    Public Property Production() As Boolean
        Get
            Return mProduction
        End Get
        Set(ByVal value As Boolean)
            mProduction = value
            ' Only a true value clears the siblings, so all four modes can end up false, for
            ' example after Production = False is set on a fresh instance.
            If mProduction = True Then
                mTree = False
                mBuilding = False
                mTable = False
            End If
        End Set
    End Property

    Public Property Tree() As Boolean
        Get
            Return mTree
        End Get
        Set(ByVal value As Boolean)
            mTree = value
            If mTree = True Then
                mProduction = False
                mBuilding = False
                mTable = False
            End If
        End Set
    End Property


    Public Property Building() As Boolean
        Get
            Return mBuilding
        End Get
        Set(ByVal value As Boolean)
            mBuilding = value

            If mBuilding = True Then
                mProduction = False
                mTree = False
                mTable = False
            End If
        End Set
    End Property

    Public Property Table() As Boolean
        Get
            Return mTable
        End Get
        Set(ByVal value As Boolean)
            mTable = value

            If mTable = True Then
                mProduction = False
                mTree = False
                mBuilding = False
            End If
        End Set
    End Property

End Class
