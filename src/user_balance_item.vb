''' <summary>
''' Holds one ware's debit and credit and formats them as signed text. Amounts are rounded to one
''' decimal, but for wares whose group in xr.Wares is 0 the credit is converted to a whole number.
''' Balance adds the two rounded parts, and BalanceText formats that sum. Ware must be set, since
''' the credit and balance code reads its Id.
''' </summary>
Public Class user_balance_item

    Public Debit As Double = 0
    Public Credit As Double = 0
    Public Ware As xr_ware_production = Nothing
    Public Time As Long = 0

    Public ReadOnly Property DebitText As String
        Get
            Dim str As String = ""
            ' Rounding first makes tiny values such as 0.04 fall into the zero case and show as 0.
            Dim val As Double = System.Math.Round(Me.Debit, 1)

            Select Case val
                Case Is > 0
                    ' Spaces in the pattern are literal group separators, and Trim removes those
                    ' left at the start, so 1234.5 becomes +1 234.5.
                    str = "+" & Trim(Format(val, "### ### ### ##0.#"))
                Case Is < 0
                    ' The value is negated before formatting so the sign appears once, ahead of
                    ' the grouped digits.
                    str = "-" & Trim(Format(-val, "### ### ### ##0.#"))
                Case Is = 0
                    str = "0"
            End Select

            Return str
        End Get
    End Property

    Public ReadOnly Property CreditText As String
        Get
            Dim str As String = ""
            Dim val As Double = System.Math.Round(Me.Credit, 1)
            ' Converting to Long rounds to a whole number.
            Dim intval As Long = Me.Credit

            ' Needs Ware.Id to be present in xr.Wares. For example, a credit of 2.6 shows +3 in
            ' group 0 and +2.6 otherwise.
            If xr.Wares(Me.Ware.Id).Group = 0 Then val = intval
            Select Case val
                Case Is > 0
                    str = "+" & Trim(Format(val, "### ### ### ##0.#"))
                Case Is < 0
                    str = "-" & Trim(Format(-val, "### ### ### ##0.#"))
                Case Is = 0
                    str = "0"
            End Select

            Return str
        End Get
    End Property

    Public ReadOnly Property BalanceText As String
        Get
            Dim str As String = ""
            ' Balance is built from the same rounded parts as the other texts, so the shown
            ' balance matches the shown debit plus credit.
            Dim val As Double = Me.Balance

            Select Case val
                Case Is > 0
                    str = "+" & Trim(Format(val, "### ### ### ##0.#"))
                Case Is < 0
                    str = "-" & Trim(Format(-val, "### ### ### ##0.#"))
                Case Is = 0
                    str = "0"
            End Select

            Return str
        End Get
    End Property

    Public ReadOnly Property Balance As Double
        Get
            Dim dblDebit As Double = System.Math.Round(Me.Debit, 1)
            Dim dblCredit As Double = System.Math.Round(Me.Credit, 1)
            Dim intval As Long = Me.Credit

            If xr.Wares(Me.Ware.Id).Group = 0 Then dblCredit = intval
            ' For example, a debit of -1.26 and a credit of 2.6 in group 0 give -1.3 + 3 = 1.7.
            Return dblDebit + dblCredit
        End Get
    End Property

End Class
