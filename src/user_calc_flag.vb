''' <summary>
''' Pairs a ware id string with one boolean flag.
''' </summary>
Public Class user_calc_flag

    Public UsedOnCalc As Boolean
    Public WareId As String

End Class
