''' <summary>
''' One station's offer for a ware, with Discount relating Price to the ware's Price.Average read
''' from xr.Wares.
''' </summary>
Public Class user_offers_item
    Public WareId As String
    Public Price As Single
    Public Amount As Long
    Public Desired As Long
    Public Entity As String
    Public Station As user_station

    Public Function Discount() As Single
        Dim average As Object = xr.Wares(WareId).Price.Average
        ' A zero price or average returns 0, which also keeps the division below from dividing by
        ' zero.
        If Price = 0 Or average = 0 Then Return 0

        Dim rest As Long = Price - average
        ' Relative deviation from the average: Price 110 against 100 gives 0.1, returned as is
        ' because it is already exact to two places.
        Dim n_exact As Single = (Price - average) / average
        Dim n_round As Single = Math.Round(n_exact, 2)

        If n_exact > n_round Then
            Return n_round + 0.01
        ElseIf n_exact < n_round Then
            Return n_round - 0.01
        ElseIf n_exact = n_round Then
            Return n_round
        End If

        Return 0
    End Function
End Class
