''' <summary>
''' Holds an xr_component with an integer amount; both properties store and return their fields
''' unchanged, with no checks on negative amounts or Nothing.
''' </summary>
Public Class user_component

    ''' <summary>
    ''' The component
    ''' </summary>
    Private mComponent As xr_component

    ''' <summary>
    ''' The number in stock.
    ''' </summary>
    Private mAmount As Integer

    Public Property Amount() As Integer
        Get
            ' Assigning to the property's own name sets the value the getter returns, just as
            ' Return would.
            Amount = mAmount
        End Get
        Set(ByVal value As Integer)
            mAmount = value
        End Set
    End Property

    Public Property Component As xr_component
        Get
            Return mComponent
        End Get
        Set(value As xr_component)
            mComponent = value
        End Set
    End Property

End Class
