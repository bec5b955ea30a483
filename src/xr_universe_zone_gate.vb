''' <summary>
''' Describes a gate in a zone: its key, connection and position, what kind of gate it is, which
''' kind of way it belongs to, and the way object itself. Both enums start at Undefined, the default
''' value 0, so a new gate is Undefined on both until set.
''' </summary>
Public Class xr_universe_zone_gate
    Public Enum GateTypes
        Undefined
        EntryGate
        ExitGate
        JumpGate
    End Enum

    Public Enum WayTypes
        Undefined
        Highway
        SecHighway
        JumpWay
    End Enum

    Private mKey As Object
    Public Property Key As String
        Get
            Return mKey
        End Get

        Set(value As String)
            mKey = value
        End Set
    End Property

    Private mGateType As GateTypes
    Private mWayType As WayTypes
    ''' <summary>
    ''' Typed Object, so callers must cast it; WayType is the field this class offers for telling
    ''' which kind of way it holds.
    ''' </summary>
    Private mWay As Object
    Private mPosition As xr_universe_position

    Public Connection As String

    Public Property WayType As WayTypes
        Get
            Return mWayType
        End Get
        Set(value As WayTypes)
            mWayType = value
        End Set
    End Property

    Public Property GateType As GateTypes
        Get
            Return mGateType
        End Get
        Set(value As GateTypes)
            mGateType = value
        End Set
    End Property

    Public Property Way As Object
        Get
            Return mWay
        End Get
        Set(value As Object)
            mWay = value
        End Set
    End Property

    Public Property Position As xr_universe_position
        Get
            Return mPosition
        End Get
        Set(value As xr_universe_position)
            mPosition = value
        End Set
    End Property
End Class
