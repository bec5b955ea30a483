''' <summary>
''' Holds a chosen production ware together with time, amount and effect values, each a plain
''' get/set over its backing field.
''' </summary>
Public Class user_product
    Private mWare As xr_ware_production
    Private mEffect As Integer
    Private mAmount As Single
    Private mTime As Integer
    Private mGroup As String

    Public ReadOnly Property Name As String
        Get
            ' Falls back to a fixed placeholder text when no ware is assigned; otherwise returns
            ' xr.Get_Lang of the ware's name.
            Dim strResult As String = "(не установлено)"
            If Not IsNothing(mWare) Then
                strResult = xr.Get_Lang(mWare.Name)
            End If
            Return (strResult)
        End Get
    End Property
    Public Property Time As Integer
        Get
            Return (mTime)
        End Get
        Set(value As Integer)
            mTime = value
        End Set
    End Property
    Public Property Amount As Single
        Get
            Return (mAmount)
        End Get
        Set(value As Single)
            mAmount = value
        End Set
    End Property
    Public Property Effect As Integer
        Get
            Return (mEffect)
        End Get
        Set(value As Integer)
            mEffect = value
        End Set
    End Property
    Public Property Ware As xr_ware_production
        Get
            Return (mWare)
        End Get
        Set(value As xr_ware_production)
            mWare = value
        End Set
    End Property
End Class
