''' <summary>
''' Models a ship's cargo hold as a collection of xr_ship_storage_ware entries and works out totals
''' from it. WareAmount adds up the amounts of every entry matching an id, ignoring case.
''' FilledVolume multiplies each amount by that ware's volume from xr.Wares. WaresPrice multiplies
''' each amount by a minimum, average or maximum price, chosen by user settings for the entry's ware
''' group. CargoSize and CargoType are plain fields that none of these methods read.
''' </summary>
Public Class xr_ship_storage
    Public CargoSize As Long
    Public CargoType As String

    Private mCargobay As Collection = Nothing
    Public Property Cargobay() As Collection
        Get
            Return mCargobay
        End Get

        Set(ByVal value As Collection)
            mCargobay = value
        End Set
    End Property

    Public Class xr_ship_storage_ware
        Public WareAmount As Long = 0
        Public WareId As String = ""
        Public WareGroup As Form_Building.WareGroups = Form_Building.WareGroups.BuildResource

        Public SequenceId As String = ""
        Public StageIndex As Integer = 0

        ''' <summary>
        ''' The key is fixed when the entry is constructed, from the current date-time text plus its
        ''' millisecond.
        ''' </summary>
        Private mKey As String = "shipStorageWare_" & Date.Now & "." & Date.Now.Millisecond

        Public ReadOnly Property Key() As String
            Get
                Return mKey
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Кол-во товара
    ''' </summary>
    ''' <param name="wareId">ID Товара</param>
    Public Function WareAmount(ByVal wareId As String) As Long
        Dim tmp As Long = 0

        If mCargobay IsNot Nothing Then
            For Each war As xr_ship_storage_ware In mCargobay
                ' Both ids are lowercased before comparing, and entries sharing an id are summed,
                ' so amounts of 3 and 4 give 7.
                If LCase(war.WareId) = LCase(wareId) Then
                    tmp += war.WareAmount
                End If
            Next
        End If

        Return tmp
    End Function

    ''' <summary>
    ''' Используемый объём
    ''' </summary>
    Public Function FilledVolume() As Long
        Dim tmp As Long = 0

        If mCargobay IsNot Nothing Then
            For Each war As xr_ship_storage_ware In mCargobay
                ' Each entry's ware is looked up in xr.Wares, so 10 units of a ware with volume 2
                ' add 20.
                tmp += war.WareAmount * xr.Wares(war.WareId).Volume
            Next
        End If

        Return tmp
    End Function

    ''' <summary>
    ''' Стоимость товаров в трюме
    ''' </summary>
    Public Function WaresPrice() As Long
        Dim tmp As Long = 0

        If mCargobay IsNot Nothing Then
            For Each war As xr_ship_storage_ware In mCargobay
                Dim tmpPrice As Long = 0

                ' NotDefined and BuildResource follow UsedBuildResourcesPrice, and Upgrade follows
                ' UsedUpgradesPrice. Any other group leaves the price at 0, so 5 units at an
                ' average price of 100 add 500 only in a matched group.
                Select Case war.WareGroup
                    Case Form_Building.WareGroups.NotDefined, Form_Building.WareGroups.BuildResource
                        Select Case user.UsedBuildResourcesPrice
                            Case user.ProductPrices.Min
                                tmpPrice = xr.Wares(war.WareId).Price.Min
                            Case user.ProductPrices.Average
                                tmpPrice = xr.Wares(war.WareId).Price.Average
                            Case user.ProductPrices.Max
                                tmpPrice = xr.Wares(war.WareId).Price.Max
                        End Select
                    Case Form_Building.WareGroups.Upgrade
                        Select Case user.UsedUpgradesPrice
                            Case user.ProductPrices.Min
                                tmpPrice = xr.Wares(war.WareId).Price.Min
                            Case user.ProductPrices.Average
                                tmpPrice = xr.Wares(war.WareId).Price.Average
                            Case user.ProductPrices.Max
                                tmpPrice = xr.Wares(war.WareId).Price.Max
                        End Select
                End Select

                tmp += (war.WareAmount * tmpPrice)
            Next
        End If

        Return tmp
    End Function
End Class
